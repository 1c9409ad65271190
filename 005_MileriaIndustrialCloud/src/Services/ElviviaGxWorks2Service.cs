/*
 * Supplies the settings for ElviviaType.GXWorks2: registry key, type label, the .gxw extension,
 * icon and file-dialog filter.
 */
using System;
using System.Diagnostics.CodeAnalysis;
using Mileria.IndustrialCloud.Environments;
using Mileria.IndustrialCloud.Entities;

namespace Mileria.IndustrialCloud.Services
{
    [ExcludeFromCodeCoverage]
    internal class ElviviaGxWorks2Service : ElviviaService
    {
        public ElviviaGxWorks2Service(ElviviaType type) : base(type)
        {
        }

        /// <summary>
        /// The base class passes this to RegistryEntity.GetElviviaPath to find the executable
        /// started by OpenElvivia.
        /// </summary>
        protected override string ElviviaKey => "MELVIRIX\\SWnDN-GPPW2\\App";

        protected override string ElviviaTypeString => "GX Works2";

        protected override string[] SupportFileTypes => new string[] { ".gxw" };

        protected override System.Drawing.Bitmap Icon => Properties.Resources.gx2file;

        protected override bool SupportComparison => true;

        public override string GetFilterSring()
        {
            return "GX Works2 Project (*.gxw)|*.gxw";
        }

        /// <summary>
        /// Any call throws NotSupportedException, so this type never runs a comparison.
        /// </summary>
        public override void Compare(string sourceFilePath, string destinationFilePath)
        {
            throw new NotSupportedException();
        }
    }
}
