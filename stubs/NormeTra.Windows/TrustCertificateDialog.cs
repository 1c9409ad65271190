// Stand-in for the GUI assembly of the missing NormeTra UA SDK: the dialog that asks whether to trust a
// certificate that failed validation. It gives up (does not trust) when the time is over.
// Compiled into 020's NormeTra.UaClient.Controls assembly, beside TrustCertificateDialogSettings.
using System;
using System.Text;
using System.Windows.Forms;
using NormeTra.UaBase;
using NormeTra.UaBase.Windows;

namespace NormeTra.UaClient.Controls
{
    public static class TrustCertificateDialog
    {
        /// <summary>
        /// Returns whether the user trusts the certificate; settings.SaveToTrustList tells whether to keep it.
        /// </summary>
        public static bool ShowDialog(IWin32Window parent, TrustCertificateDialogSettings settings, int timeout)
        {
            ICertificate certificate = settings.UntrustedCertificate;
            StringBuilder text = new StringBuilder();
            text.AppendLine("The certificate is not trusted: " + settings.ValidationError.ToString());
            text.AppendLine("Subject: " + certificate.SubjectName);
            text.AppendLine("Issuer: " + certificate.IssuerName);
            text.AppendLine("Valid: " + certificate.ValidFrom.ToLocalTime() + " - " + certificate.ValidTo.ToLocalTime());
            text.AppendLine("Thumbprint: " + certificate.Thumbprint);

            foreach (ICertificate issuer in settings.Issuers ?? new ICertificate[0])
            {
                text.AppendLine("Issued by: " + issuer.SubjectName);
            }

            using (DialogForm dialog = new DialogForm("Untrusted Certificate", 500, 250))
            using (Timer timer = new Timer { Interval = Math.Max(timeout, 1) })
            {
                dialog.SetContent(DialogForm.CreateTextView(text.ToString()));
                dialog.AddButton("Reject", DialogResult.No);
                dialog.AddButton("Trust", DialogResult.Yes);
                CheckBox saveCK = new CheckBox { Text = "Save to trust list", Checked = settings.SaveToTrustList, Dock = DockStyle.Bottom };
                dialog.Controls.Add(saveCK);
                saveCK.BringToFront();

                timer.Tick += (sender, e) => dialog.DialogResult = DialogResult.Cancel;
                timer.Start();

                bool trusted = dialog.ShowDialog(parent) == DialogResult.Yes;
                settings.SaveToTrustList = trusted && saveCK.Checked;
                return trusted;
            }
        }
    }
}
