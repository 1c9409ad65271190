/*
 * Supplies the settings for ElviviaType.GTWorks3: registry key, type label, the .gtx extension,
 * icon and file-dialog filter. It also provides a Compare that launches the installed executable.
 */
using System.Diagnostics.CodeAnalysis;
using Mileria.IndustrialCloud.Environments;
using Mileria.IndustrialCloud.Entities;
using System.Diagnostics;

namespace Mileria.IndustrialCloud.Services
{
    [ExcludeFromCodeCoverage]
    internal class ElviviaGtWorks3Service : ElviviaService
    {
        public ElviviaGtWorks3Service(ElviviaType type) : base(type)
        {
        }

        protected override string ElviviaKey => "MELVIRIX\\SWnDN-GTD3_2000\\App";

        protected override string ElviviaTypeString => "GT Works3";

        protected override string[] SupportFileTypes => new string[] { ".gtx" };

        protected override System.Drawing.Bitmap Icon => Properties.Resources.gt3file;

        protected override bool SupportComparison => true;

        public override string GetFilterSring()
        {
            return "GOT2000 (*.gtx)|*.gtx";
        }

        /// <summary>
        /// Starts the executable found through GetElviviaPath with both paths quoted around
        /// /AutoRun PV, and returns without waiting. With UseShellExecute false, the registry value
        /// must point at an executable.
        /// </summary>
        public override void Compare(string sourceFilePath, string destinationFilePath)
        {
            var processStartInfo = new ProcessStartInfo()
            {
                FileName = GetElviviaPath(),
                Arguments = $"\"{sourceFilePath}\" /AutoRun PV  \"{destinationFilePath}\"",
                UseShellExecute = false,
            };
            var process = new Process() { StartInfo = processStartInfo };
            process.Start();
        }
    }
}
