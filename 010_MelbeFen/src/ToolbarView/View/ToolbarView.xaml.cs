using System.Windows.Controls;

namespace MelbeFen.ToolbarView.View
{
    /// <summary>
    /// Interaction logic for ToolbarView.xaml: one button per ToolBarViewModel command, enabled as
    /// the role and the explorer allow. The main window focuses btnSelectAll or btnRefresh.
    /// </summary>
    public partial class ToolbarView : UserControl
    {
        public ToolbarView()
        {
            InitializeComponent();
        }
    }
}
