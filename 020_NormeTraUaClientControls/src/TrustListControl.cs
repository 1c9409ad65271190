/*
 * Shows an application instance's trusted, issuer and rejected certificate stores in one grid and
 * lets the user move certificates between those stores, delete them, import them from DER files
 * and export them. Initialize fills a DataTable from the three stores, and the grid is bound to
 * that table's default view, so each row carries the certificate object next to its display
 * columns. Every store change goes through MoveCertificate, which edits the stores and then
 * updates the matching row's status, and each handler that changes stores commits the table with
 * AcceptChanges afterwards. The popup menu offers actions based on the status and CA flag shared
 * by the selected rows. Initialize must run before any menu action, because those actions read the
 * application instance it stores.
 */
using System;
using System.IO;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using System.Collections.Generic;
using System.ComponentModel;
using NormeTra.UaBase;

namespace NormeTra.UaClient.Controls
{
    /// <summary>
    /// A control used to trust server certificates.
    /// </summary>
    public class TrustListControl : UserControl
    {
        #region TrustList Class
        /// <summary>
        /// A control used to trust server certificates.
        /// </summary>
        public TrustListControl()
        {
            InitializeComponent();

            // Without this the grid would add its own columns for every table column, including
            // the raw certificate object. The designer columns bind to table columns through
            // DataPropertyName.
            CertificatesGridView.AutoGenerateColumns = false;
            
            // The column order below is relied on elsewhere by position: index 1 is Status, 6 is
            // Thumbprint and 7 is the certificate object. Inserting or reordering a column here
            // would break those lookups.
            m_dataset = new DataSet();
            m_dataset.Tables.Add("Certificates");
            m_dataset.Tables[0].Columns.Add("Subject",     typeof(string));
            m_dataset.Tables[0].Columns.Add("Status",      typeof(CertificateStatus));
            m_dataset.Tables[0].Columns.Add("Issuer",      typeof(string));
            m_dataset.Tables[0].Columns.Add("IsCa",        typeof(string));
            m_dataset.Tables[0].Columns.Add("ValidFrom",   typeof(string));
            m_dataset.Tables[0].Columns.Add("ValidTo",     typeof(string));
            m_dataset.Tables[0].Columns.Add("Thumbprint",  typeof(string));
            // Holds the certificate itself, so menu actions can reach it from a selected row
            // without searching the stores again.
            m_dataset.Tables[0].Columns.Add("Certificate", typeof(ICertificate));

            // Binding to the default view lets the grid sort and reorder rows without changing the
            // underlying table's row order.
            CertificatesGridView.DataSource = m_dataset.Tables[0].DefaultView; 
        }
        #endregion

        #region Private Types
        /// <summary>
        /// The possible states for a certificate and the actions which have been taken so far.
        /// </summary>
        private enum CertificateStatus
        {
            /// <summary>
            /// The certificate has no actions asigned. 
            /// </summary>
            Unknown,

            /// <summary>
            /// The application instance has trusted the certificate.
            /// </summary>
            Trusted,

            /// <summary>
            /// The certificate has an untrusted issuer.
            /// </summary>
            UntrustedIssuer,

            /// <summary>
            /// The certificate has been rejected by the application instance.
            /// </summary>
            Rejected
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Loads the certificates in the application instance.
        /// </summary>
        /// <param name="application">The associated application instance.</param>
        public void Initialize(ApplicationInstance application)
        {
            // Stored for later use by the menu handlers, which all read the stores through this
            // field.
            m_application = application;

            // Clearing first lets Initialize be called again for another application without
            // leaving old rows.
            m_dataset.Tables[0].Rows.Clear();

            // Stores are loaded in priority order: trusted, then issuer, then rejected.
            // AddCertificate skips a non-trusted entry whose thumbprint already belongs to a
            // higher-priority store, so a certificate in both the trusted and rejected stores
            // shows once, as Trusted.
            if (application.TrustedStore != null)
            {
                foreach (ICertificate certificate in application.TrustedStore)
                {
                    AddCertificate(CertificateStatus.Trusted, certificate);
                }
            }

            if (application.IssuerStore != null)
            {
                foreach (ICertificate certificate in application.IssuerStore)
                {
                    AddCertificate(CertificateStatus.UntrustedIssuer, certificate);
                }
            }

            if (application.RejectedStore != null)
            {
                foreach (ICertificate certificate in application.RejectedStore)
                {
                    AddCertificate(CertificateStatus.Rejected, certificate);
                }
            }

            // Clears any selection the grid made while rows were added, so the popup menu starts
            // with nothing selected.
            foreach (DataGridViewRow row in CertificatesGridView.SelectedRows)
            {
                row.Selected = false;
            }
        }

