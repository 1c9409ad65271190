namespace BCSLib
{
    #pragma warning disable CS1591

    /// <summary>
    /// Dual, dispatchable ComImport interface (flags 4160). The member order is the vtable order
    /// and the DispIds must match the type library, so keep both unchanged when editing.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("7FF3CDC2-5364-11D5-AA53-0000E23CC613")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4160)))]
    public interface IBCSBcf
    {
        // Summary:
        //     Opens the object.
        //
        // Parameters:
        //   szIdentUser:
        //     Initialization identification.
        //
        // Returns:
        //     System result code
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        int Open([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szIdentUser);

        // Summary:
        //     Closes the object.
        //
        // Returns:
        //     System result code
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        int Close();

        // Summary:
        //     Returns the authorization request.
        //
        // Parameters:
        //   szLicenseKey:
        //     Returns the authorization request.
        //
        // Returns:
        //     System result code
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        int ReceiveAuthorizationRequest([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string szLicenseKey);

        // Summary:
        //     Sends an authorization response.
        //
        // Parameters:
        //   szLicenseKey:
        //     Authorization response.
        //
        // Returns:
        //     System result code
        [System.Runtime.InteropServices.DispIdAttribute(4)]
        int SendAuthorizationResponse([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szLicenseKey);

        // Summary:
        //     Deletes all bus configuration files (BCF).
        //
        // Returns:
        //     System result code
        [System.Runtime.InteropServices.DispIdAttribute(5)]
        int DeleteAllBCF();

        // Summary:
        //     Deletes the specified bus configuration file (BCF).
        //
        // Parameters:
        //   szSystem:
        //     System defined in the BCF that is to be deleted.
        //
        // Returns:
        //     System result code
        [System.Runtime.InteropServices.DispIdAttribute(6)]
        int DeleteBCF([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szSystem);

        // Summary:
        //     Changes the value of a bus configuration file (BCF) key in memory.
        //
        // Parameters:
        //   szSystem:
        //     System to be modified.
        //
        //   szParaName:
        //     Section of the BCF to be modified.
        //
        //   szParaValue:
        //     Value to be set.
        //
        // Returns:
        //     System result code
        [System.Runtime.InteropServices.DispIdAttribute(7)]
        int SetBCFPara(
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szSystem,
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szParaName,
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szParaValue);

        // Summary:
        //     Gets the value of a key from the bus configuration file (BCF).
        //
        // Parameters:
        //   szSystem:
        //     System about which information is requested.
        //
        //   szParaName:
        //     key for which information is requested.
        //
        //   szParaValue:
        //     Returns the value of the specified key (szParaName).
        //
        // Returns:
        //     System result code
        [System.Runtime.InteropServices.DispIdAttribute(8)]
        int GetBCFPara(
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szSystem,
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szParaName,
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string szParaValue);

        // Summary:
        //     Gets a key from the bus configuration file (BCF).
        //
        // Parameters:
        //   szSystem:
        //     System about which information is requested.
        //
        //   szPara:
        //     Content of the requested section of the bus configuration file (BCF).
        //
        // Returns:
        //     System result code
        [System.Runtime.InteropServices.DispIdAttribute(9)]
        int GetBCF(
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szSystem,
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string szPara);

        // Summary:
        //     Sets a bus configuration file (BCF) key in memory.
        //
        // Parameters:
        //   szSystem:
        //     System to be modified.
        //
        //   szPara:
        //     Contents that is to replace the specified key of the bus configuration file
        //     (BCF).
        //
        // Returns:
        //     System result code
        [System.Runtime.InteropServices.DispIdAttribute(10)]
        int SetBCF(
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szSystem,
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szPara);
    }

    #pragma warning restore CS1591
}
