using GalaSoft.MvvmLight;
using MelbeFen.MainWindow.ViewModel;
using Model.Progress;

namespace MelbeFen.ProgressBar.ViewModel
{
    /// <summary>
    /// Progress window of a conversion. Compile shell: the constructor the main window calls;
    /// the rest comes with the conversion.
    /// </summary>
    public class ProgressBarViewModel : ViewModelBase
    {
        private readonly MainWindowViewModel mainWindowViewModel;

        public ProgressBarViewModel(ProgressBarModel progressBarModel, MainWindowViewModel mainWindowViewModel)
        {
            ProgressBarModel = progressBarModel;
            this.mainWindowViewModel = mainWindowViewModel;
        }

        public ProgressBarModel ProgressBarModel { get; }
    }

    /// <summary>
    /// Wait window of the main window. Compile shell: the constructor the main window calls.
    /// </summary>
    public class ProgressIndicatorViewModel : ViewModelBase
    {
        private readonly MainWindowViewModel mainWindowViewModel;

        public ProgressIndicatorViewModel(MainWindowViewModel mainWindowViewModel)
        {
            this.mainWindowViewModel = mainWindowViewModel;
        }
    }
}
