using GalaSoft.MvvmLight.Messaging;
using System.Windows.Controls;

namespace MelbeFen.IOView.InputView
{
    /// <summary>
    /// Interaction logic for InputView.xaml: the input folder row of the main window.
    /// </summary>
    public partial class InputView : UserControl
    {
        public InputView()
        {
            InitializeComponent();
            // The input folder checks send "DoFocus" after an error, so the path can be corrected.
            Messenger.Default.Register<string>(this, "DoFocus", message => txtInputFolder.Focus());
        }
    }
}
