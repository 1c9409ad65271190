/*
 * Uses Module1.LiveBlocks to check that constructing ArchiveSharp makes one native block and
 * Dispose frees it.
 */
using Xunit;

namespace ArchiveSharp.Tests
{
    public class ArchiveSharpTests
    {
        [Fact]
        public void NativeArchiverIsMadeOnceAndDestroyedOnceAlsoWhenDisposedTwice()
        {
            int before = Module1.LiveBlocks;

            var archive = new ArchiveSharp();
            Assert.Equal(before + 1, Module1.LiveBlocks);

            archive.Dispose();
            Assert.Equal(before, Module1.LiveBlocks);

            // A second Dispose leaves the count unchanged.
            archive.Dispose();
            Assert.Equal(before, Module1.LiveBlocks);
        }
    }
}
