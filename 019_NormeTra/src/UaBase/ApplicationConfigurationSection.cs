/*
 * Turns a configuration section's XML into a SecuredApplication. Create skips leading non-element
 * children such as comments or whitespace, and deserializes the first element child with a
 * DataContractSerializer. The node reader is closed whether or not deserialization succeeds.
 */
using System;
using System.Configuration;
using System.Xml;

namespace NormeTra.UaBase
{
    /// <summary>
    /// Mapper UaApplication.Desktop.config to Section in App.config aka AppConfiguration reader.
    /// </summary>
    public class ApplicationConfigurationSection : IConfigurationSectionHandler
    {
        #region IConfigurationSectionHandler Members

        public object Create(object parent, object configContext, XmlNode section)
        {
            if (section == null)
            {
                throw new ArgumentNullException("section");
            }

            // Only the first element child is deserialized; any later siblings are ignored.
            XmlNode element = section.FirstChild;

            while (element != null && !(typeof(XmlElement).IsInstanceOfType(element)))
            {
                element = element.NextSibling;
            }

            XmlNodeReader reader = new XmlNodeReader(element);

            try
            {
                System.Runtime.Serialization.DataContractSerializer serializer = new System.Runtime.Serialization.DataContractSerializer(typeof(NormeTra.UaSchema.SecuredApplication));
                // The 'as' cast yields null instead of throwing if the deserialized object is not
                // a SecuredApplication.
                return serializer.ReadObject(reader) as NormeTra.UaSchema.SecuredApplication;
            }
            finally
            {
                reader.Close();
            }
        }

        #endregion

        #region Constructors

        /// <summary>
        /// Intialize a new instance.
        /// </summary>
        public ApplicationConfigurationSection()
        {
        }

        #endregion
    }
}
