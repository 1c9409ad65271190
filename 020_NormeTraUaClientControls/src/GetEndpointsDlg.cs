/*
 * Lets the user type or pick a server URL, asks that server asynchronously for its endpoints,
 * lists them and returns the one chosen. ShowDialog fills the combo box with the usable
 * candidates, selects the given endpoint, creates the Discovery object and starts a first request
 * before the form is even shown. The Refresh button reruns the same request, and the completion
 * callback moves back to the UI thread to fill the list view with rows that carry their
 * EndpointDescription in Tag. The Discovery object is created in ShowDialog and disposed when the
 * form closes. On OK the selected row's description is returned, with its transport profile
 * possibly rewritten.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using NormeTra.UaBase;

namespace NormeTra.UaClient.Controls
{
    /// <summary>
    /// Allows the user to select an endpoint from one of the available endpoints returned by a server.
    /// </summary>
    public partial class GetEndpointsDlg : Form
    {
        #region Public Methods
        /// <summary>
        /// Initializes the dialog.
        /// </summary>
        public GetEndpointsDlg()
        {
            InitializeComponent();
            this.Icon = GuiUtils.GetDefaultIcon();
            this.FormClosing += new FormClosingEventHandler(Form_Closing);
        }

        /// <summary>
        /// Shows the dialog box for the application.
        /// </summary>
        public EndpointDescription ShowDialog(ApplicationInstance application, IEnumerable<string> locales, EndpointDescription endpoint, IEnumerable<EndpointDescription> availableEndpoints)
        {
            if (application == null)
            {
                // Falls back to the default instance, so the Discovery object below can always be
                // built.
                application = ApplicationInstance.Default;
            }

            m_application = application;
            // The locales are copied into a new list, and null becomes an empty list. The same
            // list is passed to every request.
            m_locales = (locales != null) ? new List<string>(locales) : new List<string>();

            if (availableEndpoints != null)
            {
                foreach (EndpointDescription availableEndpoint in availableEndpoints)
                {
                    // Candidates whose URL is not a well-formed absolute URI are dropped, so they
                    // never appear in the combo box.
                    if (Uri.IsWellFormedUriString(availableEndpoint.EndpointUrl, UriKind.Absolute))
                    {
                        EndpointUrlCB.Items.Add(new ListItem() { Endpoint = availableEndpoint });
                    }
                }
            }

            if (endpoint != null)
            {
                ListItem item = new ListItem() { Endpoint = endpoint };

                // IndexOf uses ListItem.Equals, which compares only EndpointUrl. If an endpoint
                // with the same URL but a different security policy is already listed, that
                // existing entry is selected and no new one is added.
                int dx = EndpointUrlCB.Items.IndexOf(item);

                if (dx < 0)
                {
                    dx = EndpointUrlCB.Items.Add(item);
                }

                EndpointUrlCB.SelectedIndex = dx;
            }

            // This must exist before the refresh call below, which uses m_discovery.
            m_discovery = new Discovery(m_application);

            // Starts the first request before the form appears. If the combo text is empty, the
            // handler returns at once and the list stays empty.
            GetEndpointsBTN_Click(this, null);

            // Cancel or closing the window returns null. By this point Form_Closing has already
            // disposed m_discovery.
            if (DialogResult.OK != this.ShowDialog())
            {
                return null;
            }

            if (EndpointsLV.SelectedItems.Count > 0)
            {
                EndpointDescription selectedEndpoint = (EndpointDescription)EndpointsLV.SelectedItems[0].Tag;

                if (UseXmlCheckBox.Checked)
                {
                    // With XML requested, a combined profile is reduced to plain XML. For example,
                    // a URI ending in "uasoapxml-uabinary" becomes one ending in "uasoapxml". The
                    // description is changed in place, so the same object held in the list row's
                    // Tag changes too.
                    if (selectedEndpoint.TransportProfileUri.Contains("uasoapxml-uabinary"))
                    {
                        selectedEndpoint.TransportProfileUri = selectedEndpoint.TransportProfileUri.Replace("uasoapxml-uabinary", "uasoapxml");
                    }
                }

                return selectedEndpoint;
            }

            // Reached when OK is pressed while no row is selected.
            return null;
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// Frees any unmanaged resources.
        /// </summary>
        private void Form_Closing(object sender, FormClosingEventArgs e)
        {
            // Afterwards m_discovery is null, so no further refresh can run on this form.
            m_discovery.Dispose();
            m_discovery = null;
        }

        /// <summary>
        /// Refreshes the list of available endpoints.
        /// </summary>
        private void GetEndpointsBTN_Click(object sender, EventArgs e)
        {
            try
            {
                // The list is cleared first, so an empty URL or a failed request leaves no rows
                // from an earlier request.
                EndpointsLV.Items.Clear();
                string endpointUrl = EndpointUrlCB.Text;
                string transportProfileUri = null;

                if (String.IsNullOrEmpty(endpointUrl))
                {
                    return;
                }

                // A selected item supplies both the URL and the transport profile of its stored
                // description. Text the user typed supplies only a URL, and the profile stays
                // null.
                if (EndpointUrlCB.SelectedIndex >= 0)
                {
                    ListItem item = (ListItem)EndpointUrlCB.SelectedItem;
                    endpointUrl = item.Endpoint.EndpointUrl;
                    transportProfileUri = item.Endpoint.TransportProfileUri;
                }

                // The URL is escaped before it is validated. An invalid URL throws here, and the
                // catch below shows the error.
                endpointUrl = Uri.EscapeUriString(endpointUrl);
                if (!Uri.IsWellFormedUriString(endpointUrl, UriKind.Absolute))
                {
                    throw new ArgumentException("The URL is not valid.", "endpointUrl");
                }

                // Typed text becomes a new item and is selected only when the combo box already
                // has items. After that, later refreshes take the selected-item path above.
                if (EndpointUrlCB.Items.Count > 0 && EndpointUrlCB.SelectedIndex < 0)
                {
                    EndpointUrlCB.SelectedIndex = EndpointUrlCB.Items.Add(new ListItem(endpointUrl));
                }

                // Does not block; the operation timeout is 5000 ms and the result goes to
                // OnGetEndpointsComplete.
                m_discovery.BeginGetEndpoints(
                    endpointUrl,
                    transportProfileUri,
                    m_locales,
                    null,
                    new RequestSettings()
                    {
                        OperationTimeout = 5000
                    },
                    OnGetEndpointsComplete,
                    null);
            }
            catch (Exception ex)
            {
                // Failures are shown in a dialog titled with the form's caption and are not
                // propagated.
                ExceptionDlg.Show(this.Text, ex);
            }
        }

        /// <summary>
        /// Called when the GetEndpoints operation completes.
        /// </summary>
        private void OnGetEndpointsComplete(IAsyncResult result)
        {
            // The callback can arrive on a worker thread. It posts itself to the UI thread with
            // the same result, so EndGetEndpoints and the list updates run there.
            if (this.InvokeRequired)
            {
                this.BeginInvoke(new AsyncCallback(OnGetEndpointsComplete), result);
                return;
            }

            try
            {
                EndpointDescriptionCollection endpoints = m_discovery.EndGetEndpoints(result);

                foreach (EndpointDescription endpoint in endpoints)
                {
                    // Each URL is escaped in place, so the description that is listed and later
                    // returned carries the escaped URL.
                    endpoint.EndpointUrl = Uri.EscapeUriString(endpoint.EndpointUrl);

                    if (endpoint != null && Uri.IsWellFormedUriString(endpoint.EndpointUrl, UriKind.Absolute))
                    {
                        ListViewItem item = new ListViewItem();
                        item.Text = endpoint.EndpointUrl;
                        item.SubItems.Add(SecurityProfiles.GetDisplayName(endpoint.SecurityPolicyUri));
                        item.SubItems.Add(endpoint.SecurityMode.ToString());
                        item.SubItems.Add(TransportProfiles.GetDisplayName(endpoint.TransportProfileUri));
                        // ShowDialog and the double-click handler read the description back from
                        // Tag.
                        item.Tag = endpoint;

                        EndpointsLV.Items.Add(item);
                    }
                }

                foreach (ColumnHeader header in EndpointsLV.Columns)
                {
                    // A width of -2 sizes each column to fit its header and contents.
                    header.Width = -2;
                }
            }
            catch (Exception ex)
            {
                ExceptionDlg.Show(this.Text, ex);
            }
        }

        /// <summary>
        /// Combo box entry that wraps an EndpointDescription. ToString supplies the displayed text,
        /// and equality and hashing look only at EndpointUrl so that IndexOf matches entries by
        /// URL.
        /// </summary>
        private class ListItem
        {
            public ListItem()
            {
            }

            /// <summary>
            /// Used for URLs the user typed; the description holds the URL and nothing else.
            /// </summary>
            public ListItem(string endpointUrl)
            {
                Endpoint = new EndpointDescription()
                {
                    EndpointUrl = endpointUrl
                };
            }

            public EndpointDescription Endpoint { get; set; }

            public override string ToString()
            {
                if (Endpoint == null || Endpoint.EndpointUrl == null)
                {
                    return string.Empty;
                }

                return Endpoint.EndpointUrl;
            }

            public override bool Equals(object obj)
            {
                if (obj == null)
                {
                    return false;
                }

                if (object.ReferenceEquals(obj, this))
                {
                    return true;
                }

                ListItem item = obj as ListItem;

                if (item == null)
                {
                    return false;
                }

                if (Endpoint == null || item.Endpoint == null)
                {
                    // When either side has no endpoint, the two items are equal only if both lack
                    // one.
                    return item.Endpoint == Endpoint;
                }

                return Endpoint.EndpointUrl == item.Endpoint.EndpointUrl;
            }

            public override int GetHashCode()
            {
                if (Endpoint == null || Endpoint.EndpointUrl == null)
                {
                    // Null endpoints and null URLs both hash to 0, which matches Equals treating
                    // them as equal.
                    return 0;
                }

                return Endpoint.EndpointUrl.GetHashCode();
            }
        }

        /// <summary>
        /// Opens a dialog to display a complex value.
        /// </summary>
        private void ServersLB_DoubleClick(object sender, EventArgs e)
        {
            try
            {
                if (EndpointsLV.SelectedItems.Count > 0)
                {
                    EndpointDescription endpoint = (EndpointDescription)EndpointsLV.SelectedItems[0].Tag;

                    EditComplexValueDlg dialog = new EditComplexValueDlg();
                    // The selected row's description is shown in a separate dialog, and this list
                    // is left unchanged.
                    dialog.ShowDialog(null, endpoint, null, true);
                }
            }
            catch (Exception exception)
            {
                ExceptionDlg.Show(this.Text, exception);
            }
        }

        /// <summary>
        /// Updates the UI controls after the selection changes.
        /// </summary>
        private void ServersLV_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                // MultiSelect is off, so OK is enabled exactly when a row is selected.
                OkBTN.Enabled = (EndpointsLV.SelectedItems.Count == 1);
            }
            catch (Exception exception)
            {
                ExceptionDlg.Show(this.Text, exception);
            }
        }
        #endregion
    }
}
