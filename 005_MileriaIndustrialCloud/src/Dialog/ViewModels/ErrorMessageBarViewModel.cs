using System.ComponentModel;

namespace Mileria.IndustrialCloud.Dialog.ViewModels
{
    /// <summary>
    /// Text of the error bar (ErrorMessageBar binds Text).
    /// </summary>
    public class ErrorMessageBarViewModel : INotifyPropertyChanged
    {
        private string text = string.Empty;

        public event PropertyChangedEventHandler PropertyChanged;

        public string Text
        {
            get => text;
            set { text = value; PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(nameof(Text))); }
        }
    }
}
