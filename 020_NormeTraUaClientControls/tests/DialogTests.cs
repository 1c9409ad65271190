/*
 * Unit tests drive the library's modal dialogs without a server. Each test registers a handler
 * with Ui.Answer that finds the dialog's controls, sets them and presses a button, then calls
 * ShowDialog and checks what it returns. Drop imitates a drag from the browse tree: it serializes
 * references to XML and calls the list's protected OnDragDrop. The certificate tests work in a new
 * temporary folder that is deleted afterwards. The store tests also point XDG_DATA_HOME at that
 * folder while they run.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using BindingFlags = System.Reflection.BindingFlags;
using System.Runtime.Serialization;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using NormeTra.UaBase;
using Xunit;

namespace NormeTra.UaClient.Controls.Tests
{
    /// <summary>
    /// The dialogs that need no server; each is answered while it is shown.
    /// </summary>
    public class DialogTests
    {
        [Fact]
        public void SetTypeDlgReturnsTheRankOfTheDimensionsTyped()
        {
            using (SetTypeDlg dialog = new SetTypeDlg())
            using (Ui.Answer<SetTypeDlg>(form => true, form =>
            {
                Ui.Find<ComboBox>(form, "DataTypeCB").SelectedItem = BuiltInType.Double;
                Ui.Find<CheckBox>(form, "IsScalarCK").Checked = false;
                // The leading space and comma-separated list give two dimensions, so the expected
                // rank is 2 and the dimensions are {2, 3}.
                Ui.Find<TextBox>(form, "ArrayDimensionsTB").Text = " 2, 3";
                Ui.Click(form, "OK");
            }))
            {
                // Opened on a scalar Int32 with no dimensions or data type id; the last argument,
                // true, is expected back as UseDefaultOnError.
                SetTypeDlg.SetTypeResult result = dialog.ShowDialog(new TypeInfo(BuiltInType.Int32, ValueRanks.Scalar), null, null, true);

                Assert.Equal(BuiltInType.Double, result.TypeInfo.BuiltInType);
                Assert.Equal(2, result.TypeInfo.ValueRank);
                Assert.Equal(new[] { 2, 3 }, result.ArrayDimensions);
                Assert.True(result.UseDefaultOnError);
            }
        }

        [Fact]
        public void SetTypeDlgReturnsTheScalarAndTypeChosenOverTheOriginal()
        {
            // opened for an array of a structure type; the user picks a scalar Double.
            using (SetTypeDlg dialog = new SetTypeDlg())
            using (Ui.Answer<SetTypeDlg>(form => true, form =>
            {
                Ui.Find<ComboBox>(form, "DataTypeCB").SelectedItem = BuiltInType.Double;
                Ui.Find<CheckBox>(form, "IsScalarCK").Checked = true;
                Ui.Click(form, "OK");
            }))
            {
                // Rank 1 with dimensions {3} and data type ns=2;i=3001 go in; choosing a scalar
                // must empty the dimensions and drop the data type id.
                SetTypeDlg.SetTypeResult result = dialog.ShowDialog(new TypeInfo(BuiltInType.ExtensionObject, 1), new[] { 3 }, new NodeId(3001, 2), true);

                Assert.Equal(BuiltInType.Double, result.TypeInfo.BuiltInType);
                Assert.Equal(ValueRanks.Scalar, result.TypeInfo.ValueRank);
                Assert.Empty(result.ArrayDimensions);
                Assert.Null(result.DataTypeId);
            }
        }

        [Fact]
        public void EventFilterDlgBuildsClausesFromDroppedNodes()
        {
            ReferenceDescription type = Reference(58, 0, "BaseObjectType", NodeClass.ObjectType);
            // The path is listed from the leaf up: Value, its parent TestDevice, then the type.
            // The select clause expects it reversed, root to leaf, with the type taken as
            // TypeDefinitionId.
            ReferenceDescription[] field = { Reference(6010, 2, "Value", NodeClass.Variable), Reference(5001, 2, "TestDevice", NodeClass.Object), type };

            using (EventFilterDlg dialog = new EventFilterDlg())
            using (Ui.Answer<EventFilterDlg>(form => true, form =>
            {
                Drop(Ui.Find<ListView>(form, "SelectClauseLV"), field);
                Drop(Ui.Find<ListView>(form, "WhereClauseLV"), field);
                // Dropping the type alone adds an OfType clause, whose literal operand is the
                // type's node id.
                Drop(Ui.Find<ListView>(form, "WhereClauseLV"), type);
                Ui.Click(form, "OK");
            }))
            {
                ItemEventFilter filter = dialog.ShowDialog(new ItemEventFilter());

                SimpleAttributeOperand select = filter.SelectClauses.Single();
                Assert.Equal(new NodeId(58), select.TypeDefinitionId);
                Assert.Equal(new[] { "TestDevice", "Value" }, select.BrowsePath.Select(name => name.Name));
                Assert.Equal(Attributes.Value, select.AttributeId);

                // the second where clause is joined to the first by an And of both.
                Assert.Equal("Equals OfType And", String.Join(" ", filter.WhereClauses.Select(element => element.FilterOperator)));
                // Element 2 is the And; its two operands are element indexes pointing at elements
                // 0 and 1.
                Assert.Equal(new uint[] { 0, 1 }, filter.WhereClauses[2].FilterOperands.Select(operand => ((ElementOperand)operand.Body).Index));
                Assert.Equal(new NodeId(58), ((LiteralOperand)filter.WhereClauses[1].FilterOperands[0].Body).Value.Value);
            }
        }

        /// <summary>
        /// Builds a forward HasComponent reference, using the same namespace index for the node id
        /// and the browse name.
        /// </summary>
        private static ReferenceDescription Reference(uint id, ushort namespaceIndex, string name, NodeClass nodeClass)
        {
            return new ReferenceDescription
            {
                NodeId = new NodeId(id, namespaceIndex),
                BrowseName = new QualifiedName(name, namespaceIndex),
                DisplayName = new LocalizedText(name),
                NodeClass = nodeClass,
                IsForward = true,
                ReferenceTypeId = ReferenceTypeIds.HasComponent
            };
        }

        /// <summary>
        /// Drops the references on the list as BrowseCtrl drags them: an XML ReferenceDescriptionCollection.
        /// </summary>
        private static void Drop(ListView list, params ReferenceDescription[] references)
        {
            // The collection type is the one the serializer below is created for, so the list
            // reads back the same type.
            ReferenceDescriptionCollection collection = new ReferenceDescriptionCollection();
            collection.AddRange(references);
            StringBuilder text = new StringBuilder();

            using (XmlWriter writer = XmlWriter.Create(text))
            {
                new DataContractSerializer(typeof(ReferenceDescriptionCollection)).WriteObject(writer, collection);
            }

            // The XML text goes into a DataObject as its string data, with Copy both offered and
            // allowed.
            DragEventArgs e = new DragEventArgs(new DataObject(text.ToString()), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy);
            // OnDragDrop is protected on Control, so reflection calls it directly, as if the drop
            // had ended over the list.
            typeof(Control).GetMethod("OnDragDrop", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(list, new object[] { e });
        }

        [Fact]
        public void CertificatesDlgOpensTheDefaultStoreOrReturnsTheChosenCertificate()
        {
            // A GUID-named folder keeps runs apart; the finally block removes it with everything
            // the test wrote into it.
            string folder = Path.Combine(Path.GetTempPath(), "certificates-" + Guid.NewGuid().ToString("N"));
            DefaultSecurityProvider provider = new DefaultSecurityProvider();

            try
            {
                // without a store the dialog opens the system store "LocalMachine\UA Applications".
                using (CertificatesDlg dialog = new CertificatesDlg())
                using (Ui.Answer<CertificatesDlg>(form => true, form =>
                {
                    Assert.Equal("Windows", Ui.Find<ComboBox>(form, "StoreTypeCB").SelectedItem);
                    Assert.Equal(@"LocalMachine\UA Applications", Ui.Find<TextBox>(form, "StorePathTB").Text);
                    Ui.Click(form, "Done");
                }))
                {
                    // Done closes without choosing, so the result is null.
                    Assert.Null(dialog.ShowDialog(provider, null, true, null));
                }

                // The certificate created in the folder is then the only entry the store's list
                // can show.
                ICertificate certificate = provider.CreateCertificateFactory().CreateCertificate(folder, new CreateCertificateSettings { CommonName = "Chosen", KeySize = 1024 });

                using (CertificatesDlg dialog = new CertificatesDlg())
                using (Ui.Answer<CertificatesDlg>(form => true, form =>
                {
                    // Single fails unless exactly one list view holds exactly one item.
                    Ui.FindAll<ListView>(form).Single().Items.Cast<ListViewItem>().Single().Selected = true;
                    Ui.Click(form, "OK");
                }))
                {
                    ICertificate chosen = dialog.ShowDialog(provider, SecurityUtils.CreateStore(provider, folder, false, true), false, "Choose");
                    // Thumbprints are compared because the returned object need not be the
                    // instance that was created.
                    Assert.Equal(certificate.Thumbprint, chosen.Thumbprint);
                }
            }
            finally
            {
                Directory.Delete(folder, true);
            }
        }

        [Fact]
        public void CertificatesDlgReturnsNoCertificateOnceTheSelectionIsCleared()
        {
            string folder = Path.Combine(Path.GetTempPath(), "certificates-" + Guid.NewGuid().ToString("N"));
            DefaultSecurityProvider provider = new DefaultSecurityProvider();

            try
            {
                provider.CreateCertificateFactory().CreateCertificate(folder, new CreateCertificateSettings { CommonName = "Dropped", KeySize = 1024 });

                using (CertificatesDlg dialog = new CertificatesDlg())
                using (Ui.Answer<CertificatesDlg>(form => true, form =>
                {
                    ListViewItem item = Ui.FindAll<ListView>(form).Single().Items.Cast<ListViewItem>().Single();
                    item.Selected = true;
                    // Selecting and then deselecting leaves nothing chosen, so OK must yield null
                    // even though a selection was made.
                    item.Selected = false;
                    Ui.Click(form, "OK");
                }))
                {
                    Assert.Null(dialog.ShowDialog(provider, SecurityUtils.CreateStore(provider, folder, false, true), false, "Choose"));
                }
            }
            finally
            {
                Directory.Delete(folder, true);
            }
        }

        [Fact]
        public void CertificateStoresDlgFindsTheDirectoryStoreOfAPath()
        {
            InDataFolder((folder, provider) =>
            {
                // it holds one store.
                string storePath = Path.Combine(folder, "pki", "trusted");
                // Dispose leaves the created store folder on disk; the sibling other is a plain
                // folder beside it.
                SecurityUtils.CreateStore(provider, storePath, false, false).Dispose();
                Directory.CreateDirectory(Path.Combine(folder, "pki", "other"));

                using (CertificateStoresDlg dialog = new CertificateStoresDlg())
                using (Ui.Answer<CertificateStoresDlg>(form => Ui.Find<Button>(form, "OkBTN").Enabled, form => Ui.Click(form, "OK")))
                {
                    ICertificateStore store = dialog.ShowDialog(provider, "Directory", storePath);
                    Assert.Equal(storePath, store.StorePath);
                }
            });
        }

        [Fact]
        public void CertificateStoresDlgReturnsTheStoreChosen()
        {
            InDataFolder((folder, provider) =>
            {
                string trusted = Path.Combine(folder, "pki", "trusted");
                string own = Path.Combine(folder, "pki", "own");
                SecurityUtils.CreateStore(provider, trusted, false, false).Dispose();
                SecurityUtils.CreateStore(provider, own, false, false).Dispose();

                // the dialog opens on trusted; own is chosen before OK.
                using (CertificateStoresDlg dialog = new CertificateStoresDlg())
                using (Ui.Answer<CertificateStoresDlg>(form => Ui.Find<Button>(form, "OkBTN").Enabled, form =>
                {
                    TreeView tree = Ui.Find<TreeView>(form, "FoldersTV");
                    // The dialog opened with trusted selected; the child named own of the same
                    // parent is selected instead.
                    tree.SelectedNode = tree.SelectedNode.Parent.Nodes.Cast<TreeNode>().Single(node => node.Text == "own");
                    Ui.Click(form, "OK");
                }))
                {
                    Assert.Equal(own, dialog.ShowDialog(provider, "Directory", trusted).StorePath);
                }
            });
        }

        /// <summary>
        /// Runs the test with the user's data folder (LocalApplicationData) a new temporary folder.
        /// </summary>
        private static void InDataFolder(Action<string, DefaultSecurityProvider> test)
        {
            string folder = Path.Combine(Path.GetTempPath(), "stores-" + Guid.NewGuid().ToString("N"));
            // The old value, possibly null, is kept so it can be put back afterwards.
            string data = Environment.GetEnvironmentVariable("XDG_DATA_HOME");

            try
            {
                Environment.SetEnvironmentVariable("XDG_DATA_HOME", folder);
                test(folder, new DefaultSecurityProvider());
            }
            finally
            {
                // Restored even when the test fails; a null value removes the variable again.
                Environment.SetEnvironmentVariable("XDG_DATA_HOME", data);
                Directory.Delete(folder, true);
            }
        }
    }
}
