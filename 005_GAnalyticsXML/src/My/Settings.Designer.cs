using System.CodeDom.Compiler;
using System.Configuration;
using System.Diagnostics;
using System.ComponentModel;
using Microsoft.VisualBasic;

namespace GAnalyticsXML.My
{
    [EditorBrowsable(EditorBrowsableState.Advanced)]
    [GeneratedCode("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "10.0.0.0")]
    internal sealed class MySettings : ApplicationSettingsBase
    {

        private static MySettings defaultInstance = ((MySettings)(Synchronized(new MySettings())));

        public MySettings()
        {
        }

        public static MySettings Default
        {
            get
            {
                return defaultInstance;
            }
        }
    }
}

namespace GAnalyticsXML.My
{
    [HideModuleName()]
    [DebuggerNonUserCode()]
    internal sealed class MySettingsProperty
    {

        [global::System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")]
        internal static global::GAnalyticsXML.My.MySettings Settings
        {
            get
            {
                return global::GAnalyticsXML.My.MySettings.Default;
            }
        }
    }
}
