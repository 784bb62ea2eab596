namespace SolviZa
{
	using System.Globalization;
	using System.Resources;

	/// <summary>
	/// The texts of the Outlook icon bar's popup menu, read from Strings.resx.
	/// </summary>
	internal class Strings
	{
		static ResourceManager resourceManager;

		internal static ResourceManager ResourceManager
		{
			get
			{
				if( resourceManager == null )
					resourceManager = new ResourceManager( "SolviZa.Strings", typeof( Strings ).Assembly );
				return resourceManager;
			}
		}

		internal static CultureInfo Culture { get; set; }

		internal static string ShowMoreButtonsItemText
		{
			get { return ResourceManager.GetString( "ShowMoreButtonsItemText", Culture ); }
		}

		internal static string ShowFewerButtonsItemText
		{
			get { return ResourceManager.GetString( "ShowFewerButtonsItemText", Culture ); }
		}

		internal static string AddOrRemoveButtonsItemText
		{
			get { return ResourceManager.GetString( "AddOrRemoveButtonsItemText", Culture ); }
		}
	}
}