        /// <summary>
        /// Returns the first selected certificate.
        /// </summary>
        /// <returns>The currently selected certificate.</returns>
        private ICertificate GetFirstSelectedCertificate()
        {
            // Returns the certificate from the first entry of the SelectedRows collection that is
            // bound to a table row. Returns null when no such row is selected.
            foreach (DataGridViewRow row in CertificatesGridView.SelectedRows)
            {
                DataRowView rowView = row.DataBoundItem as DataRowView;
                    
                if (rowView != null)
                {
                    // Index 7 is the Certificate column filled by AddCertificate.
                    return (ICertificate)rowView.Row[7];
                }
            }

            return null;
        }

        /// <summary>
        /// Sets the status for the specified certificate.
        /// </summary>
        /// <param name="thumbprint">The thumbprint.</param>
        /// <param name="status">The new status.</param>
        private void SetCertificateStatus(string thumbprint, CertificateStatus status)
        {
            // Linear scan by thumbprint (column 6). Only the first matching row is updated, and
            // nothing changes when no row matches.
            foreach (DataRow row in m_dataset.Tables[0].Rows)
            {
                if ((string)row[6] == thumbprint)
                {
                    // Writing the Status column lets the bound grid show the new status without
                    // reloading.
                    row[1] = status;
                    break;
                }
            }
        }

        /// <summary>
        /// Returns the status of the certificate.
        /// </summary>
        /// <param name="thumbprint">The thumbprint.</param>
        /// <returns>The current status for the certificate.</returns>
        private CertificateStatus GetCertificateStatus(string thumbprint)
        {
            // Asks the stores themselves rather than the grid. The checks run in priority order,
            // so a thumbprint present in several stores reports the first one found: Trusted, then
            // UntrustedIssuer, then Rejected. A null store is treated as not containing the
            // certificate.
            if (m_application.TrustedStore  != null && m_application.TrustedStore.Find(thumbprint, false) != null)
            {
                return CertificateStatus.Trusted;
            }

            if (m_application.IssuerStore != null && m_application.IssuerStore.Find(thumbprint, false) != null)
            {
                return CertificateStatus.UntrustedIssuer;
            }

            if (m_application.RejectedStore != null && m_application.RejectedStore.Find(thumbprint, false) != null)
            {
                return CertificateStatus.Rejected;
            }

            // Unknown means the thumbprint is in none of the three stores.
            return CertificateStatus.Unknown;
        }

        /// <summary>
        /// Moves a certificate from one store to another.
        /// </summary>
        /// <param name="certificate">The certificate.</param>
        /// <param name="status">The status (the store to move the certificate to).</param>
        private void MoveCertificate(ICertificate certificate, CertificateStatus status)
        {
            // remove from the trust list.
            if (m_application.TrustedStore != null && status != CertificateStatus.Trusted)
            {
                // The certificate is first removed from every store except the target, so
                // afterwards it sits in at most one store. Passing Unknown as the status removes
                // it from all three and adds it nowhere, which is how DeleteMenuItem_Click removes
                // certificates.
                m_application.TrustedStore.Remove(certificate.Thumbprint);
            }

            // remove from the issuer list.
            if (m_application.IssuerStore != null && status != CertificateStatus.UntrustedIssuer)
            {
                m_application.IssuerStore.Remove(certificate.Thumbprint);
            }

            // remove from the rejected list.
            if (m_application.RejectedStore != null && status != CertificateStatus.Rejected)
            {
                m_application.RejectedStore.Remove(certificate.Thumbprint);
            }

            // add to the trust list.
            if (m_application.TrustedStore != null && status == CertificateStatus.Trusted)
            {
                // The Find check skips adding the certificate when the target store already holds
                // that thumbprint.
                if (m_application.TrustedStore.Find(certificate.Thumbprint, false) == null)
                {
                    m_application.TrustedStore.Add(certificate, false, false, null);
                }
            }

            // add to the issuer list.
            if (m_application.IssuerStore != null && status == CertificateStatus.UntrustedIssuer)
            {
                if (m_application.IssuerStore.Find(certificate.Thumbprint, false) == null)
                {
                    m_application.IssuerStore.Add(certificate, false, false, null);
                }
            }

            // add to the rejected list.
            if (m_application.RejectedStore != null && status == CertificateStatus.Rejected)
            {
                if (m_application.RejectedStore.Find(certificate.Thumbprint, false) == null)
                {
                    m_application.RejectedStore.Add(certificate, false, false, null);
                }
            }

            // update status.
            SetCertificateStatus(certificate.Thumbprint, status);
        }

