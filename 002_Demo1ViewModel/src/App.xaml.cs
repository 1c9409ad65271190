using System.Windows;

namespace Demo1
{
    /// <summary>
    /// The application; it starts with the main window (View/MainView.xaml).
    /// </summary>
    public partial class App : Application
    {
    }
}
