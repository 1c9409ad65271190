/*
 * A cloud file entry that adds name parts and an icon that is marked when the file is locked.
 */
using System;
using System.Windows.Media;
using Mileria.IndustrialCloud.Services;
using Mileria.IndustrialCloud.Properties;

namespace Mileria.IndustrialCloud.Models
{
    class CloudFileModel : CloudFileBaseModel
    {
        /// <summary>
        /// The name without its extension, for example "plan" for "plan.gx3".
        /// </summary>
        public string FileNameWithoutExtension => System.IO.Path.GetFileNameWithoutExtension(FileName);
        /// <summary>
        /// Includes the leading dot, as ".gx3" for "plan.gx3", and is empty when the name has none.
        /// </summary>
        public string Extension => System.IO.Path.GetExtension(FileName);

        public override ImageSource Icon
        {
            get
            {
                // Built anew on every read, with no cache, so a change to Lock shows on the next
                // read.
                if (Lock)
                {
                    return Converter.ConvertBitmaptToBitmapImageWithLock(ElviviaService.GetInstance().GetIcon());
                }
                return Converter.ConvertBitmaptToBitmapImage(ElviviaService.GetInstance().GetIcon());
            }
        }
    }


}
