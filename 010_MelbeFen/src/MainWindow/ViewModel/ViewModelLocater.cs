using CommonServiceLocator;
using GalaSoft.MvvmLight;
using GalaSoft.MvvmLight.Ioc;
using GalaSoft.MvvmLight.Messaging;

namespace MelbeFen.MainWindow.ViewModel
{
    /// <summary>
    /// This class contains static references to all the view models in the
    /// application and provides an entry point for the bindings.
    /// </summary>
    public class ViewModelLocater
    {
        static ViewModelLocater()
        {
            // The static constructor runs before the first Main access, so the locator and
            // registration are always in place for the binding.
            ServiceLocator.SetLocatorProvider(() => SimpleIoc.Default);

            SimpleIoc.Default.Register<MainWindowViewModel>();
        }

        /// <summary>
        /// Function to get instance of Main window view model
        /// </summary>
        public MainWindowViewModel Main
        {
            get
            {
                // SimpleIoc returns the same registered instance on every call, so all bindings
                // share one MainWindowViewModel.
                return ServiceLocator.Current.GetInstance<MainWindowViewModel>();
            }
        }
    }
}
