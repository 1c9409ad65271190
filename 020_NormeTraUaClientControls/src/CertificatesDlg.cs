using System;
using System.Collections.Generic;
using System.Windows.Forms;

using NormeTra.UaBase;

namespace NormeTra.UaClient.Controls
{
    /// <summary>
    /// A form used to select view or select a tracked application certificate.
    /// </summary>
    public partial class CertificatesDlg : Form
    {
        #region Constructors
        /// <summary>
        /// Initializes the dialog just created by the designer.
        /// </summary>
        public CertificatesDlg()
        {
            InitializeComponent();
            this.Icon = GuiUtils.GetDefaultIcon();

            this.StoreTypeCB.Items.Add("Directory");
            this.StoreTypeCB.Items.Add("Windows");

            this.m_stores = new Dictionary<string, string>();
        }
        #endregion

        #region Public Properties
        /// <summary>
        /// Gets the security provider.
        /// </summary>
        /// <value>The security provider.</value>
        public ISecurityProvider SecurityProvider { get; private set; }
        #endregion

        #region Public Methods
        /// <summary>
        /// Shows the dialog.
        /// </summary>
        /// <param name="provider">The security provider.</param>
        /// <param name="store">The store.</param>
        /// <param name="changeStore">if set to <c>true</c> if the user clould change the store.</param>
        /// <param name="caption">The caption.</param>
        /// <returns>The selecte certificate. Null if the user cancelled the dialog.</returns>
        public ICertificate ShowDialog(ISecurityProvider provider, ICertificateStore store, bool changeStore, string caption)
        {
            // save context args.
            this.SecurityProvider = provider;

            if (store == null)
            {
                store = SecurityUtils.CreateStore(this.SecurityProvider, @"LocalMachine\UA Applications", false, false);
            }

            if (!String.IsNullOrEmpty(caption))
            {
                this.Text = caption;
            }

            // save the store path as entered.
            this.m_stores[store.StoreType] = store.StorePath;

            // update ui.
            this.OkButton.Visible = true;
            this.TopPN.Visible = changeStore;
            this.RemoveTrustBTN.Visible = false;

            this.StoreTypeCB.SelectedItem = store.StoreType;
            this.StorePathTB.Text = store.StorePath;

            if (this.StoreTypeCB.SelectedIndex < 0)
            {
                this.StoreTypeCB.SelectedIndex = 0;
            }

            // change the store.
            this.CertificatesCTRL.ChangeStore(store);

            // cancelled.
            if (DialogResult.OK != base.ShowDialog())
            {
                return null;
            }

            // return selected certificate.
            return this.m_certificate;
        }
        #endregion

        #region EventHandlers
        /// <summary>
        /// Handles the Click event of the CancelBTN control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void CancelBTN_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// Handles the Click event of the StorePathBTN control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void StorePathBTN_Click(object sender, EventArgs e)
        {
            try
            {
                CertificateStoresDlg dlg = new CertificateStoresDlg();

                // show the dialog.
                ICertificateStore store = dlg.ShowDialog(this.SecurityProvider, (string)this.StoreTypeCB.SelectedItem, this.StorePathTB.Text);

                // cancelled.
                if (store == null)
                {
                    return;
                }

                // update the fields.
                this.StorePathTB.Text = store.StorePath;
                this.CertificatesCTRL.ChangeStore(store);
                this.m_stores[store.StoreType] = store.StorePath;
            }
            catch (Exception exception)
            {
                ExceptionDlg.Show(this.Text, exception);
            }
        }

        private void CertificatesCTRL_AfterSelect(object sender, EventArgs e)
        {
            try
            {
                // disable buttons.
                this.RemoveTrustBTN.Enabled = false;
                this.m_certificate = null;

                // iterate over selected items.
                foreach (ICertificate certificate in this.CertificatesCTRL.SelectedCertificates)
                {
                    this.RemoveTrustBTN.Enabled = true;
                    this.m_certificate = certificate;
                    break;
                }
            }
            catch (Exception exception)
            {
                ExceptionDlg.Show(this.Text, exception);
            }
        }

        private void RemoveTrustBTN_Click(object sender, EventArgs e)
        {
            try
            {
                // iterate over selected items.
                foreach (ICertificate certificate in this.CertificatesCTRL.SelectedCertificates)
                {
                    this.CertificatesCTRL.Remove(certificate);
                }
            }
            catch (Exception exception)
            {
                ExceptionDlg.Show(this.Text, exception);
            }
        }

        private void StoreTypeCB_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                string path = null;

                if (this.m_stores.TryGetValue((string)this.StoreTypeCB.SelectedItem, out path))
                {
                    this.StorePathTB.Text = path;
                    this.CertificatesCTRL.ChangeStore(SecurityUtils.CreateStore(this.SecurityProvider, path, false, false));
                }
                else
                {
                    this.StorePathTB.Text = String.Empty;
                    this.CertificatesCTRL.ChangeStore(null);
                }
            }
            catch (Exception exception)
            {
                ExceptionDlg.Show(this.Text, exception);
            }
        }
        #endregion
    }
}
