// Stand-in for the GUI assembly of the missing NormeTra UA SDK: the common frame of the stand-in dialogs
// below (a content area above a row of buttons). Compiled into 020's NormeTra.UaClient.Controls assembly.
using System.Drawing;
using System.Windows.Forms;
using NormeTra.UaClient.Controls;

namespace NormeTra.UaBase.Windows
{
    /// <summary>
    /// A dialog with one content control and a row of buttons at the bottom.
    /// </summary>
    public class DialogForm : Form
    {
        private readonly FlowLayoutPanel m_buttons;

        public DialogForm(string caption, int width, int height)
        {
            Text = caption;
            ClientSize = new Size(width, height);
            StartPosition = FormStartPosition.CenterParent;
            Icon = GuiUtils.GetDefaultIcon();
            m_buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, Height = 34 };
            Controls.Add(m_buttons);
        }

        /// <summary>
        /// Adds a button (from the right) that closes the dialog with the result.
        /// </summary>
        public Button AddButton(string text, DialogResult result)
        {
            Button button = new Button { Text = text, DialogResult = result, AutoSize = true };
            m_buttons.Controls.Add(button);
            return button;
        }

        /// <summary>
        /// Fills the dialog above the buttons with the control.
        /// </summary>
        public T SetContent<T>(T content) where T : Control
        {
            content.Dock = DockStyle.Fill;
            Controls.Add(content);
            content.BringToFront();
            return content;
        }

        /// <summary>
        /// A read-only text box for longer texts.
        /// </summary>
        public static TextBox CreateTextView(string text)
        {
            return new TextBox { Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Both, WordWrap = false, Text = text };
        }
    }
}
