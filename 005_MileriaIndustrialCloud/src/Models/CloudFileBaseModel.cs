/*
 * Abstract base for entries shown in the cloud file browser, holding the fields files and folders
 * share and leaving the icon to each subclass. The folder-type constants are compared against
 * ItemType to pick folder icons.
 */
using System;
using System.Windows.Media;
using Mileria.IndustrialCloud.Libraries;
using Mileria.IndustrialCloud.Properties;
using System.Runtime;

namespace Mileria.IndustrialCloud.Models
{
    public abstract class CloudFileBaseModel
    {
        /// <summary>
        /// The four strings are the item-type codes compared against ItemType, as CloudFolderModel
        /// does when choosing an icon.
        /// </summary>
        public static readonly string RootFolder = "rootfolder";
        public static readonly string TenantFolder = "tenantfolder";
        public static readonly string PersonalFolder = "userfolder";
        public static readonly string UserFolder = "folder";

        /// <summary>
        /// UserFolder is left out, so ordinary user folders are not in this set.
        /// </summary>
        public static readonly string[] SystemFolders = new string[] { RootFolder, TenantFolder, PersonalFolder };


        /// <summary>
        /// ファイル名
        /// </summary>
        [CloudString]
        public string FileName { get; set; } = string.Empty;

        /// <summary>
        /// privateフォルダやプロジェクトも含めた絶対パス
        /// </summary>
        [CloudString]
        public string FullPath { get; set; } = string.Empty;

        /// <summary>
        /// 所有者
        /// </summary>
        [CloudString]
        public string Author { get; set; } = string.Empty;

        /// <summary>
        /// 更新日時
        /// </summary>
        [CloudString]
        public DateTime UpdatedAt { get; set; }

        /// <summary>
        /// ロック状態か
        /// </summary>
        public bool Lock { get; set; } = false;

        /// <summary>
        /// ファイルのロック者
        /// </summary>
        [CloudString]
        public string LockAuthor { get; set; } = "-";

        /// <summary>
        /// ファイルのロック日
        /// </summary>
        public DateTime LockDate { get; set; } = DateTime.MinValue;

        /// <summary>
        /// バージョン
        /// </summary>
        public int Version { get; set; } = 0;

        /// <summary>
        /// アイテムタイプ
        /// </summary>
        public string ItemType { get; set; } = string.Empty;

        /// <summary>
        /// ファイルサイズ
        /// </summary>
        public long Size { get; set; } = 0;

        /// <summary>
        /// アイコン
        /// </summary>
        public abstract ImageSource Icon { get; }


        /// <summary>
        /// Protected so only subclasses, which must supply Icon, can be created; properties start
        /// at their declared defaults, such as LockAuthor as "-" and LockDate as DateTime.MinValue.
        /// </summary>
        protected CloudFileBaseModel()
        {
        }

    }
}
