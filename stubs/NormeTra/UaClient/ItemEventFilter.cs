// Stand-in for the UA SDK's client API (the SDK is not available): the event filter of a monitored item
// (the fields to return and the content filter that selects the events), as 020's EventFilterDlg builds it.
using System;
using System.Collections.Generic;
using System.Linq;
using NormeTra.UaBase;

namespace NormeTra.UaClient
{
    /// <summary>
    /// The select and where clauses of an event monitored item.
    /// </summary>
    public class ItemEventFilter
    {
        public ItemEventFilter()
        {
            SelectClauses = new List<SimpleAttributeOperand>();
            WhereClauses = new List<ContentFilterElement>();
        }

        public List<SimpleAttributeOperand> SelectClauses { get; private set; }

        public List<ContentFilterElement> WhereClauses { get; private set; }

        /// <summary>
        /// Formats an element as "Operator(operand, ...)", with type names from the session's cache when there is a session.
        /// </summary>
        public static string ToString(Session session, ContentFilterElement element)
        {
            if (element == null)
            {
                return String.Empty;
            }

            return element.FilterOperator + "(" + String.Join(", ", element.FilterOperands.Select(operand => ToString(session, operand))) + ")";
        }

        private static string ToString(Session session, ExtensionObject operand)
        {
            SimpleAttributeOperand attribute = (operand != null) ? operand.Body as SimpleAttributeOperand : null;

            if (attribute != null && session != null)
            {
                return session.Cache.GetDisplayText(attribute.TypeDefinitionId) + AbsoluteName.ToString(attribute.BrowsePath);
            }

            return (operand != null) ? operand.ToString() : String.Empty;
        }
    }
}
