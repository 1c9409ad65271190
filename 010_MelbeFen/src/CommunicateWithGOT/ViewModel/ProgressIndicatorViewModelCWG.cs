using System.Windows.Threading;
using GalaSoft.MvvmLight;

namespace MelbeFen.CommunicateWithGOT.ViewModel
{
    /// <summary>
    /// Described a ProgressIndicatorViewModelCWG class having all the methods and properties required by communication start progress view.
    /// </summary>
    public class ProgressIndicatorViewModelCWG : ViewModelBase
    {
        /// <summary>
        /// All cursor changes are delegated to this view model; it must be non-null, because it is
        /// not checked before use.
        /// </summary>
        private CommunicateWithGOTViewModel _communicatewithgotviewmodel;

        /// <summary>
        /// Parameterised constructor to deal with CommunicateWithGOT ViewModel
        /// </summary>
        /// <param name="communicatewithgotviewmodel">CommunicateWithGOTViewModel</param>
        public ProgressIndicatorViewModelCWG(CommunicateWithGOTViewModel communicatewithgotviewmodel)
        {
            _communicatewithgotviewmodel = communicatewithgotviewmodel;
        }

        /// <summary>
        /// Method launches the wait cursor.
        /// </summary>
        internal void ShowWaitCursor()
        {
            // The cursor is not changed directly; an event is raised on the communicate view
            // model, which handles it.
            _communicatewithgotviewmodel.RaiseWaitCursorStartEvent();
        }

        /// <summary>
        /// Method stops the wait cursor.
        /// </summary>
        internal void StopWaitCursor()
        {
            _communicatewithgotviewmodel.RaiseWaitCursorEndEvent();
        }
    }
}
