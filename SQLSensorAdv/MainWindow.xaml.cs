using System;
using System.Linq;
using System.Windows;

namespace SQLSensorAdv
{
    /// <summary>
    /// The window App.xaml starts: it runs the sensor with the program's arguments, then ends the
    /// application with the sensor's exit code.
    /// </summary>
    public partial class MainWindow : Window
    {
        public MainWindow()
        {
            InitializeComponent();
            int exitCode = CommandLine.Run(Environment.GetCommandLineArgs().Skip(1));
            Loaded += (sender, e) => Application.Current.Shutdown(exitCode);
        }
    }
}
