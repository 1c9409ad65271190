using System;
using Model;

namespace GTReportConverter
{
    /// <summary>
    /// Report engine: turns the selected input files into a PDF report. Compile shell: the call
    /// the PDF preview makes; the engine is not written yet and throws NotSupportedException.
    /// </summary>
    public class GTReportGenerator
    {
        /// <summary>
        /// Path of the PDF made from the first selected file; status receives the converter's
        /// output.
        /// </summary>
        public string GetReport(ExplorerModel explorerModel, out string status)
        {
            throw new NotSupportedException();
        }

        // issue 15 writes the engine
        public bool ConvertToPDF(GTOutputData outputData, string destinationPath, out string status)
        {
            throw new NotSupportedException();
        }
    }
}
