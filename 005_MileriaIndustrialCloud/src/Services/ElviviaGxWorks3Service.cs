/*
 * Supplies the settings for ElviviaType.GXWorks3: registry key, type label, the .gx3 extension,
 * icon and file-dialog filter.
 */
using System;
using System.Diagnostics.CodeAnalysis;
using Mileria.IndustrialCloud.Environments;
using Mileria.IndustrialCloud.Entities;

namespace Mileria.IndustrialCloud.Services
{
    [ExcludeFromCodeCoverage]
    internal class ElviviaGxWorks3Service : ElviviaService
    {
        public ElviviaGxWorks3Service(ElviviaType type) : base(type)
        {
        }

        /// <summary>
        /// The base class passes this to RegistryEntity.GetElviviaPath to find the executable
        /// started by OpenElvivia.
        /// </summary>
        protected override string ElviviaKey => "MELVIRIX\\SWnDN-GPPW3\\App";

        protected override string ElviviaTypeString => "GX Works3";

        protected override string[] SupportFileTypes => new string[] { ".gx3" };

        protected override System.Drawing.Bitmap Icon => Properties.Resources.gx3file;

        protected override bool SupportComparison => true;

        public override string GetFilterSring()
        {
            return "GX Works3 Project (*.gx3)|*.gx3";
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