        /// <summary>
        /// Adds a certificate to the list.
        /// </summary>
        /// <param name="status">The status.</param>
        /// <param name="certificate">The certificate.</param>
        private void AddCertificate(CertificateStatus status, ICertificate certificate)
        {
            // Trusted entries are always listed. For any other status the row is skipped when the
            // stores report a different status. For example, an issuer-store certificate that is
            // also trusted gets Trusted from GetCertificateStatus, which is neither Unknown nor
            // UntrustedIssuer, so the function returns without adding a row.
            if (status != CertificateStatus.Trusted)
            {
                CertificateStatus currentStatus = GetCertificateStatus(certificate.Thumbprint);

                if (currentStatus != CertificateStatus.Unknown && currentStatus != status)
                {
                    return;
                }
            }

            // do not load intermediate certificates into the issuer store.
            if (status == CertificateStatus.UntrustedIssuer)
            {
                // A certificate that is not a CA is left out of the grid when it comes from the
                // issuer store.
                if (!certificate.IsCertificateAuthority)
                {
                    return;
                }
            }

            // Column values are set by index and must follow the column order declared in the
            // constructor.
            DataRow row = m_dataset.Tables[0].NewRow();

            row[0] = certificate.SubjectName;
            row[1] = status;
            
            // A certificate whose subject and issuer names are equal strings is shown as
            // self-signed, not by its issuer name.
            string issuer = "Self-signed";
            
            if (certificate.SubjectName != certificate.IssuerName)
            {
                issuer = certificate.IssuerName;
            }

            row[2] = issuer;
            // Shown as the bool's text, "True" or "False".
            row[3] = certificate.IsCertificateAuthority.ToString();
            // Dates are converted to local time and shortened to the date only, for example
            // 2024-03-05. Because they are stored as strings, sorting by these columns compares
            // text, which still matches date order in this format.
            row[4] = certificate.ValidFrom.ToLocalTime().ToString("yyyy-MM-dd");
            row[5] = certificate.ValidTo.ToLocalTime().ToString("yyyy-MM-dd");
            row[6] = certificate.Thumbprint;
            row[7] = certificate;

            m_dataset.Tables[0].Rows.Add(row);
        }
        #endregion

        #region Private Fields
        /// <summary>
        /// Backing table for the grid. Its rows are created and changed only through
        /// AddCertificate, SetCertificateStatus and row deletion.
        /// </summary>
        private DataSet m_dataset;
        /// <summary>
        /// Set by Initialize and read by every store operation, so it is null until Initialize has
        /// run.
        /// </summary>
        private ApplicationInstance m_application;
        /// <summary>
        /// Remembers the last imported or exported file, so its folder is offered the next time a
        /// file dialog opens.
        /// </summary>
        private FileInfo m_lastFile;
        #endregion

