/*
 * Integration tests run the client controls against a live server process shared through an xUnit
 * class fixture. The fixture writes a node set file with a test device, a variable and 60 child
 * items. It then starts the server, connects one session with no security, and disposes the
 * session and then the server when the test class is done. Each test shows a control, hands it the
 * shared session and waits with Ui.WaitFor, since tree and list contents may arrive after the
 * calls that request them. Protected drag and mouse handlers are reached through reflection.
 */
using System;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using BindingFlags = System.Reflection.BindingFlags;
using NormeTra.UaBase;
using Xunit;
using YourCompany.Tests;

namespace NormeTra.UaClient.Controls.Tests
{
    /// <summary>
    /// 017's valberel server runs as a process on a loopback port; its DI_test model is given 60 more nodes
    /// below TestDevice, so that browsing TestDevice needs more than one page of 50 references.
    /// </summary>
    public sealed class ServerFixture : IDisposable
    {
        public ServerFixture()
        {
            // The model file is written before the server process is started.
            WriteModel(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Model", "di_test.xml"));
            Server = new ServerProcess("valberel.exe", 2);
            Session = new Session(ApplicationInstance.Default) { UseDnsNameAndPortFromDiscoveryUrl = true };
            // Connected once here and shared by every test of the class.
            Session.Connect(Server.Url, SecuritySelection.None);
        }

        internal ServerProcess Server { get; private set; }
        public Session Session { get; private set; }

        private static void WriteModel(string file)
        {
            // Namespace indexes inside the file refer to its own NamespaceUris list, where 1 is
            // the DI_test URI and 2 the DI URI. The tests address these nodes in namespace 2 of
            // the server, for example Value as ns=2;i=6010. TestDevice is organized by ns=2;i=5001
            // of the DI URI, which the browse test reaches as DeviceSet.
            StringBuilder model = new StringBuilder(
                "<UANodeSet xmlns=\"http://opcfoundation.org/UA/2011/03/UANodeSet.xsd\"><NamespaceUris><Uri>http://www.valberel.at/DI_test/</Uri>" +
                "<Uri>http://opcfoundation.org/UA/DI/</Uri></NamespaceUris>" +
                "<UAObject NodeId=\"ns=1;i=5001\" BrowseName=\"1:TestDevice\"><DisplayName>TestDevice</DisplayName><References>" +
                "<Reference ReferenceType=\"i=35\" IsForward=\"false\">ns=2;i=5001</Reference><Reference ReferenceType=\"i=40\">i=58</Reference></References></UAObject>" +
                "<UAVariable NodeId=\"ns=1;i=6010\" BrowseName=\"1:Value\" DataType=\"i=11\"><DisplayName>Value</DisplayName><References>" +
                "<Reference ReferenceType=\"i=47\" IsForward=\"false\">ns=1;i=5001</Reference><Reference ReferenceType=\"i=40\">i=63</Reference></References></UAVariable>");

            // Items 7001 to 7060 are each organized by TestDevice, which together with Value gives
            // it 61 children.
            for (int ii = 1; ii <= 60; ii++)
            {
                model.AppendFormat(
                    "<UAObject NodeId=\"ns=1;i={0}\" BrowseName=\"1:Item{0}\"><DisplayName>Item{0}</DisplayName><References>" +
                    "<Reference ReferenceType=\"i=35\" IsForward=\"false\">ns=1;i=5001</Reference></References></UAObject>", 7000 + ii);
            }

            // The root element is closed only after all items are appended.
            File.WriteAllText(file, model.Append("</UANodeSet>").ToString());
        }

        public void Dispose()
        {
            // The session is disposed before the server process it is connected to.
            Session.Dispose();
            Server.Dispose();
        }
    }

    public class ServerControlsTests : IClassFixture<ServerFixture>
    {
        /// <summary>
        /// The model's Value variable, written as ns=1 in the file, is found in namespace 2 of the
        /// server.
        /// </summary>
        private static readonly NodeId TestValue = new NodeId(6010, 2);
        private readonly Session m_session;
        private readonly ServerProcess m_server;

        public ServerControlsTests(ServerFixture fixture)
        {
            m_session = fixture.Session;
            m_server = fixture.Server;
        }

        private static TreeNode Child(TreeNode parent, string text)
        {
            // Children may arrive after the parent is expanded, so the text is awaited before it
            // is looked up; the second argument names what is awaited.
            Ui.WaitFor(() => parent.Nodes.Cast<TreeNode>().Any(node => node.Text == text), text + " below " + parent.Text);
            return parent.Nodes.Cast<TreeNode>().First(node => node.Text == text);
        }

