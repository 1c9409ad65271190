using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using Mileria.IndustrialCloud.Libraries;
using Mileria.IndustrialCloud.Models;

namespace Mileria.IndustrialCloud.Dialog.ViewModels
{
    /// <summary>
    /// A node of the folder tree: a tenant root (its id is the path) or one of its folders.
    /// </summary>
    public class TreeViewFolderModel : INotifyPropertyChanged
    {
        private bool isExpanded;
        private bool isSelected;

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// A tenant root with the folders of its first level. A remembered folder path (blobPath)
        /// of this tenant is opened and selected, as far as its folders still exist.
        /// </summary>
        public TreeViewFolderModel(TenantResponseData tenant, FolderResponse folders, string blobPath)
        {
            TenantId = tenant.TenantId;
            Name = tenant.TenantName;
            FullPath = tenant.TenantId.ToString();
            ItemType = CloudFileBaseModel.RootFolder;
            HasChild = true;
            AddFolders(SubFolders, folders);

            if (!string.IsNullOrEmpty(blobPath))
            {
                SelectPath(blobPath);
            }
        }

        private TreeViewFolderModel(FolderResponseData folder)
        {
            TenantId = folder.TenantId;
            Name = folder.DisplayName;
            FullPath = folder.PhysicalPath;
            ItemType = folder.ItemType;
            HasChild = folder.HasChildFolder ?? false;
        }

        public Guid TenantId { get; }

        public string FullPath { get; }

        public string Name { get; }

        public string ItemType { get; }

        public bool HasChild { get; }

        public ObservableCollection<TreeViewFolderModel> SubFolders { get; } = new ObservableCollection<TreeViewFolderModel>();

        public bool IsExpanded
        {
            get => isExpanded;
            set { isExpanded = value; OnPropertyChanged(nameof(IsExpanded)); }
        }

        public bool IsSelected
        {
            get => isSelected;
            set { isSelected = value; OnPropertyChanged(nameof(IsSelected)); }
        }

        /// <summary>
        /// Reads the folders under this node again. It blocks until the listing is read; the tree
        /// is changed on the UI thread, since callers also run on worker threads.
        /// </summary>
        public void ReloadSubFolders()
        {
            var folders = IndustrialCloudStorageService.GetFoldersAsync(TenantId, FullPath).Result;
            var items = new List<TreeViewFolderModel>();
            AddFolders(items, folders);

            void Replace()
            {
                SubFolders.Clear();
                items.ForEach(SubFolders.Add);
            }

            var dispatcher = Application.Current?.Dispatcher;
            if (dispatcher != null && !dispatcher.CheckAccess())
            {
                dispatcher.Invoke(Replace);
            }
            else
            {
                Replace();
            }
        }

        private static void AddFolders(ICollection<TreeViewFolderModel> target, FolderResponse folders)
        {
            foreach (var item in folders?.Value ?? new FolderResponseData[0])
            {
                if (ListViewFileModel.CreateListViewFileModel(item).IsFolder)
                {
                    target.Add(new TreeViewFolderModel(item));
                }
            }
        }

        /// <summary>
        /// Opens the folders along "tenant/a/b" and selects the deepest one found.
        /// </summary>
        private void SelectPath(string blobPath)
        {
            var current = this;
            var currentPath = FullPath;
            foreach (var segment in blobPath.Split('/').Skip(1))
            {
                currentPath += "/" + segment;
                if (current.SubFolders.Count == 0 && current.HasChild)
                {
                    current.ReloadSubFolders();
                }

                var next = current.SubFolders.FirstOrDefault(e => e.FullPath == currentPath);
                if (next is null)
                {
                    break;
                }

                current.IsExpanded = true;
                current = next;
            }

            current.IsSelected = true;
        }

        private void OnPropertyChanged(string name)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(name));
        }
    }
}
