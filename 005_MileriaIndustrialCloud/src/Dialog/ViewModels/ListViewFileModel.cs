using System;
using System.IO;
using System.Linq;
using System.Windows.Media;
using Mileria.IndustrialCloud.Models;
using Mileria.IndustrialCloud.Services;

namespace Mileria.IndustrialCloud.Dialog.ViewModels
{
    /// <summary>
    /// One row of the file list (a folder or a file of a listing) or of the version list.
    /// </summary>
    public class ListViewFileModel : CloudFileBaseModel
    {
        /// <summary>
        /// Folder item types of a listing; any other item type is a file.
        /// </summary>
        private static readonly string[] FolderTypes = SystemFolders.Concat(new[] { UserFolder }).ToArray();

        public Guid TenantId { get; set; } = Guid.Empty;

        public bool IsFolder => FolderTypes.Contains(ItemType);

        public bool IsFile => !IsFolder;

        public string Extention => IsFolder ? string.Empty : Path.GetExtension(FileName);

        public string Name { get; set; } = string.Empty;

        public string UpdatedBy { get; set; } = string.Empty;

        /// <summary>
        /// Folders take the icon of their item type, files the host's icon (with the lock mark).
        /// </summary>
        public override ImageSource Icon => IsFolder
            ? new CloudFolderModel { ItemType = ItemType }.Icon
            : new CloudFileModel { Lock = Lock }.Icon;

        /// <summary>
        /// UpdatedAt keeps the UTC kind of the listing, since it is sent back as If-Unmodified-Since.
        /// </summary>
        public static ListViewFileModel CreateListViewFileModel(FolderResponseData data)
        {
            return new ListViewFileModel
            {
                TenantId = data.TenantId,
                FileName = data.DisplayName,
                Name = data.DisplayName,
                FullPath = data.PhysicalPath,
                ItemType = data.ItemType,
                Size = data.Size ?? 0,
                UpdatedAt = data.ModifiedDate ?? DateTime.MinValue,
                Author = FormatService.NameFormat(data.CreatedBySurname, data.CreatedByGivenName),
                UpdatedBy = FormatService.NameFormat(data.ModifiedBySurname, data.ModifiedByGivenName),
                Lock = data.LockedDate.HasValue,
                LockDate = data.LockedDate ?? DateTime.MinValue,
                LockAuthor = FormatService.NameFormat(data.LockedBySurname, data.LockedByGivenName),
            };
        }

        /// <summary>
        /// A version row; Version and TenantId are set by the caller.
        /// </summary>
        public static ListViewFileModel CerateListViewFileModelForVersionList(VersionResponseData data)
        {
            return new ListViewFileModel
            {
                ItemType = "file",
                Name = FormatService.NameFormat(data.ModifiedBySurname, data.ModifiedByGivenName),
                UpdatedBy = string.IsNullOrEmpty(data.ModifiedByUserPrincipalName) ? data.ModifiedBy : data.ModifiedByUserPrincipalName,
                UpdatedAt = data.ModifiedDate,
                Size = data.Size,
            };
        }
    }
}
