// Stand-in for the GUI assembly of the missing NormeTra UA SDK: the list of the certificates of a store.
// Compiled into 020's NormeTra.UaClient.Controls assembly.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using NormeTra.UaBase;

namespace NormeTra.UaClient.Controls
{
    public class CertificatesCtrl : UserControl
    {
        private readonly ListView m_certificatesLV;
        private ICertificateStore m_store;

        public CertificatesCtrl()
        {
            m_certificatesLV = new ListView { Dock = DockStyle.Fill, View = View.Details, FullRowSelect = true };
            m_certificatesLV.Columns.Add("Subject", 200);
            m_certificatesLV.Columns.Add("Issuer", 150);
            m_certificatesLV.Columns.Add("Valid To", 80);
            m_certificatesLV.Columns.Add("Thumbprint", 150);
            m_certificatesLV.SelectedIndexChanged += (sender, e) => AfterSelect?.Invoke(this, e);
            Controls.Add(m_certificatesLV);
        }

        /// <summary>
        /// Raised when the selection changes.
        /// </summary>
        public event EventHandler AfterSelect;

        public IEnumerable<ICertificate> SelectedCertificates
        {
            get { return m_certificatesLV.SelectedItems.Cast<ListViewItem>().Select(item => (ICertificate)item.Tag).ToList(); }
        }

        /// <summary>
        /// Lists the certificates of the store (none for null).
        /// </summary>
        public void ChangeStore(ICertificateStore store)
        {
            m_store = store;
            m_certificatesLV.Items.Clear();

            if (store == null)
            {
                return;
            }

            foreach (ICertificate certificate in store)
            {
                ListViewItem item = new ListViewItem(certificate.SubjectName) { Tag = certificate };
                item.SubItems.Add(certificate.IssuerName);
                item.SubItems.Add(certificate.ValidTo.ToLocalTime().ToString("yyyy-MM-dd"));
                item.SubItems.Add(certificate.Thumbprint);
                m_certificatesLV.Items.Add(item);
            }
        }

        /// <summary>
        /// Removes the certificate from the store and the list.
        /// </summary>
        public void Remove(ICertificate certificate)
        {
            m_store.Remove(certificate.Thumbprint);

            foreach (ListViewItem item in m_certificatesLV.Items.Cast<ListViewItem>().Where(item => item.Tag == certificate).ToList())
            {
                item.Remove();
            }
        }
    }
}
