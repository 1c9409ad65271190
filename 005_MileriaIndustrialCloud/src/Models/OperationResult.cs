/*
 * Carries an operation's outcome and the text passed back to the calling process through standard
 * output.
 */
using System;
using System.IO;
using System.Text;
using Mileria.IndustrialCloud.Environments;

namespace Mileria.IndustrialCloud.Models
{
    public class OperationResult
    {
        public IndustrialCloudResult Result {get;set;}

        public string OutArgument {get;set;} = string.Empty;

        public void WritePipe()
        {
            // UTF-16 little-endian bytes with no byte-order mark; the reader must decode the same
            // way.
            byte[] outputBytes = Encoding.Unicode.GetBytes(OutArgument);
            using( Stream stream = Console.OpenStandardOutput())
            {
                stream.Write(outputBytes, 0, outputBytes.Length);
                stream.Flush();
            }

        }
    }
}
