using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;

using NormeTra.UaBase;

namespace NormeTra.UaClient.Controls
{
    /// <summary>
    /// A control used to select a certificate store.
    /// </summary>
    public partial class CertificateStoresCtrl : UserControl
    {
        #region Public Events
        /// <summary>
        /// Occurs when the selected item changes.
        /// </summary>
        public event EventHandler AfterSelect
        {
            add { m_AfterSelect += value; }
            remove { m_AfterSelect -= value; }
        }
        #endregion

        #region Private Events
        /// <summary>
        /// An event to indicate the selction has changed.
        /// </summary>
        private event EventHandler m_AfterSelect;
        #endregion

        #region Constructors
        /// <summary>
        /// Initializes the control just created by the designer.
        /// </summary>
        public CertificateStoresCtrl()
        {
            InitializeComponent();
        }
        #endregion

        #region Public Properties
        /// <summary>
        /// Gets or sets the security decription used to initialize the store.
        /// </summary>
        public ISecurityProvider SecurityProvider { get; set; }

        /// <summary>
        /// Gets the selected store.
        /// </summary>
        /// <value>The selected store.</value>
        public ICertificateStore SelectedStore
        {
            get
            {
                if (this.FoldersTV.SelectedNode == null)
                {
                    return null;
                }

                ICertificateStore store = this.FoldersTV.SelectedNode.Tag as ICertificateStore;

                if (store == null)
                {
                    return null;
                }

                return store;
            }
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Changes the store type.
        /// </summary>
        /// <param name="storeType">Type of the store.</param>
        public void ChangeStoreType(string storeType)
        {
            this.FoldersTV.Nodes.Clear();

            if (storeType == "Windows")
            {
                AddStoreType(WindowsStoreType.CurrentUser);
                AddStoreType(WindowsStoreType.LocalMachine);
            }
            else
            {
                AddStoreType(Environment.SpecialFolder.CommonApplicationData);
                AddStoreType(Environment.SpecialFolder.LocalApplicationData);
                AddStoreType(Environment.SpecialFolder.ApplicationData);
                AddStoreType(Environment.SpecialFolder.ProgramFiles);
            }
        }

        /// <summary>
        /// Changes the store path.
        /// </summary>
        /// <param name="storePath">The store path.</param>
        public void ChangeStorePath(string storePath)
        {
            this.FoldersTV.Nodes.Clear();

            string storeType = "Directory";

            if (SecurityUtils.IsWindowStorePath(storePath))
            {
                storeType = "Windows";
            }

            if (storeType == "Windows")
            {
                AddStoreType(WindowsStoreType.CurrentUser);
                AddStoreType(WindowsStoreType.LocalMachine);
                FindWindowsStore(storePath);
            }
            else
            {
                AddStoreType(Environment.SpecialFolder.CommonApplicationData);
                AddStoreType(Environment.SpecialFolder.LocalApplicationData);
                AddStoreType(Environment.SpecialFolder.ApplicationData);
                AddStoreType(Environment.SpecialFolder.ProgramFiles);
                FindDirectoryStore(storePath);
            }
        }

        /// <summary>
        /// Tries to select the nodes correspoding to a Windows store.
        /// </summary>
        /// <param name="storePath">The store path.</param>
        private void FindWindowsStore(string storePath)
        {
            string[] elements = storePath.Split(new char[] { '\\' }, StringSplitOptions.RemoveEmptyEntries);
            BeginFindStore(this.FoldersTV.Nodes, elements, 0);
        }

        /// <summary>
        /// Tries to select the nodes correspoding to a Directory store.
        /// </summary>
        /// <param name="storePath">The store path.</param>
        private void FindDirectoryStore(string storePath)
        {
            string directory = FilePathUtils.GetAbsoluteDirectoryPath(
                storePath,
                new FilePathSettings() { ReturnValidButMissing = true, SuppressExceptions = true }
            );

            if (directory == null)
            {
                return;
            }

            List<string> elements = new List<string>();

            string folder = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);

            if (directory.StartsWith(folder, StringComparison.OrdinalIgnoreCase))
            {
                elements.Add(Environment.SpecialFolder.CommonApplicationData.ToString());
                directory = directory.Substring(folder.Length);
            }
            else
            {
                folder = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData);

                if (directory.StartsWith(folder, StringComparison.OrdinalIgnoreCase))
                {
                    elements.Add(Environment.SpecialFolder.LocalApplicationData.ToString());
                    directory = directory.Substring(folder.Length);
                }
                else
                {
                    folder = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData);

                    if (directory.StartsWith(folder, StringComparison.OrdinalIgnoreCase))
                    {
                        elements.Add(Environment.SpecialFolder.ApplicationData.ToString());
                        directory = directory.Substring(folder.Length);
                    }
                    else
                    {
                        folder = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles);

                        if (directory.StartsWith(folder, StringComparison.OrdinalIgnoreCase))
                        {
                            elements.Add(Environment.SpecialFolder.ProgramFiles.ToString());
                            directory = directory.Substring(folder.Length);
                        }
                        else
                        {
                            return;
                        }
                    }
                }
            }

            string[] subpaths = directory.Split(new char[] { '\\', '/' }, StringSplitOptions.RemoveEmptyEntries);
            elements.AddRange(subpaths);

            BeginFindStore(this.FoldersTV.Nodes, elements.ToArray(), 0);
        }

        /// <summary>
        /// Tries to select the tree nodes corrponding to the elements in a path,
        /// expanding the folders along the way as necessary.
        /// </summary>
        /// <param name="nodes">The collection of nodes to search.</param>
        /// <param name="elements">The elements in the path.</param>
        /// <param name="index">The starting index.</param>
        private void BeginFindStore(TreeNodeCollection nodes, string[] elements, int index)
        {
            if (elements == null || index >= elements.Length)
            {
                return;
            }

            foreach (TreeNode node in nodes)
            {
                if (String.Compare(node.Text, elements[index], StringComparison.OrdinalIgnoreCase) == 0)
                {
                    if (index == elements.Length - 1)
                    {
                        this.FoldersTV.SelectedNode = node;
                        node.EnsureVisible();
                    }

                    if (node.Nodes.Count == 1 && String.IsNullOrEmpty(node.Nodes[0].Text))
                    {
                        m_parent = node;
                        m_elements = elements;
                        m_index = index + 1;

                        this.FoldersTV.SelectedNode = node;
                        node.Expand();
                        return;
                    }

                    BeginFindStore(node.Nodes, elements, index + 1);
                    return;
                }
            }
        }

        /// <summary>
        /// Adds special folder to the tree view.
        /// </summary>
        /// <param name="folder">The folder.</param>
        private void AddStoreType(Environment.SpecialFolder folder)
        {
            TreeNode node = new TreeNode(folder.ToString());
            node.Tag = folder;
            node.Nodes.Add(new TreeNode());
            this.FoldersTV.Nodes.Add(node);
        }

        /// <summary>
        /// Adds special folder to the tree view.
        /// </summary>
        /// <param name="storeType">Type of the store.</param>
        private void AddStoreType(WindowsStoreType storeType)
        {
            TreeNode node = new TreeNode(storeType.ToString());
            node.Tag = storeType;
            node.Nodes.Add(new TreeNode());
            this.FoldersTV.Nodes.Add(node);
        }

        /// <summary>
        /// Adds the folders to the tree views.
        /// </summary>
        /// <param name="parent">The parent.</param>
        /// <param name="directory">The directory.</param>
        private void AddFolders(TreeNode parent, DirectoryInfo directory)
        {
            foreach (DirectoryInfo subfolder in directory.GetDirectories())
            {
                TreeNode node = new TreeNode(subfolder.Name);
                node.Tag = subfolder;

                if (!IsCertificateStore(subfolder))
                {
                    node.Nodes.Add(new TreeNode());
                }
                else
                {
                    node.Tag = SecurityUtils.CreateStore(this.SecurityProvider, subfolder.FullName, false, false);
                }

                parent.Nodes.Add(node);
            }
        }

        /// <summary>
        /// Determines whether the directory is a certificate store.
        /// </summary>
        /// <param name="directory">The directory.</param>
        /// <returns>
        ///   <c>true</c> if the specified directory is a certificate store; otherwise, <c>false</c>.
        /// </returns>
        private bool IsCertificateStore(DirectoryInfo directory)
        {
            try
            {
                DirectoryInfo[] subfolders = directory.GetDirectories();

                foreach (DirectoryInfo subfolder in subfolders)
                {
                    if (subfolder.Name == "certs")
                    {
                        return true;
                    }
                }
            }
            catch
            {
                return false;
            }

            return false;
        }
        #endregion

        #region Event Handlers
        /// <summary>
        /// Handles the BeforeExpand event of the FoldersTV control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.Windows.Forms.TreeViewCancelEventArgs"/> instance containing the event data.</param>
        private void FoldersTV_BeforeExpand(object sender, TreeViewCancelEventArgs e)
        {
            try
            {
                TreeNode node = e.Node;

                // initialize a node with children.
                if (node.Nodes.Count != 1 || !String.IsNullOrEmpty(node.Nodes[0].Text))
                {
                    return;
                }

                node.Nodes.Clear();

                WindowsStoreType? windowsStore = node.Tag as WindowsStoreType?;

                if (windowsStore != null)
                {
                    IEnumerable<WindowsCertificateStore> stores = WindowsCertificateStore.EnumerateStores(windowsStore.Value, null, null);

                    foreach (WindowsCertificateStore store in stores)
                    {
                        node.Nodes.Add(new TreeNode(store.SymbolicName) { Tag = store });
                    }
                }

                Environment.SpecialFolder? folder = node.Tag as Environment.SpecialFolder?;

                if (folder != null)
                {
                    AddFolders(node, new DirectoryInfo(Environment.GetFolderPath(folder.Value)));
                }

                DirectoryInfo directory = node.Tag as DirectoryInfo;

                if (directory != null)
                {
                    AddFolders(node, directory);
                }
            }
            catch (Exception exception)
            {
                ExceptionDlg.Show(this.Text, exception);
            }
        }

        /// <summary>
        /// Handles the AfterSelect event of the FoldersTV control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.Windows.Forms.TreeViewEventArgs"/> instance containing the event data.</param>
        private void FoldersTV_AfterSelect(object sender, TreeViewEventArgs e)
        {
            try
            {
                // check for store selection.
                if (!(e.Node.Tag is ICertificateStore))
                {
                    return;
                }

                // notify listeners of selection change.
                if (m_AfterSelect != null)
                {
                    m_AfterSelect(this, null);
                }
            }
            catch (Exception exception)
            {
                ExceptionDlg.Show(this.Text, exception);
            }
        }

        /// <summary>
        /// Handles the AfterExpand event of the FoldersTV control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.Windows.Forms.TreeViewEventArgs"/> instance containing the event data.</param>
        private void FoldersTV_AfterExpand(object sender, TreeViewEventArgs e)
        {
            try
            {
                // check for starting path.
                if (m_parent != null)
                {
                    TreeNode parent = m_parent;
                    string[] elements = m_elements;
                    int index = m_index;

                    m_parent = null;
                    m_elements = null;
                    m_index = 0;

                    BeginFindStore(parent.Nodes, elements, index);
                }
            }
            catch (Exception exception)
            {
                ExceptionDlg.Show(this.Text, exception);
            }
        }
        #endregion

        #region Private Fields
        private TreeNode m_parent;
        private string[] m_elements;
        private int m_index;
        #endregion
    }
}
