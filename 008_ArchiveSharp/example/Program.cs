using System;

namespace ArchiveSharp.Example
{
    /// <summary>
    /// Example of ArchiveSharp: creates the wrapper, disposes it and prints after each step how many native
    /// archivers the stand-in holds (made once, destroyed once).
    /// </summary>
    static class Program
    {
        static void Main()
        {
            Console.WriteLine("Native archivers before:  " + Module1.LiveBlocks);

            ArchiveSharp archive = new ArchiveSharp();
            Console.WriteLine("After new ArchiveSharp(): " + Module1.LiveBlocks);

            archive.Dispose();
            Console.WriteLine("After Dispose():          " + Module1.LiveBlocks);
        }
    }
}
