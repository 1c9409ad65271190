using System.Windows;

namespace MelbeFen.ProgressBar.View
{
    /// <summary>
    /// Progress window of a conversion. Compile shell: the view comes with the views.
    /// </summary>
    public class ProgressBarView : Window
    {
    }

    /// <summary>
    /// Wait window. Compile shell: the view comes with the views.
    /// </summary>
    public class ProgressIndicator : Window
    {
    }
}
