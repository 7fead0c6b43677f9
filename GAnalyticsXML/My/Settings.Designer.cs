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

        /// <summary>
        /// The address the API's requests start with.
        /// </summary>
        [ApplicationScopedSetting()]
        [DefaultSettingValue("https://www.googleapis.com/analytics/v3/")]
        public string ApiAddress
        {
            get
            {
                return ((string)(this["ApiAddress"]));
            }
        }

        /// <summary>
        /// The address that signs in with the user name and password.
        /// </summary>
        [ApplicationScopedSetting()]
        [DefaultSettingValue("https://www.google.com/accounts/ClientLogin")]
        public string SignInAddress
        {
            get
            {
                return ((string)(this["SignInAddress"]));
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
