// Stand-in for the GUI assembly of the missing NormeTra UA SDK: the dialogs that show or edit a value
// (a structure, a content filter element). Compiled into 020's NormeTra.UaClient.Controls assembly.
using System;
using System.Collections;
using System.Linq;
using System.Runtime.Serialization;
using System.Windows.Forms;
using NormeTra.UaBase;
using NormeTra.UaBase.Windows;

namespace NormeTra.UaClient.Controls
{
    /// <summary>
    /// Shows a value (the data members of a data contract, else its text) or edits its properties.
    /// </summary>
    public class EditComplexValueDlg : DialogForm, ISessionControl
    {
        public EditComplexValueDlg() : base("Value", 500, 400)
        {
        }

        public void ChangeSession(Session session)
        {
        }

        /// <summary>
        /// Returns the edited value (a structure wrapped in an ExtensionObject), or null when cancelled.
        /// </summary>
        public object ShowDialog(string name, object value, string caption, bool readOnly)
        {
            Text = caption ?? name ?? Text;

            if (readOnly)
            {
                SetContent(CreateTextView(Describe(value)));
            }
            else
            {
                SetContent(new PropertyGrid { SelectedObject = value });
                AddButton("Cancel", DialogResult.Cancel);
            }

            AddButton("OK", DialogResult.OK);

            if (ShowDialog() != DialogResult.OK)
            {
                return null;
            }

            bool structure = value != null && TypeUtils.GetBuiltInType(value.GetType()) == BuiltInType.ExtensionObject;
            return structure ? new ExtensionObject(value) : value;
        }

        /// <summary>
        /// The data members of a data contract, one "Name: value" a line; other values as text.
        /// </summary>
        private static string Describe(object value)
        {
            if (value == null || !value.GetType().GetCustomAttributes(typeof(DataContractAttribute), true).Any())
            {
                return Convert.ToString(value);
            }

            var members = value.GetType().GetProperties()
                .Select(property => new { Property = property, Member = (DataMemberAttribute)property.GetCustomAttributes(typeof(DataMemberAttribute), true).FirstOrDefault() })
                .Where(item => item.Member != null)
                .OrderBy(item => item.Member.Order);

            return String.Join(Environment.NewLine, members.Select(item => item.Property.Name + ": " + Format(item.Property.GetValue(value, null))));
        }

        private static string Format(object value)
        {
            IEnumerable list = value as IEnumerable;
            return (list != null && !(value is string)) ? String.Join(", ", list.Cast<object>()) : Convert.ToString(value);
        }
    }

    /// <summary>
    /// Shows the elements of a content filter and changes the operator of one of them.
    /// </summary>
    public class ContentFilterDlg : DialogForm, ISessionControl
    {
        private readonly ListBox m_elementsLB;
        private readonly ComboBox m_operatorCB;
        private Session m_session;

        public ContentFilterDlg() : base("Content Filter", 400, 300)
        {
            m_elementsLB = SetContent(new ListBox { Enabled = false });
            m_operatorCB = new ComboBox { Dock = DockStyle.Bottom, DropDownStyle = ComboBoxStyle.DropDownList };
            m_operatorCB.Items.AddRange(Enum.GetValues(typeof(FilterOperator)).Cast<object>().ToArray());
            Controls.Add(m_operatorCB);
            m_operatorCB.BringToFront();
            AddButton("Cancel", DialogResult.Cancel);
            AddButton("OK", DialogResult.OK);
        }

        public void ChangeSession(Session session)
        {
            m_session = session;
        }

        /// <summary>
        /// Returns the element at the index with the chosen operator, or null when cancelled.
        /// </summary>
        public ContentFilterElement ShowDialog(ContentFilter filter, int index)
        {
            for (int ii = 0; ii < filter.Elements.Count; ii++)
            {
                m_elementsLB.Items.Add("[" + ii + "] " + ItemEventFilter.ToString(m_session, filter.Elements[ii]));
            }

            ContentFilterElement element = filter.Elements[index];
            m_elementsLB.SelectedIndex = index;
            m_operatorCB.SelectedItem = element.FilterOperator;

            if (ShowDialog() != DialogResult.OK)
            {
                return null;
            }

            ContentFilterElement result = new ContentFilterElement { FilterOperator = (FilterOperator)m_operatorCB.SelectedItem };
            result.FilterOperands.AddRange(element.FilterOperands);
            return result;
        }
    }
}