        #region Control Event Handlers
        /// <summary>
        /// Updates the settings when the popup menu is opened.
        /// </summary>
        private void PopupMenuStrip_Opening(object sender, CancelEventArgs e)
        {
            // View and Export act on a single certificate, so they need exactly one selected row.
            // Delete works on any non-empty selection.
            ViewMenuItem.Enabled = CertificatesGridView.SelectedRows.Count == 1;
            ExportMenuItem.Enabled = CertificatesGridView.SelectedRows.Count == 1;
            DeleteMenuItem.Enabled = CertificatesGridView.SelectedRows.Count > 0;

            // Works out one status and one CA flag shared by all selected rows. Unknown doubles as
            // "not yet seen" and as "mixed", so a selection with different statuses ends as
            // Unknown.
            CertificateStatus status = CertificateStatus.Unknown;
            bool? isCertificateAuthority = null;
            
            foreach (DataGridViewRow row in CertificatesGridView.SelectedRows)
            {
                DataRowView rowView = row.DataBoundItem as DataRowView;
                    
                if (rowView != null)
                {
                    CertificateStatus newStatus = (CertificateStatus)rowView.Row[1];

                    if (status == CertificateStatus.Unknown)
                    {
                        status = newStatus;
                        isCertificateAuthority = ((ICertificate)rowView.Row[7]).IsCertificateAuthority;
                    }
                    else
                    {
                        // Mixed CA flags clear the flag to null, and the Untrust item then stays
                        // hidden. For example, two Trusted rows where only one is a CA show Reject
                        // but not Untrust.
                        if (isCertificateAuthority != null && isCertificateAuthority.Value != ((ICertificate)rowView.Row[7]).IsCertificateAuthority)
                        {
                            isCertificateAuthority = null;
                        }

                        if (status != newStatus)
                        {
                            // The loop stops at the first status mismatch, because a mixed
                            // selection hides every move action anyway.
                            status = CertificateStatus.Unknown;
                            isCertificateAuthority = null;
                            break;
                        }
                    }
                }
            }

            // Each action is hidden when it would not change anything, and Untrust is shown only
            // when every selected row is a CA. For example, two Rejected CA rows show Trust and
            // Untrust but hide Reject. No selection, or a selection with mixed statuses, hides all
            // three actions.
            switch (status)
            {
                case CertificateStatus.Trusted:         TrustMenuItem.Visible = false; UntrustMenuItem.Visible = isCertificateAuthority.GetValueOrDefault();     RejectMenuItem.Visible = true;  break;
                case CertificateStatus.UntrustedIssuer: TrustMenuItem.Visible = true;  UntrustMenuItem.Visible = false;                                          RejectMenuItem.Visible = true;  break;
                case CertificateStatus.Rejected:        TrustMenuItem.Visible = true;  UntrustMenuItem.Visible = isCertificateAuthority.GetValueOrDefault();     RejectMenuItem.Visible = false; break;
                default:                                TrustMenuItem.Visible = false; UntrustMenuItem.Visible = false;                                         RejectMenuItem.Visible = false; break;
            }
        }

        /// <summary>
        /// Shows the currently selected certificate.
        /// </summary>
        private void ViewMenuItem_Click(object sender, System.EventArgs e)
        {
            try
            {
                // This handler is also wired to the grid's DoubleClick event, so a double-click
                // shows the first selected certificate.
                ICertificate certificate = GetFirstSelectedCertificate();

                if (certificate != null)
                {
                    EditComplexValueDlg dlg = new EditComplexValueDlg();

                    dlg.ShowDialog(
                        "Certificate",
                        new CertificateWrapper(certificate),
                        certificate.SubjectName,
                        true);
                }
            }
            catch (Exception exception)
            {
                // Errors go to a dialog instead of propagating out of the UI event.
                ExceptionDlg.Show(this.Text, exception);
            }    
        }

