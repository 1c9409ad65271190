/*
 * A cloud folder entry holding its child entries and choosing its icon from ItemType.
 */
using System.Collections.Generic;
using System.Windows.Media.Imaging;
using Mileria.IndustrialCloud.Services;
using Mileria.IndustrialCloud.Properties;


namespace Mileria.IndustrialCloud.Models
{

    public class CloudFolderModel : CloudFileBaseModel
    {
        /// <summary>
        /// Filled on the first read of Icon and reused afterwards, so changing ItemType later does
        /// not change the icon.
        /// </summary>
        private BitmapImage? icon;

        /// <summary>
        /// フォルダーに含まれるファイル一覧
        /// </summary>
        public List<CloudFileBaseModel> FileList { get; set; }
        /// <summary>
        /// アイコン
        /// </summary>
        public override System.Windows.Media.ImageSource Icon
        {
            get
            {

                if (icon == null)
                {
                    // Root and tenant folders share the system icon; userfolder gets the personal
                    // icon, and folder or any other type gets the plain one.
                    if (ItemType == RootFolder || ItemType == TenantFolder)
                    {
                        icon = Converter.ConvertBitmaptToBitmapImage(Resources.systemfolder);
                    }
                    else if (ItemType == PersonalFolder)
                    {
                        icon = Converter.ConvertBitmaptToBitmapImage(Resources.personalfolder);
                    }
                    else
                    {
                        icon = Converter.ConvertBitmaptToBitmapImage(Resources.folder);
                    }

                }

                return icon;
            }
        }
    }
}
