/*
 * Fills the splash window's labels from the executing assembly's version: major, minor and a
 * resource text go into one label, and the build number into the other.
 */
namespace ReflexClient
{
    using System;
    using System.Reflection;
    using System.Windows;
    using System.Windows.Controls;

    public partial class SplashScreen : Window
    {
        public SplashScreen() {
            InitializeComponent();

            Version Version = Assembly.GetExecutingAssembly().GetName().Version;

            txt_Version.Text = string.Format(Properties.Resources.txt_Version, Version.Major, Version.Minor, Properties.Resources.e);
            txt_Build.Text = string.Format(Properties.Resources.txt_Build, Version.Build);
        }
    }
}
