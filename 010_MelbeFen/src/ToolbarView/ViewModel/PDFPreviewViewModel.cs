/*
 * Carries the file name and window title a PDF preview is opened with, and exposes the localized
 * texts for its paging, zoom and search controls. The constructor sets both fields once. Every
 * text property reads the application's resource strings at the time it is read and raises no
 * change notification.
 */
using GalaSoft.MvvmLight;


namespace MelbeFen.ToolbarView.ViewModel
{
    #region PDFPreviewViewModel    
    public class PDFPreviewViewModel : ViewModelBase
    {
        #region Class Variables        
        public string FileName;
        public string Title;
        #endregion

        #region Constructor
        /// <summary>
        /// Both values are stored as given; null is not rejected.
        /// </summary>
        public PDFPreviewViewModel(string filename, string title)
        {
            FileName = filename;
            Title = title;
        }

        /// <summary>
        /// Returns the resource string for the resource culture current at the moment of the read,
        /// so a view built after a language change gets the new text.
        /// </summary>
        public string FirstPageTooltip
        {
            get => Properties.Resources.FirstPageTooltip;
        }

        public string PreviousPageTooltip
        {
            get => Properties.Resources.PreviousPageTooltip;
        }

        public string PageNumber
        {
            get => Properties.Resources.PageNumber;
        }

        public string NextPageTooltip
        {
            get => Properties.Resources.NextPageTooltip;
        }

        public string LastPageTooltip
        {
            get => Properties.Resources.LastPageTooltip;
        }

        public string ZoomOutTooltip
        {
            get => Properties.Resources.ZoomOutTooltip;
        }

        public string ZoomInTooltip
        {
            get => Properties.Resources.ZoomInTooltip;
        }
        
        public string ZoomInOutTooltip
        {
            get => Properties.Resources.ZoomInOutTooltip;
        }

        public string FitWidthTooltip
        {
            get => Properties.Resources.FitWidthTooltip;
        }
        public string OnePageTooltip
        {
            get => Properties.Resources.OnePageTooltip;
        }
       
        public string SearchTooltip
        {
            get => Properties.Resources.SearchTooltip;
        }

        public string FindPreviousTooltip
        {
            get => Properties.Resources.FindPreviousTooltip;
        }

        public string FindNextTooltip
        {
            get => Properties.Resources.FindNextTooltip;
        }
       
        #endregion
    }
    #endregion
}
