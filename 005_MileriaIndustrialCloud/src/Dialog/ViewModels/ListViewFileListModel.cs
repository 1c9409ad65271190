using System.Collections.ObjectModel;

namespace Mileria.IndustrialCloud.Dialog.ViewModels
{
    /// <summary>
    /// Rows of the file list or version list.
    /// </summary>
    public class ListViewFileListModel
    {
        public ObservableCollection<ListViewFileModel> Items { get; set; } = new ObservableCollection<ListViewFileModel>();
    }
}
