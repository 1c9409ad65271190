/*
 * Starts the application instance and runs one window in which a browse tree feeds an attribute
 * list. Once the window is on screen, the user picks an endpoint. A session is then connected and
 * passed through the ControlManager to both registered controls. On closing, the controls are
 * given null before the session is disposed. Two menu items open the certificate store picker and
 * a trust list window, each modally.
 */
using System;
using System.Windows.Forms;
using NormeTra.UaBase;

namespace NormeTra.UaClient.Controls.Example
{
    /// <summary>
    /// Example of the UA client controls: picks an endpoint of the server given on the command line
    /// (default opc.tcp://localhost:4840) with GetEndpointsDlg, connects, and lets a ControlManager hand the
    /// session to a BrowseCtrl and an AttributesCtrl; the menu opens the certificate stores and the trust list.
    /// </summary>
    static class Program
    {
        [STAThread]
        static void Main(string[] args)
        {
            Application.EnableVisualStyles();
            ApplicationInstance.Default.AutoCreateCertificate = true;
            ApplicationInstance.Default.Start();
            // The first command-line argument, when given, replaces the default server URL; any
            // further arguments are ignored.
            Application.Run(new MainForm(args.Length > 0 ? args[0] : "opc.tcp://localhost:4840"));
        }
    }

    class MainForm : Form
    {
        private readonly ControlManager m_manager = new ControlManager();
        private readonly BrowseCtrl m_browseCtrl = new BrowseCtrl { Dock = DockStyle.Fill };
        private readonly AttributesCtrl m_attributesCtrl = new AttributesCtrl { Dock = DockStyle.Fill };
        private readonly string m_url;
        private Session m_session;

        public MainForm(string url)
        {
            m_url = url;
            Text = "UA Client Controls Example";
            Width = 900;
            Height = 600;

            SplitContainer split = new SplitContainer { Dock = DockStyle.Fill };
            split.Panel1.Controls.Add(m_browseCtrl);
            split.Panel2.Controls.Add(m_attributesCtrl);
            Controls.Add(split);
            split.SplitterDistance = 350;

            MenuStrip menu = new MenuStrip();
            menu.Items.Add("Certificate Stores...", null, (sender, e) => ShowCertificateStores());
            menu.Items.Add("Trust List...", null, (sender, e) => ShowTrustList());
            // WinForms docks the last-added control first, so the menu's top strip is placed
            // before the split container fills the rest.
            Controls.Add(menu);
            MainMenuStrip = menu;

            // Each registered control receives every session later passed to ChangeSession; the
            // NodeSelected handler then links the two, so a node picked in the tree is shown in
            // the attribute list.
            m_manager.RegisterControl(m_browseCtrl);
            m_manager.RegisterControl(m_attributesCtrl);
            m_browseCtrl.NodeSelected += (sender, e) => m_attributesCtrl.DisplayNode(e.Reference.NodeId);
        }

        /// <summary>
        /// The endpoint dialog runs here rather than in the constructor, so the main window is
        /// already visible behind it.
        /// </summary>
        protected override void OnShown(EventArgs e)
        {
            base.OnShown(e);

            try
            {
                using (GetEndpointsDlg dialog = new GetEndpointsDlg())
                {
                    // The URL only seeds the dialog; a null result means no endpoint was chosen,
                    // and the window then stays without a session.
                    EndpointDescription endpoint = dialog.ShowDialog(ApplicationInstance.Default, null, new EndpointDescription { EndpointUrl = m_url }, null);

                    if (endpoint != null)
                    {
                        m_session = new Session(ApplicationInstance.Default);
                        m_session.Connect(endpoint, null);
                        Text += " - " + endpoint.EndpointUrl;
                        // Handed over only after Connect returns, so no control gets a session
                        // whose Connect threw; a thrown error skips this and is shown by the catch
                        // block.
                        m_manager.ChangeSession(m_session);
                    }
                }
            }
            catch (Exception exception)
            {
                ExceptionDlg.Show(Text, exception);
            }
        }

        protected override void OnFormClosed(FormClosedEventArgs e)
        {
            // Controls are detached first so none still holds the session when it is disposed;
            // m_session stays null when no endpoint was chosen.
            m_manager.ChangeSession(null);

            if (m_session != null)
            {
                m_session.Dispose();
            }

            base.OnFormClosed(e);
        }

        private void ShowCertificateStores()
        {
            ApplicationInstance application = ApplicationInstance.Default;
            using (CertificateStoresDlg dialog = new CertificateStoresDlg())
            {
                // The picker starts on the trusted store's path as a directory store; the chosen
                // store is only written to the console.
                ICertificateStore store = dialog.ShowDialog(application.SecurityProvider, "Directory", application.TrustedStore.StorePath);

                if (store != null)
                {
                    Console.WriteLine("Selected store: " + store.StorePath);
                }
            }
        }

        private void ShowTrustList()
        {
            // A plain form hosts the trust list control; disposing the form after the modal dialog
            // closes also disposes the control it holds.
            using (Form form = new Form { Text = "Trust List", Width = 700, Height = 400 })
            {
                TrustListControl trustList = new TrustListControl { Dock = DockStyle.Fill };
                trustList.Initialize(ApplicationInstance.Default);
                form.Controls.Add(trustList);
                form.ShowDialog(this);
            }
        }
    }
}
