using System.ComponentModel;
using System.Diagnostics;
using System.Windows;
using MelbeFen.ToolbarView.ViewModel;

namespace MelbeFen.ToolbarView.View
{
    /// <summary>
    /// Modal window of a preview PDF. WPF has no PDF viewer, so the pages are shown by the
    /// system's PDF viewer while this window stays open; closing it ends the preview, after which
    /// the caller deletes the file.
    /// </summary>
    public partial class PDFPreviewView : Window
    {
        private readonly PDFPreviewViewModel viewModel;

        public PDFPreviewView(PDFPreviewViewModel viewModel)
        {
            InitializeComponent();
            this.viewModel = viewModel;
            this.DataContext = viewModel;

            // FileName and Title are fields, which bindings can't read.
            this.Title = viewModel.Title;
            this.txtFileName.Text = viewModel.FileName;
            this.btnOpen.Content = Properties.Resources.PDFPreview;
            this.Loaded += (sender, e) => this.ShowInViewer();
        }

        private void btnOpen_Click(object sender, RoutedEventArgs e)
        {
            this.ShowInViewer();
        }

        private void ShowInViewer()
        {
            try
            {
                Process.Start(new ProcessStartInfo(this.viewModel.FileName) { UseShellExecute = true });
            }
            catch (Win32Exception ex)
            {
                // No program is registered for PDF files.
                Logger.Logger.Log(ex);
            }
        }
    }
}
