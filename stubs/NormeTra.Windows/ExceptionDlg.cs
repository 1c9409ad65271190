// Stand-in for the GUI assembly of the missing NormeTra UA SDK: the dialog that shows an exception
// (its messages, status code and stack). Compiled into 020's NormeTra.UaClient.Controls assembly.
using System;
using System.Text;
using System.Windows.Forms;
using NormeTra.UaBase.Windows;

namespace NormeTra.UaBase
{
    /// <summary>
    /// Shows an exception to the user.
    /// </summary>
    public static class ExceptionDlg
    {
        /// <summary>
        /// Shows the exception and its inner exceptions in a modal dialog.
        /// </summary>
        public static void Show(string caption, Exception exception)
        {
            StringBuilder text = new StringBuilder();

            for (Exception current = exception; current != null; current = current.InnerException)
            {
                StatusException statusException = current as StatusException;

                text.Append(current.GetType().Name).Append(": ").AppendLine(current.Message);

                if (statusException != null)
                {
                    text.AppendLine(statusException.StatusCode.ToString());
                }

                text.AppendLine(current.StackTrace).AppendLine();
            }

            using (DialogForm dialog = new DialogForm(String.IsNullOrEmpty(caption) ? "Error" : caption, 600, 300))
            {
                dialog.SetContent(DialogForm.CreateTextView(text.ToString()));
                dialog.AddButton("OK", DialogResult.OK);
                dialog.ShowDialog();
            }
        }
    }
}
