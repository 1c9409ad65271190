using System;
using System.Windows.Forms;
using NormeTra.UaBase;
using NormeTra.UaClient;
using NormeTra.UaClient.Controls;

namespace NormeTra.UaClient.Controls
{
    #region NodeSelectedEventArgs Class
    /// <summary>
    /// Describes the event arguments passed when a node is selected.
    /// </summary>
    public class NodeSelectedEventArgs : EventArgs
    {
        #region Public Constructors
        /// <summary>
        /// Initializes the object with the reference for the selected node.
        /// </summary>
        /// <param name="reference">The reference.</param>
        public NodeSelectedEventArgs(ReferenceDescription reference)
        {
            // Stored as given; null is not rejected. BrowseCtrl passes the selected tree node's
            // Tag, so handlers get the reference without another server call.
            Reference = reference;
        }
        #endregion

        #region Public Properties
        /// <summary>
        /// Gets the reference for the selected node.
        /// </summary>
        /// <value>The reference.</value>
        public ReferenceDescription Reference { get; private set; }
        #endregion
    }
    #endregion
}
