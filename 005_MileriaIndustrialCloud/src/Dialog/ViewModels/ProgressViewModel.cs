using System.ComponentModel;
using System.Windows;

namespace Mileria.IndustrialCloud.Dialog.ViewModels
{
    /// <summary>
    /// Progress overlay of the dialogs (ProgressGrid binds Visibility and Message). Show and Hide
    /// are also called from worker threads; WPF marshals the property notifications.
    /// </summary>
    public class ProgressViewModel : INotifyPropertyChanged
    {
        private Visibility visibility = Visibility.Collapsed;
        private string message = string.Empty;

        public event PropertyChangedEventHandler PropertyChanged;

        public Visibility Visibility
        {
            get => visibility;
            set { visibility = value; OnPropertyChanged(nameof(Visibility)); }
        }

        public string Message
        {
            get => message;
            set { message = value; OnPropertyChanged(nameof(Message)); }
        }

        public void Show()
        {
            Show(string.Empty);
        }

        public void Show(string message)
        {
            Message = message;
            Visibility = Visibility.Visible;
        }

        public void Hide()
        {
            Hide(false);
        }

        /// <summary>
        /// While an open or save still runs (executing), the overlay stays visible.
        /// </summary>
        public void Hide(bool executing)
        {
            if (!executing)
            {
                Visibility = Visibility.Collapsed;
            }
        }

        private void OnPropertyChanged(string name)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(name));
        }
    }
}
