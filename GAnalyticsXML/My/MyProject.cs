namespace GAnalyticsXML.My
{
    /// <summary>
    /// The My objects of the program: its Application, with the command-line arguments.
    /// </summary>
    internal static class MyProject
    {
        private static readonly MyApplication application = new MyApplication();

        internal static MyApplication Application
        {
            get { return application; }
        }
    }
}
