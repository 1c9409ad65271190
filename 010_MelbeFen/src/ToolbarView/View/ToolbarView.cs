using System.Windows.Controls;

namespace MelbeFen.ToolbarView.View
{
    /// <summary>
    /// Toolbar of the main window. Compile shell: only the buttons the main window focuses; the
    /// toolbar itself comes with the views.
    /// </summary>
    public class ToolbarView : UserControl
    {
        internal Button btnSelectAll = new Button();
        internal Button btnRefresh = new Button();

        public ToolbarView()
        {
            var panel = new StackPanel { Orientation = Orientation.Horizontal };
            panel.Children.Add(btnSelectAll);
            panel.Children.Add(btnRefresh);
            Content = panel;
        }
    }
}