        /// <summary>
        /// Imports a certificate file and adds it to a store.
        /// </summary>
        private void ImportMenuItem_Click(object sender, System.EventArgs e)
        {
            try
            {
                if (m_lastFile == null)
                {
                    // On first use the working directory stands in for the last file.
                    // FileInfo.DirectoryName of that path is its parent folder, so the first
                    // dialog opens one level above the working directory.
                    m_lastFile = new FileInfo(Environment.CurrentDirectory);
                }

                OpenFileDialog dialog = new OpenFileDialog();
                
                dialog.CheckFileExists = true;
                dialog.CheckPathExists = true;
                dialog.DefaultExt = "*.der";
                dialog.Filter = "Certificate Files (*.der)|*.der|All Files (*.*)|*.*";
                dialog.Multiselect = false;
                dialog.ValidateNames = true;
                dialog.FileName = "";
                dialog.InitialDirectory = m_lastFile.DirectoryName;
                dialog.RestoreDirectory = true;

                // Cancelling leaves m_lastFile and the stores unchanged.
                if (dialog.ShowDialog() != DialogResult.OK)
                {
                    return;
                }

                // remember the last imported file.
                m_lastFile = new FileInfo(dialog.FileName);

                // load the certificate.
                ICertificate certificate = SecurityUtils.LoadCertificate(File.ReadAllBytes(m_lastFile.FullName), false);

                // A CA certificate goes to the issuer store, and any other certificate goes to the
                // trusted store.
                CertificateStatus status = CertificateStatus.Trusted;

                if (certificate.IsCertificateAuthority)
                {
                    status = CertificateStatus.UntrustedIssuer;
                }

                // A certificate already in a store is moved, which also updates its row. A new one
                // gets a grid row from AddCertificate and is then added to its store.
                if (GetCertificateStatus(certificate.Thumbprint) != CertificateStatus.Unknown)
                {
                    MoveCertificate(certificate, status);
                }
                else
                {
                    AddCertificate(status, certificate);
                    MoveCertificate(certificate, status);
                }

                // Commits the added or changed rows, so the table holds no pending row states.
                m_dataset.AcceptChanges();
            }
            catch (Exception exception)
            {
                ExceptionDlg.Show(this.Text, exception);
            }
        }

        /// <summary>
        /// Exports the currently selected certificate.
        /// </summary>
        private void ExportMenuItem_Click(object sender, System.EventArgs e)
        {
            try
            {
                // Returns quietly when nothing is selected. The menu item is enabled only for a
                // single selected row.
                ICertificate certificate = GetFirstSelectedCertificate();

                if (certificate == null)
                {
                    return;
                }

                if (m_lastFile == null)
                {
                    m_lastFile = new FileInfo(Environment.CurrentDirectory);
                }

                SaveFileDialog dialog = new SaveFileDialog();
                
                dialog.CheckFileExists = false;
                dialog.CheckPathExists = true;
                dialog.DefaultExt = ".der";
                dialog.Filter = "Certificate Files (*.der)|*.der|All Files (*.*)|*.*";
                dialog.ValidateNames = true;
                dialog.Title = "Save Certificate File";
                // Suggests a file name from the common name and thumbprint, for example "MyServer
                // [AB12…].der".
                dialog.FileName = string.Format("{0} [{1}].der", certificate.CommonName, certificate.Thumbprint);
                dialog.InitialDirectory = m_lastFile.DirectoryName;

                if (dialog.ShowDialog() != DialogResult.OK)
                {
                    return;
                }

                // remember the last exported file.
                m_lastFile = new FileInfo(dialog.FileName);

                // save the certificate in DER format.
                File.WriteAllBytes(m_lastFile.FullName, certificate.GetRawData(false));
            }
            catch (Exception exception)
            {
                ExceptionDlg.Show(this.Text, exception);
            }
        }

        /// <summary>
        /// Trusts the selected certificates.
        /// </summary>
        private void TrustMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                // Each selected row is moved separately, so an exception partway through leaves
                // the earlier rows already moved before the error dialog appears.
                foreach (DataGridViewRow row in CertificatesGridView.SelectedRows)
                {
                    DataRowView rowView = row.DataBoundItem as DataRowView;

                    if (rowView != null)
                    {
                        ICertificate certificate = (ICertificate)rowView.Row[7];
                        MoveCertificate(certificate, CertificateStatus.Trusted);
                    }
                }

                m_dataset.AcceptChanges();
            }
            catch (Exception exception)
            {
                ExceptionDlg.Show(this.Text, exception);
            }
        }

        /// <summary>
        /// Untrusts the selected certificates.
        /// </summary>
        private void UntrustMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                foreach (DataGridViewRow row in CertificatesGridView.SelectedRows)
                {
                    DataRowView rowView = row.DataBoundItem as DataRowView;

                    if (rowView != null)
                    {
                        ICertificate certificate = (ICertificate)rowView.Row[7];
                        
                        // A selected certificate that is not a CA is skipped here, since the
                        // issuer store only takes CA certificates.
                        if (certificate.IsCertificateAuthority)
                        {
                            MoveCertificate(certificate, CertificateStatus.UntrustedIssuer);
                        }
                    }
                }

