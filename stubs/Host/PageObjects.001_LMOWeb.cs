namespace Host
{
    public static partial class PageObjects
    {
        private static readonly Entry s_oweb = Register("Web code", BelreRio.Constants.STR_DLL_OBWEB, () => new LMOWeb.OBJOWeb());
    }
}
