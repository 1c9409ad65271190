using System.Windows.Forms;

namespace MelbeFen.Helper
{
    /// <summary>
    /// The tray icon of the tool (auto mode and the Open/Exit menu).
    /// </summary>
    public static class ShowNotifications
    {
        public static NotifyIcon NotifyIcon { get; set; }
    }
}
