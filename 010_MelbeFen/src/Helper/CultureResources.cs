using System.Globalization;
using System.Threading;

namespace MelbeFen.Helper
{
    /// <summary>
    /// Switches the language of the tool's texts.
    /// </summary>
    public static class CultureResources
    {
        public static void ChangeCulture(CultureInfo culture)
        {
            Properties.Resources.Culture = culture;
            Thread.CurrentThread.CurrentUICulture = culture;
        }
    }
}
