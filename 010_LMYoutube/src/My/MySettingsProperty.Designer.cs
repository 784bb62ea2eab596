using System.ComponentModel.Design;
using System.Diagnostics;
using Microsoft.VisualBasic;

namespace LMYoutube.My
{
    [HideModuleName]
    [DebuggerNonUserCode]
    internal static class MySettingsProperty
    {
        [HelpKeyword("My.Settings")]
        internal static MySettings Settings
        {
            get
            {
                return MySettings.Default;
            }
        }
    }
}
