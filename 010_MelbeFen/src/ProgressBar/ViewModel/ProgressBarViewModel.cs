using GalaSoft.MvvmLight;
using MelbeFen.MainWindow.ViewModel;
using Model.Progress;

namespace MelbeFen.ProgressBar.ViewModel
{
    /// <summary>
    /// Progress window of a conversion. The main window opens and closes it (through
    /// CustomService) when this view model raises its progress events.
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

        internal void ShowProgress()
        {
            mainWindowViewModel.RaiseProgressStartEvent();
        }

        internal void CloseProgress()
        {
            mainWindowViewModel.RaiseProgressEndEvent();
        }
    }

    /// <summary>
    /// Wait window of the main window (CustomService.ShowWaitCursor); it shows no data of its own.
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
