using System.Threading;

namespace MelbeFen.Helper
{
    /// <summary>
    /// The named mutex that keeps the tool to one running instance.
    /// </summary>
    public static class SingleInstance
    {
        public const string MutexName = "GT Reporting Tool";

        /// <summary>
        /// Takes the mutex; createdNew is false when another instance already holds it.
        /// </summary>
        public static Mutex Take(out bool createdNew)
        {
            return new Mutex(true, MutexName, out createdNew);
        }
    }
}
