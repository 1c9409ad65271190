/*
 * Drives TrustListControl through its private menu items and checks both its grid and the
 * certificate stores it was given. Each test makes its stores and a peer certificate under a fresh
 * temp folder, which Dispose deletes. The first test starts the certificate as rejected, then
 * trusts, views and deletes it. The second test imports the certificate from a file through the
 * open-file dialog, which Ui.Answer fills in.
 */
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using NormeTra.UaBase;
using Xunit;

namespace NormeTra.UaClient.Controls.Tests
{
    public sealed class TrustListControlTests : IDisposable
    {
        // TrustListControl's private CertificateStatus values.
        private const int Trusted = 1, Rejected = 3;

        /// <summary>
        /// xUnit makes a new instance for each test, so each test gets its own folder and the two
        /// tests never share store files.
        /// </summary>
        private readonly string m_folder = Path.Combine(Path.GetTempPath(), "trustlist-" + Guid.NewGuid().ToString("N"));

        public void Dispose()
        {
            Directory.Delete(m_folder, true);
        }

        private ICertificateStore CreateStore(string name)
        {
            // Each store is a subfolder of m_folder named for its role, so the recursive delete in
            // Dispose removes all of them.
            return SecurityUtils.CreateStore(new DefaultSecurityProvider(), Path.Combine(m_folder, name), false, false);
        }

        [Fact]
        public void TrustListControlMovesARejectedCertificateToTheTrustedStore()
        {
            ApplicationInstance application = new ApplicationInstance
            {
                TrustedStore = CreateStore("trusted"),
                IssuerStore = CreateStore("issuers"),
                RejectedStore = CreateStore("rejected")
            };

            ICertificate peer = new DefaultSecurityProvider().CreateCertificateFactory().CreateCertificate(
                Path.Combine(m_folder, "peer"), new CreateCertificateSettings { CommonName = "Peer", KeySize = 1024 });
            // Putting the certificate in the rejected store first lets the test see its row change
            // from Rejected to Trusted.
            application.RejectedStore.Add(peer, false, false, null);

            TrustListControl control = new TrustListControl();

            // Showing the control in a form gives the grid a live window and binding context,
            // which the row checks below rely on; disposing the form also disposes the control.
            using (Ui.Show(control))
            {
                control.Initialize(application);
                DataGridView grid = Ui.Find<DataGridView>(control, "CertificatesGridView");
                // Single also asserts that the grid holds exactly one row, the rejected
                // certificate; DataBoundItem gives the DataRowView whose Status column is read.
                DataRowView row = (DataRowView)grid.Rows.Cast<DataGridViewRow>().Single().DataBoundItem;
                Assert.Equal(Rejected, Convert.ToInt32(row.Row["Status"]));

                grid.Rows[0].Selected = true;
                // The menu items are private fields, so MenuItem reads them by reflection; the
                // click acts on the row selected just above.
                MenuItem(control, "TrustMenuItem").PerformClick();

                // The same DataRowView read earlier is checked again, so the control must update
                // the row in place rather than rebuild the table.
                Assert.Equal(Trusted, Convert.ToInt32(row.Row["Status"]));
                Assert.NotNull(application.TrustedStore.Find(peer.Thumbprint, false));
                Assert.Null(application.RejectedStore.Find(peer.Thumbprint, false));

                // View shows the certificate's data members.
                string view = null;

                // While the View click below blocks in the modal dialog, the answer copies the
                // dialog's only text box and presses OK to close it.
                using (Ui.Answer<EditComplexValueDlg>(form => true, form =>
                {
                    view = Ui.FindAll<TextBox>(form).Single().Text;
                    Ui.Click(form, "OK");
                }))
                {
                    MenuItem(control, "ViewMenuItem").PerformClick();
                }

                Assert.Contains("CommonName: Peer", view);
                Assert.Contains("Thumbprint: " + peer.Thumbprint, view);

                // delete takes it out of every store.
                MenuItem(control, "DeleteMenuItem").PerformClick();
                // Delete removes the grid row as well as the certificate in the trusted store,
                // where it was last placed.
                Assert.Empty(grid.Rows);
                Assert.Empty(application.TrustedStore);
            }
        }

        [Fact]
        public void TrustListControlImportsANewCertificateFileIntoTheTrustedStore()
        {
            ApplicationInstance application = new ApplicationInstance { TrustedStore = CreateStore("trusted"), IssuerStore = CreateStore("issuers") };
            ICertificate peer = new DefaultSecurityProvider().CreateCertificateFactory().CreateCertificate(
                Path.Combine(m_folder, "peer"), new CreateCertificateSettings { CommonName = "Peer", KeySize = 1024 });
            string file = Path.Combine(m_folder, "peer.der");
            // The file holds the certificate's raw data under a .der name, so the import has a
            // file on disk to read.
            File.WriteAllBytes(file, peer.GetRawData(false));

            TrustListControl control = new TrustListControl();
            control.Initialize(application);

            // the file dialog (Mono's is a form) is given the file's path in its editable box.
            using (Ui.Answer<Form>(form => form.Text == "Open", form =>
            {
                Ui.FindAll<ComboBox>(form).Single(box => box.DropDownStyle == ComboBoxStyle.DropDown).Text = file;
                Ui.Click(form, "Open");
            }))
            {
                MenuItem(control, "ImportMenuItem").PerformClick();
            }

            Assert.NotNull(application.TrustedStore.Find(peer.Thumbprint, false));
            DataGridView grid = Ui.Find<DataGridView>(control, "CertificatesGridView");
            // The grid's data source is a DataView, and its single row must show the imported
            // certificate as Trusted.
            Assert.Equal(Trusted, Convert.ToInt32(((DataView)grid.DataSource).Cast<DataRowView>().Single().Row["Status"]));
            // This control was never put in a form, so it is disposed here by hand.
            control.Dispose();
        }

        private static ToolStripMenuItem MenuItem(TrustListControl control, string name)
        {
            // GetField gives null for an unknown name, so a renamed field fails here with a
            // NullReferenceException rather than an assertion.
            return (ToolStripMenuItem)typeof(TrustListControl).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(control);
        }
    }
}
