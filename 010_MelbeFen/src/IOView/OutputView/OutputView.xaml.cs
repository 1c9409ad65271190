using System.Windows.Controls;

namespace MelbeFen.IOView.OutputView
{
    /// <summary>
    /// Output folder row of the main window. Compile shell: the view comes with the views.
    /// </summary>
    public class OutputView : UserControl
    {
    }
}
