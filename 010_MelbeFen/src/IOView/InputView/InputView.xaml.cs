using System.Windows.Controls;

namespace MelbeFen.IOView.InputView
{
    /// <summary>
    /// Input folder row of the main window. Compile shell: the view comes with the views.
    /// </summary>
    public class InputView : UserControl
    {
    }
}
