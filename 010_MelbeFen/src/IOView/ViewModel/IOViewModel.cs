using GalaSoft.MvvmLight;
using MelbeFen.ProgressBar.ViewModel;
using Model;
using Model.Progress;

namespace MelbeFen.IOView.ViewModel
{
    /// <summary>
    /// Input/output folders and conversion of the main window. Compile shell: the members the
    /// main window sets; the conversion comes with the report engine.
    /// </summary>
    public class IOViewModel : ViewModelBase
    {
        private readonly ExplorerModel explorerModel;
        private readonly ProgressBarModel progressBarModel;
        private readonly ProgressBarViewModel progressBarViewModel;
        private readonly ProgressIndicatorViewModel progressIndicatorViewModel;

        public IOViewModel(ExplorerModel explorerModel, ProgressBarModel progressBarModel, ProgressBarViewModel progressBarViewModel, ProgressIndicatorViewModel progressIndicatorViewModel)
        {
            this.explorerModel = explorerModel;
            this.progressBarModel = progressBarModel;
            this.progressBarViewModel = progressBarViewModel;
            this.progressIndicatorViewModel = progressIndicatorViewModel;
        }

        public bool EnterKeyPressed { get; set; }
        public bool EnterKeyPressedOutput { get; set; }
    }
}
