using System;
using System.Windows.Forms;

using NormeTra.UaBase;

namespace NormeTra.UaClient.Controls
{
    /// <summary>
    /// A form used to select a certificate store.
    /// </summary>
    public partial class CertificateStoresDlg : Form
    {
        #region Public Methods
        /// <summary>
        /// Initializes the dialog just created by the designer.
        /// </summary>
        public CertificateStoresDlg()
        {
            InitializeComponent();
            this.Icon = GuiUtils.GetDefaultIcon();
        }

        /// <summary>
        /// Shows the dialog.
        /// </summary>
        /// <param name="provider">The security provider.</param>
        /// <param name="storeType">The store type used when no store path is given.</param>
        /// <param name="storePath">The store to initially select.</param>
        /// <returns>The selected store. Null if the user cancelled the dialog.</returns>
        public ICertificateStore ShowDialog(ISecurityProvider provider, string storeType, string storePath)
        {
            this.CertificateStoresCTRL.SecurityProvider = provider;

            // if no store then initialize selection by store type.
            if (String.IsNullOrEmpty(storePath))
            {
                this.CertificateStoresCTRL.ChangeStoreType(storeType);
            }
            else
            {
                this.CertificateStoresCTRL.ChangeStorePath(storePath);
            }

            // cancelled.
            if (DialogResult.OK != base.ShowDialog())
            {
                return null;
            }

            // return the store selected when OK was clicked.
            return m_store;
        }
        #endregion

        #region Private Fields
        /// <summary>
        /// The store selected when OK was clicked. Mono's TreeView no longer holds the selection once
        /// the dialog has closed.
        /// </summary>
        private ICertificateStore m_store;
        #endregion

        #region Event Handlers
        private void OkBTN_Click(object sender, EventArgs e)
        {
            m_store = this.CertificateStoresCTRL.SelectedStore;
        }

        private void CertificateStoresCTRL_AfterSelect(object sender, EventArgs e)
        {
            try
            {
                this.OkBTN.Enabled = this.CertificateStoresCTRL.SelectedStore != null;
            }
            catch (Exception exception)
            {
                ExceptionDlg.Show(this.Text, exception);
            }
        }
        #endregion
    }
}
