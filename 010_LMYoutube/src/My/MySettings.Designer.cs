using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Configuration;

namespace LMYoutube.My
{
    [GeneratedCode("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "12.0.0.0")]
    [EditorBrowsable(EditorBrowsableState.Advanced)]
    internal sealed class MySettings : ApplicationSettingsBase
    {
        public static MySettings Default
        {
            get
            {
                return MySettings.defaultInstance;
            }
        }

        private static MySettings defaultInstance = (MySettings)SettingsBase.Synchronized(new MySettings());
    }
}
