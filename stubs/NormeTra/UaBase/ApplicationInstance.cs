// Stand-in for the missing NormeTra UA SDK: ApplicationInstance, the application class that 012, 015, 017 and 020
// start. All the work is in 018's ApplicationInstanceBase; this class gives the typed Default instance and the
// endpoint list as an EndpointDescriptionCollection (as 017 reads it).
namespace NormeTra.UaBase
{
    /// <summary>
    /// A UA application: configuration, certificates and endpoints.
    /// </summary>
    public class ApplicationInstance : ApplicationInstanceBase
    {
        /// <summary>
        /// The application instance of the process.
        /// </summary>
        public static new ApplicationInstance Default
        {
            get { return s_default; }
        }

        /// <summary>
        /// The endpoints the application supports (null before Start).
        /// </summary>
        public new EndpointDescriptionCollection Endpoints
        {
            get
            {
                if (base.Endpoints != null && !(base.Endpoints is EndpointDescriptionCollection))
                {
                    base.Endpoints = new EndpointDescriptionCollection(base.Endpoints);
                }

                return (EndpointDescriptionCollection)base.Endpoints;
            }
            set
            {
                base.Endpoints = value;
            }
        }

        private static readonly ApplicationInstance s_default = new ApplicationInstance();
    }
}
