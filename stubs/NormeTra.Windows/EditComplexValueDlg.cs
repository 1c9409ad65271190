// Stand-in for the GUI assembly of the missing NormeTra UA SDK: the dialogs that show or edit a value
// (a structure, a content filter element). Compiled into 020's NormeTra.UaClient.Controls assembly.
using System;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;
using System.Windows.Forms;
using System.Xml;
using NormeTra.UaBase;
using NormeTra.UaBase.Windows;

namespace NormeTra.UaClient.Controls
{
    /// <summary>
    /// Shows a value (as XML for a data contract, else as text) or edits its properties.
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

        private static string Describe(object value)
        {
            if (value == null || !value.GetType().GetCustomAttributes(typeof(DataContractAttribute), true).Any())
            {
                return Convert.ToString(value);
            }

            using (StringWriter text = new StringWriter())
            {
                using (XmlWriter writer = XmlWriter.Create(text, new XmlWriterSettings { Indent = true, OmitXmlDeclaration = true }))
                {
                    new DataContractSerializer(value.GetType()).WriteObject(writer, value);
                }

                return text.ToString();
            }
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
