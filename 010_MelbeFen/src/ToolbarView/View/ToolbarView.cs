namespace MelbeFen.ToolbarView.View
{
    /// <summary>
    /// Modal viewer of a preview PDF. Compile shell: the viewer comes with the views.
    /// </summary>
    public class PDFPreviewView : System.Windows.Window
    {
        public PDFPreviewView(ViewModel.PDFPreviewViewModel viewModel)
        {
            DataContext = viewModel;
        }
    }
}
