// Stand-in for the GUI assembly of the missing NormeTra UA SDK: small helpers of the dialogs (the default
// window icon, a blank placeholder; message boxes) and the interfaces of the session controls.
// Compiled into 020's NormeTra.UaClient.Controls assembly.
using System.Drawing;
using System.Windows.Forms;

namespace NormeTra.UaClient.Controls
{
    /// <summary>
    /// A control or form that works with the application's current session.
    /// </summary>
    public interface ISessionControl
    {
        void ChangeSession(Session session);
    }

    public delegate void NodeSelectedEventHandler(object sender, NodeSelectedEventArgs e);

    public static class GuiUtils
    {
        /// <summary>
        /// The icon of the dialogs.
        /// </summary>
        public static Icon GetDefaultIcon()
        {
            using (System.IO.Stream stream = typeof(GuiUtils).Assembly.GetManifestResourceStream("NormeTra.Windows.DefaultIcon.ico"))
            {
                return new Icon(stream);
            }
        }
    }

    public static class MessageDialog
    {
        public static DialogResult Show(IWin32Window owner, string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon)
        {
            return MessageBox.Show(owner, text, caption, buttons, icon);
        }
    }
}