        [Fact]
        public void BrowseCtrlBuildsTreeFromObjectsFolderPageByPage()
        {
            BrowseCtrl browseCtrl = new BrowseCtrl();
            ReferenceDescription selected = null;
            // Keeps the last reference the control reports as selected.
            browseCtrl.NodeSelected += (sender, e) => selected = e.Reference;

            using (Ui.Show(browseCtrl))
            using (Ui.Answer<FilterBrowseDlg>(dialog => true, dialog =>
            {
                // Typed while TestDevice is browsed; Fetch All then lets the remaining pages load
                // under this filter.
                Ui.FindAll<TextBox>(dialog).Single().Text = "item";
                Ui.Click(dialog, "Fetch All");
            }))
            {
                browseCtrl.ChangeSession(m_session);
                TreeView tree = Ui.Find<TreeView>(browseCtrl, "BrowseTV");

                // the root is selected and expanded at once.
                TreeNode objects = tree.Nodes.Cast<TreeNode>().Single();
                Assert.Equal("Objects", objects.Text);
                // NodeSelected has already fired for the root during ChangeSession, so selected is
                // set without any wait.
                Assert.Equal("Objects", selected.ToString());
                Child(objects, "Server");

                TreeNode deviceSet = Child(objects, "DeviceSet");
                // Expanding requests the children; Child waits for them to appear.
                deviceSet.Expand();
                TreeNode testDevice = Child(deviceSet, "TestDevice");
                testDevice.Expand();

                // 61 references in pages of 50: the filter asked for after the first page keeps the 60 items
                // of both pages and drops Value.
                Ui.WaitFor(() => testDevice.Nodes.Count == 60, "60 items");
                Assert.All(testDevice.Nodes.Cast<TreeNode>(), node => Assert.StartsWith("Item", node.Text));
                // Item7060 is the last node, and the hierarchy of the selection runs from it up to
                // the root.
                Assert.Equal(new[] { "Item7060", "TestDevice", "DeviceSet", "Objects" }, Select(browseCtrl, testDevice.LastNode));
            }
        }

        private static string[] Select(BrowseCtrl browseCtrl, TreeNode node)
        {
            // Setting SelectedNode selects as a user would; GetSelectedHierarchy(false) then lists
            // the path from that node to the root.
            node.TreeView.SelectedNode = node;
            return browseCtrl.GetSelectedHierarchy(false).Select(reference => reference.ToString()).ToArray();
        }

        /// <summary>
        /// Shows the node in the control and returns the rows of its list (sub-items joined by '|').
        /// </summary>
        private string[] DisplayNode(UserControl control, Action<ExpandedNodeId> displayNode, string listName, int rowCount)
        {
            using (Ui.Show(control))
            {
                ((ISessionControl)control).ChangeSession(m_session);
                displayNode(TestValue);

                ListView list = Ui.Find<ListView>(control, listName);
                // Rows may arrive after DisplayNode returns, so it waits for at least rowCount
                // rows before reading all of them.
                Ui.WaitFor(() => list.Items.Count >= rowCount, listName);
                return list.Items.Cast<ListViewItem>().Select(item => String.Join("|", item.SubItems.Cast<ListViewItem.ListViewSubItem>().Select(s => s.Text))).ToArray();
            }
        }

        [Fact]
        public void AttributesCtrlListsTheAttributesOfTheNode()
        {
            AttributesCtrl attributesCtrl = new AttributesCtrl();
            string[] rows = DisplayNode(attributesCtrl, attributesCtrl.DisplayNode, "AttributesLV", 1);

            // Rows are matched by their first and last columns, which hold the attribute name and
            // its value.
            Assert.Contains(rows, row => row.StartsWith("NodeId|") && row.EndsWith("|ns=2;i=6010"));
            Assert.Contains(rows, row => row.StartsWith("DisplayName|") && row.EndsWith("|Value"));
            Assert.Contains(rows, row => row.StartsWith("Value|"));

            // attributes a variable does not have are left out.
            Assert.DoesNotContain(rows, row => row.StartsWith("IsAbstract|") || row.StartsWith("Executable|"));
        }

