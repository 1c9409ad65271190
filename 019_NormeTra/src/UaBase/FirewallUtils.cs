namespace NormeTra.UaBase
{
    /// <summary>
    /// This static class provides some utility methods
    /// to manage and configure the Windows firewall.
    /// </summary>
    public static class FirewallUtils
    {
        /// <summary>
        /// Configures the Windows firewall for access.
        /// </summary>        
        public static void SetFirewallAccess(NormeTra.UaSchema.SecuredApplication application, string executablePath)
        {
            // A null application is ignored rather than rejected, so callers may pass an unloaded
            // configuration without a check.
            if (application != null)
            {
                // Forwards to the overload that takes a name and base addresses, which has an
                // empty body, so nothing is configured.
                FirewallUtils.SetFirewallAccess(application.ApplicationName, executablePath, application.BaseAddresses);
            }
        }
        /// <summary>
        /// Configures the Windows firewall for access.
        /// </summary>     
        public static void SetFirewallAccess(string applicationName, string executablePath, System.Collections.Generic.IList<string> baseAddresses)
        {
        }

        /// <summary>
        /// Checks if all BaseAddress ports are allowed through the firewall.
        /// </summary>   
        /// <param name="executablePath">The path of the executable.</param>
        /// <param name="baseAddresses">The base addresses.</param>
        /// <returns>Returns <c>true</c> in any case.</returns>
        public static bool CheckFirewallAccess(string executablePath, System.Collections.Generic.IList<string> baseAddresses)
        {
            // Always reports access as allowed, whatever the path or addresses, so callers never
            // see a failed check.
            return true;
        }

        /// <summary>   
        /// Gets the ports registered in the Windows firewall.
        /// </summary>   
        /// <param name="executablePath">The path of the executable.</param>
        /// <returns>Returns an empty list in any case.</returns>
        public static int[] GetFirewallAccess(string executablePath)
        {
            // A fresh empty array, never null, so callers can iterate or read Length without a
            // null check.
            return new int[0];
        }

        /// <summary>
        /// Configures the Windows firewall for access
        /// to the specified port numbers.
        /// </summary>
        public static void SetFirewallAccess(string executablePath, params int[] ports)
        {
        }

        /// <summary>
        /// Removes the firewall access for the port numbers.
        /// </summary>
        public static void RemoveFirewallAccess(params int[] ports)
        {
        }

        /// <summary>
        /// Removes the firewall access for the SecuredApplication.
        /// </summary>  
        public static void RemoveFirewallAccess(NormeTra.UaSchema.SecuredApplication application, string executablePath)
        {
            // A null application is skipped silently, matching SetFirewallAccess.
            if (application != null)
            {
                // Forwards the base addresses to the overload with an empty body, so no access is
                // removed.
                FirewallUtils.RemoveFirewallAccess(executablePath, application.BaseAddresses);
            }
        }

        /// <summary>
        /// Removes the firewall access for the base addresses.
        /// </summary>  
        public static void RemoveFirewallAccess(string executablePath, System.Collections.Generic.IList<string> baseAddresses)
        {
        }
    }

}
