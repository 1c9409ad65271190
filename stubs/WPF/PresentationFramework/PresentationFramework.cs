// Stand-in for WPF's PresentationFramework under Mono (no WPF there): the types that 010_MelbeFen's
// view models and dialog service name, so that its tests can load them. Nothing is shown: there is
// no application and no window.
namespace System.Windows
{
    public enum MessageBoxResult
    {
        None = 0,
        OK = 1,
        Cancel = 2,
        Yes = 6,
        No = 7
    }

    public class Window
    {
    }

    public class StartupEventArgs : EventArgs
    {
    }

    public class ExitEventArgs : EventArgs
    {
    }

    /// <summary>No application runs under the tests, so Current stays null.</summary>
    public class Application
    {
        public static Application Current { get; private set; }

        public Window MainWindow { get; set; }

        public void Shutdown()
        {
        }

        protected virtual void OnStartup(StartupEventArgs e)
        {
        }

        protected virtual void OnExit(ExitEventArgs e)
        {
        }
    }
}