        [Fact]
        public void AttributesCtrlListsTheAttributesOfANodeClickedInTheBrowseCtrlOnce()
        {
            BrowseCtrl browseCtrl = new BrowseCtrl();
            AttributesCtrl attributesCtrl = new AttributesCtrl();
            browseCtrl.NodeSelected += (sender, e) => attributesCtrl.DisplayNode(e.Reference.NodeId);

            using (Ui.Show(browseCtrl))
            using (Ui.Show(attributesCtrl))
            {
                browseCtrl.ChangeSession(m_session);
                attributesCtrl.ChangeSession(m_session);
                TreeView tree = Ui.Find<TreeView>(browseCtrl, "BrowseTV");
                TreeNode server = Child(tree.Nodes[0], "Server");

                // a user's click: the tree is told of the button going down and up over the node's text.
                MouseEventArgs click = new MouseEventArgs(MouseButtons.Left, 1, server.Bounds.X + 2, server.Bounds.Y + server.Bounds.Height / 2, 0);
                // OnMouseDown and OnMouseUp are protected, so reflection calls them in the order
                // of a real click.
                typeof(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(tree, new object[] { click });
                typeof(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(tree, new object[] { click });

                ListView list = Ui.Find<ListView>(attributesCtrl, "AttributesLV");
                Ui.WaitFor(() => list.Items.Count > 0, "the attributes of Server");
                // One more second passes after the first rows appear, so any further reads started
                // by the click can land and any duplicate rows would show.
                DateTime settled = DateTime.UtcNow.AddSeconds(1);
                Ui.WaitFor(() => DateTime.UtcNow > settled, "every read to complete");

                string[] names = list.Items.Cast<ListViewItem>().Select(item => item.Text).ToArray();
                Assert.Same(server, tree.SelectedNode);
                Assert.Contains("NodeId", names);
                // A sequence equals its distinct form only if no attribute name appears twice,
                // which means the node was displayed once.
                Assert.Equal(names.Distinct(), names);
            }
        }

        [Fact]
        public void ReferencesCtrlListsReferencesInBothDirections()
        {
            ReferencesCtrl referencesCtrl = new ReferencesCtrl();
            string[] rows = DisplayNode(referencesCtrl, referencesCtrl.DisplayNode, "ReferencesLV", 2);

            // The columns are reference type, forward flag and target: Value is the target of
            // TestDevice's HasComponent and itself points to its type.
            Assert.Contains(rows, row => row.StartsWith("HasComponent|False|TestDevice|"));
            Assert.Contains(rows, row => row.StartsWith("HasTypeDefinition|True|BaseDataVariableType|"));
        }

        [Fact]
        public void GetEndpointsDlgListsTheEndpointsOfTheServer()
        {
            string[] row = null;

            using (GetEndpointsDlg dialog = new GetEndpointsDlg())
            using (Ui.Answer<GetEndpointsDlg>(form => Ui.Find<ListView>(form, "EndpointsLV").Items.Count > 0, form =>
            {
                ListView list = Ui.Find<ListView>(form, "EndpointsLV");
                row = list.Items[0].SubItems.Cast<ListViewItem.ListViewSubItem>().Select(s => s.Text).ToArray();
                list.Items[0].Selected = true;
                Ui.Click(form, "OK");
            }))
            {
                // Opened with no application instance, only the server URL in the endpoint seed.
                EndpointDescription endpoint = dialog.ShowDialog(null, null, new EndpointDescription { EndpointUrl = m_server.Url }, null);

                Assert.NotNull(endpoint);
                // The chosen endpoint's URL carries the port of the server process.
                Assert.Contains(":" + m_server.Port, endpoint.EndpointUrl);
                // The first row shows that URL followed by None, None and UA-TCP, and the chosen
                // endpoint is that row.
                Assert.Equal(new[] { endpoint.EndpointUrl, "None", "None", "UA-TCP" }, row);
            }
        }

        [Fact]
        public void ControlManagerHandsTheSessionToItsControls()
        {
            ControlManager manager = new ControlManager();
            BrowseCtrl browseCtrl = new BrowseCtrl();
            SessionForm form = new SessionForm();

            using (Ui.Show(browseCtrl))
            {
                manager.RegisterControl(browseCtrl);
                manager.RegisterControl(form);
                // Both registered controls get the session at once.
                manager.ChangeSession(m_session);

                Assert.Same(m_session, form.Session);
                Assert.Equal("Objects", Ui.Find<TreeView>(browseCtrl, "BrowseTV").Nodes[0].Text);

                // a closed form is no longer told; a control registered later gets the current session.
                form.Show();
                form.Close();
                // Null clears the tree; the form, closed just before, still holds m_session.
                manager.ChangeSession(null);
                Assert.Same(m_session, form.Session);
                Assert.Empty(Ui.Find<TreeView>(browseCtrl, "BrowseTV").Nodes);

                SessionForm late = new SessionForm { Session = m_session };
                // Registering hands over the manager's current session, now null, replacing the
                // one set beforehand.
                manager.RegisterControl(late);
                Assert.Null(late.Session);
            }
        }

        /// <summary>
        /// Stores the last session it was given, so tests can see whether the manager called it.
        /// </summary>
        private class SessionForm : Form, ISessionControl
        {
            public Session Session;

            public void ChangeSession(Session session)
            {
                Session = session;
            }
        }
    }
}