                m_dataset.AcceptChanges();
            }
            catch (Exception exception)
            {
                ExceptionDlg.Show(this.Text, exception);
            }
        }

        /// <summary>
        /// Rejects the selected certificates.
        /// </summary>
        private void RejectMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                foreach (DataGridViewRow row in CertificatesGridView.SelectedRows)
                {
                    DataRowView rowView = row.DataBoundItem as DataRowView;

                    if (rowView != null)
                    {
                        ICertificate certificate = (ICertificate)rowView.Row[7];
                        // Removes the certificate from the trusted and issuer stores and adds it
                        // to the rejected store.
                        MoveCertificate(certificate, CertificateStatus.Rejected);
                    }
                }

                m_dataset.AcceptChanges();
            }
            catch (Exception exception)
            {
                ExceptionDlg.Show(this.Text, exception);
            }
        }

        /// <summary>
        /// Removes the selected certificates from the application's certificate stores.
        /// </summary>
        private void DeleteMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                // Rows are collected before any are deleted, because deleting while enumerating
                // SelectedRows would change that collection during the loop.
                List<DataRow> rowsToDelete = new List<DataRow>();

                foreach (DataGridViewRow row in CertificatesGridView.SelectedRows)
                {
                    DataRowView rowView = row.DataBoundItem as DataRowView;
                    
                    if (rowView != null)
                    {
                        rowsToDelete.Add(rowView.Row);
                    }
                }

                foreach (DataRow rowToDelete in rowsToDelete)
                {
                    ICertificate certificate = (ICertificate)rowToDelete[7];
                    // Unknown removes the certificate from all three stores before its row is
                    // deleted.
                    MoveCertificate(certificate, CertificateStatus.Unknown);
                    rowToDelete.Delete();
                }

                // Makes the row deletions final, so they are removed from the table and no longer
                // shown.
                m_dataset.AcceptChanges();
            }
            catch (Exception exception)
            {
                ExceptionDlg.Show(this.Text, exception);
            }
        }
        #endregion

        #region Component Designer generated code
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Releases the components owned by the designer container, including the popup menu,
            // when the control is disposed.
            if (disposing && components != null)
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle30 = new System.Windows.Forms.DataGridViewCellStyle();
            this.PopupMenuStrip = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.ViewMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.Seperator01MenuItem = new System.Windows.Forms.ToolStripSeparator();
            this.TrustMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.UntrustMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.RejectMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.DeleteMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.Seperator02MenuItem = new System.Windows.Forms.ToolStripSeparator();
            this.ImportMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ExportMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.CertificatesGridView = new System.Windows.Forms.DataGridView();
            this.SubjectColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.StatusColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.IssuerColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.IsCaColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ValidFromColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ValidToColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ThumbprintColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.PopupMenuStrip.SuspendLayout();
            this.SuspendLayout();
            // 
            // PopupMenuStrip
            // 
            this.PopupMenuStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ViewMenuItem,
            this.Seperator01MenuItem,
            this.TrustMenuItem,
            this.UntrustMenuItem,
            this.RejectMenuItem,
            this.DeleteMenuItem,
            this.Seperator02MenuItem,
            this.ImportMenuItem,
            this.ExportMenuItem});
            this.PopupMenuStrip.Name = "PopupMenuStrip";
            this.PopupMenuStrip.Size = new System.Drawing.Size(120, 170);
            this.PopupMenuStrip.Opening += new System.ComponentModel.CancelEventHandler(this.PopupMenuStrip_Opening);
            // 
            // ViewMenuItem
            // 
            this.ViewMenuItem.Name = "ViewMenuItem";
            this.ViewMenuItem.Size = new System.Drawing.Size(119, 22);
            this.ViewMenuItem.Text = "View...";
            this.ViewMenuItem.Click += new System.EventHandler(this.ViewMenuItem_Click);
            // 
            // Seperator01MenuItem
            // 
            this.Seperator01MenuItem.Name = "Seperator01MenuItem";
            this.Seperator01MenuItem.Size = new System.Drawing.Size(116, 6);
            // 
            // TrustMenuItem
            // 
            this.TrustMenuItem.Name = "TrustMenuItem";
            this.TrustMenuItem.Size = new System.Drawing.Size(152, 22);
            this.TrustMenuItem.Text = "Trust";
            this.TrustMenuItem.Click += new System.EventHandler(this.TrustMenuItem_Click);
            // 
            // UntrustMenuItem
            // 
            this.UntrustMenuItem.Name = "UntrustMenuItem";
            this.UntrustMenuItem.Size = new System.Drawing.Size(152, 22);
            this.UntrustMenuItem.Text = "Untrust";
            this.UntrustMenuItem.Click += new System.EventHandler(this.UntrustMenuItem_Click);
            // 
            // RejectMenuItem
            // 
            this.RejectMenuItem.Name = "RejectMenuItem";
            this.RejectMenuItem.Size = new System.Drawing.Size(152, 22);
            this.RejectMenuItem.Text = "Reject";
            this.RejectMenuItem.Click += new System.EventHandler(this.RejectMenuItem_Click);
            // 
            // DeleteMenuItem
            // 
            this.DeleteMenuItem.Name = "DeleteMenuItem";
            this.DeleteMenuItem.Size = new System.Drawing.Size(152, 22);
            this.DeleteMenuItem.Text = "Delete";
            this.DeleteMenuItem.Click += new System.EventHandler(this.DeleteMenuItem_Click);
            // 
            // Seperator02MenuItem
            // 
            this.Seperator02MenuItem.Name = "Seperator02MenuItem";
            this.Seperator02MenuItem.Size = new System.Drawing.Size(116, 6);
            // 
            // ImportMenuItem
            // 
            this.ImportMenuItem.Name = "ImportMenuItem";
            this.ImportMenuItem.Size = new System.Drawing.Size(119, 22);
            this.ImportMenuItem.Text = "Import...";
            this.ImportMenuItem.Click += new System.EventHandler(this.ImportMenuItem_Click);
            // 
            // ExportMenuItem
            // 
            this.ExportMenuItem.Name = "ExportMenuItem";
            this.ExportMenuItem.Size = new System.Drawing.Size(119, 22);
            this.ExportMenuItem.Text = "Export...";
            this.ExportMenuItem.Click += new System.EventHandler(this.ExportMenuItem_Click);
            // 
            // CertificatesGridView
            // 
            this.CertificatesGridView.AllowUserToAddRows = false;
            this.CertificatesGridView.AllowUserToDeleteRows = false;
            this.CertificatesGridView.AllowUserToOrderColumns = true;
            this.CertificatesGridView.AllowUserToResizeRows = false;
            this.CertificatesGridView.BackgroundColor = System.Drawing.SystemColors.Window;
            this.CertificatesGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            this.CertificatesGridView.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.SubjectColumn,
            this.StatusColumn,
            this.IssuerColumn,
            this.IsCaColumn,
            this.ValidFromColumn,
            this.ValidToColumn,
            this.ThumbprintColumn});
            this.CertificatesGridView.ContextMenuStrip = this.PopupMenuStrip;
            this.CertificatesGridView.Dock = System.Windows.Forms.DockStyle.Fill;
            this.CertificatesGridView.Location = new System.Drawing.Point(0, 0);
            this.CertificatesGridView.Name = "CertificatesGridView";
            this.CertificatesGridView.RowHeadersVisible = false;
            this.CertificatesGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.CertificatesGridView.Size = new System.Drawing.Size(922, 452);
            this.CertificatesGridView.TabIndex = 1;
            this.CertificatesGridView.DoubleClick += new System.EventHandler(this.ViewMenuItem_Click);
            // 
            // SubjectColumn
            // 
            this.SubjectColumn.DataPropertyName = "Subject";
            this.SubjectColumn.HeaderText = "Subject";
            this.SubjectColumn.Name = "SubjectColumn";
            this.SubjectColumn.ReadOnly = true;
            // 
            // StatusColumn
            // 
            this.StatusColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells;
            this.StatusColumn.DataPropertyName = "Status";
            this.StatusColumn.HeaderText = "Status";
            this.StatusColumn.Name = "StatusColumn";
            this.StatusColumn.ReadOnly = true;
            this.StatusColumn.Width = 62;
            // 
            // IssuerColumn
            // 
            this.IssuerColumn.DataPropertyName = "Issuer";
            this.IssuerColumn.HeaderText = "Issuer";
            this.IssuerColumn.Name = "IssuerColumn";
            this.IssuerColumn.ReadOnly = true;
            // 
            // IsCaColumn
            // 
            this.IsCaColumn.DataPropertyName = "IsCA";
            dataGridViewCellStyle30.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
            this.IsCaColumn.DefaultCellStyle = dataGridViewCellStyle30;
            this.IsCaColumn.HeaderText = "Is CA";
            this.IsCaColumn.Name = "IsCaColumn";
            this.IsCaColumn.ReadOnly = true;
            this.IsCaColumn.Width = 50;
            // 
            // ValidFromColumn
            // 
            this.ValidFromColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells;
            this.ValidFromColumn.DataPropertyName = "ValidFrom";
            this.ValidFromColumn.HeaderText = "Valid From";
            this.ValidFromColumn.Name = "ValidFromColumn";
            this.ValidFromColumn.ReadOnly = true;
            this.ValidFromColumn.Width = 81;
            // 
            // ValidToColumn
            // 
            this.ValidToColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells;
            this.ValidToColumn.DataPropertyName = "ValidTo";
            this.ValidToColumn.HeaderText = "Valid To";
            this.ValidToColumn.Name = "ValidToColumn";
            this.ValidToColumn.ReadOnly = true;
            this.ValidToColumn.Width = 71;
            // 
            // ThumbprintColumn
            // 
            this.ThumbprintColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.ThumbprintColumn.DataPropertyName = "Thumbprint";
            this.ThumbprintColumn.HeaderText = "Thumbprint";
            this.ThumbprintColumn.Name = "ThumbprintColumn";
            this.ThumbprintColumn.ReadOnly = true;
            // 
            // TrustListControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.CertificatesGridView);
            this.Name = "TrustListControl";
            this.Size = new System.Drawing.Size(922, 452);
            this.PopupMenuStrip.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        /// <summary>
        /// Attached to the grid as its ContextMenuStrip. Its Opening handler sets which items are
        /// enabled and visible for the current selection.
        /// </summary>
        private ContextMenuStrip PopupMenuStrip;
        private ToolStripMenuItem TrustMenuItem;
        private ToolStripMenuItem UntrustMenuItem;
        private ToolStripMenuItem RejectMenuItem;
        private ToolStripMenuItem DeleteMenuItem;
        private ToolStripSeparator Seperator02MenuItem;
        private ToolStripMenuItem ImportMenuItem;
        private ToolStripMenuItem ExportMenuItem;
        /// <summary>
        /// Bound to the table's default view, with full-row selection. Its columns are read-only,
        /// so rows change only through the menu actions.
        /// </summary>
        private DataGridView CertificatesGridView;
        private ToolStripSeparator Seperator01MenuItem;
        private ToolStripMenuItem ViewMenuItem;
        private DataGridViewTextBoxColumn SubjectColumn;
        private DataGridViewTextBoxColumn StatusColumn;
        private DataGridViewTextBoxColumn IssuerColumn;
        private DataGridViewTextBoxColumn IsCaColumn;
        private DataGridViewTextBoxColumn ValidFromColumn;
        private DataGridViewTextBoxColumn ValidToColumn;
        private DataGridViewTextBoxColumn ThumbprintColumn;
        #endregion
    }

    /// <summary>
    /// The settings for a dialog used to trust a certificate.
    /// </summary>
    public class TrustCertificateDialogSettings
    {
        #region Public Properties
        /// <summary>
        /// The application instance.
        /// </summary>
        public ApplicationInstance Application { get; set; }

        /// <summary>
        /// The certificate to trust.
        /// </summary>
        public ICertificate UntrustedCertificate { get; set; }

        /// <summary>
        /// The issuers certificate.
        /// </summary>
        public ICertificate[] Issuers { get; set; }

        /// <summary>
        /// The certificate validation error.
        /// </summary>
        public StatusCode ValidationError { get; set; }

        /// <summary>
        /// Whether it's an https certificate.
        /// </summary>
        public bool IsHttpsCertificate { get; set; }

        /// <summary>
        /// Save to the Trust List after select.
        /// </summary>
        public bool SaveToTrustList { get; set; }
        #endregion
    }
}
