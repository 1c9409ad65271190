using System;
using GalaSoft.MvvmLight;

namespace MelbeFen.CommunicateWithGOT.ViewModel
{
    /// <summary>
    /// Communicate-with-GOT dialog. Compile shell: the constructor, the wait-window events and
    /// their raisers that the view and ProgressIndicatorViewModelCWG use; the transfer comes with
    /// the device-transfer work.
    /// </summary>
    public class CommunicateWithGOTViewModel : ViewModelBase
    {
        private readonly ICustomDialogService dialogService;

        public CommunicateWithGOTViewModel(ICustomDialogService dialogService)
        {
            this.dialogService = dialogService;
            ProgressIndicatorViewModelCWG = new ProgressIndicatorViewModelCWG(this);
        }

        public event EventHandler WaitCursorStartEventHandler;

        public event EventHandler WaitCursorEndEventHandler;

        public ProgressIndicatorViewModelCWG ProgressIndicatorViewModelCWG { get; }

        internal void RaiseWaitCursorStartEvent()
        {
            WaitCursorStartEventHandler?.Invoke(this, EventArgs.Empty);
        }

        internal void RaiseWaitCursorEndEvent()
        {
            WaitCursorEndEventHandler?.Invoke(this, EventArgs.Empty);
        }
    }
}
