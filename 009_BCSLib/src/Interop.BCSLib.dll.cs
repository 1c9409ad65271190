namespace BCSLib
{
    #pragma warning disable CS1591

    /// <summary>
    /// Controls whether or not UNICODE is enabled or disabled for the BCS.
    /// </summary>
    public enum BCSIsUnicodeDeviceTypes
    {
        /// <summary>
        /// The numeric values are the values the native side reads and writes. IsUnicodeDevice
        /// returns them as a short, so compare against 0 and 1 and do not renumber them.
        /// </summary>
        BCS_ISUNICODEDEVICE_TYPE_FALSE = 0,
        BCS_ISUNICODEDEVICE_TYPE_TRUE = 1,
    }

    /// <summary>
    /// License Types
    /// </summary>
    public enum BCSLicenseTypes
    {
        /// <summary>
        /// Licensing Type: Full-Version
        /// </summary>
        BCS_LICENSE_TYPE_FULL_VERSION = 0,

        /// <summary>
        /// Licensing Type: Light-Version
        /// </summary>
        BCS_LICENSE_TYPE_LIGHT_VERSION = 1,
    }

    /// <summary>
    /// Queue message types.
    /// </summary>
    public enum BCSMessageTypes
    {
        /// <summary>
        /// The message type: not to be executed on the spur of the moment, to be handled
        /// without connection setup.
        /// The message will be cached and sent when the connection
        /// is established again.
        /// </summary>
        BCS_MESSAGE_TYPE_NOT_ON_THE_SPUR_OF_THE_MOMENT = 0,

        /// <summary>
        /// The message type: on the spur of the moment, should be handled without connection setup. It has an immediate
        /// effect; status is returned immediately; system must already
        /// be started up; message types like halt, start, status.
        /// </summary>
        BCS_MESSAGE_TYPE_ON_THE_SPUR_OF_THE_MOMENT = 1,
    }

    /// <summary>
    /// Parameters that can be set in the BCS database parameter.
    /// </summary>
    public enum BCSParamKeys
    {
        /// <summary>
        /// Device IP-Adress
        /// </summary>
        BCS_DEVICE_PARAM_IP = 28,

        /// <summary>
        /// Device Hostname
        /// </summary>
        BCS_DEVICE_PARAM_HOST_NAME = 29,

        /// <summary>
        /// Local IP-Address
        /// </summary>
        BCS_DEVICE_PARAM_LOCALE_IP = 44,

        /// <summary>
        /// Data will be converted to UNCODE
        /// </summary>
        BCS_DEVICE_PARAM_UNICODE = 2,

        /// <summary>
        /// Device Terminal number
        /// </summary>
        BCS_DEVICE_PARAM_TERMINALPROCESSNR = 3,

        /// <summary>
        /// Device System Bus Address
        /// </summary>
        BCS_DEVICE_PARAM_SYSTEMBUS_ADR = 4,

        /// <summary>
        /// Device Type
        /// </summary>
        BCS_DEVICE_PARAM_DEVICE_TYPE = 5,

        /// <summary>
        /// Device Use Conversion
        /// </summary>
        BCS_DEVICE_PARAM_USE_CONVERSION = 10,

        /// <summary>
        /// Device Backslash Conversion
        /// </summary>
        BCS_DEVICE_PARAM_BACKSLASH_CONVERSION = 11,

        /// <summary>
        /// Device Software version
        /// </summary>
        BCS_DEVICE_PARAM_SOFTWAREVERSION = 12,

        /// <summary>
        /// Device Preheader
        /// </summary>
        BCS_DEVICE_PARAM_PREHEADER = 13,

        /// <summary>
        /// Enable CommLog
        /// </summary>
        BCS_DEVICE_PARAM_ENABLE_COMMLOG = 14,

        /// <summary>
        /// Device CommLog size
        /// </summary>
        BCS_DEVICE_PARAM_COMMLOG_SIZE = 15,

        /// <summary>
        /// Devicce Is Remote Device
        /// </summary>
        BCS_DEVICE_PARAM_IS_REMOTE_DEVICE = 25,

        /// <summary>
        /// Use DHCP to obtain IP Address
        /// </summary>
        BCS_DEVICE_PARAM_USEDHCP = 30,

        /// <summary>
        /// TCP Port
        /// </summary>
        BCS_DEVICE_PARAM_PORT = 31,
    }

    /// <summary>
    /// Coclass interface. Writing "new BCSInfo()" creates a BCSInfoClass through COM, because the
    /// CoClass attribute redirects the construction. The GUID must stay equal to the one registered
    /// by the type library, or the cast to this interface fails at run time.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("FC672131-7934-42CE-ABCE-E74BAE30313F")]
    [System.Runtime.InteropServices.CoClassAttribute(typeof(BCSInfoClass))]
    public interface BCSInfo : IBCSInfo
    {
    }

    /// <summary>
    /// ComImport interface flagged dual and dispatchable (4160 = 0x1040). The declaration order of
    /// the methods defines the vtable slots. Reordering, inserting or removing a member shifts
    /// every later slot, so calls reach the wrong native method. The GUID and the DispIds must also
    /// match the registered type library. Most methods return a result code instead of throwing, so
    /// callers must check that value themselves.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("958384C3-3023-11D4-A81E-444553540000")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4160)))]
    public interface IBCSInfo
    {

        // Summary:
        //     Gets the license hardlock ID.
        //
        // Parameters:
        //   szHardlockID:
        //     Returns the license ID.
        //
        // Returns:
        //     System result code
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        int GetLicenseHardlockID([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string szHardlockID);

        // Summary:
        //     Gets the BCS version.
        //
        // Parameters:
        //   szVersion:
        //     Returns the BCS version.
        //
        // Returns:
        //     System result code
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        int GetBCSVersion([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string szVersion);

        // Summary:
        //     Gets the last error that was reported by the system.
        //
        // Parameters:
        //   lErrNr:
        //     Returns the error number.
        //
        //   lSystemNr:
        //     Returns the system specific error number.
        //
        //   szErrTxt:
        //     Returns the error text.
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        void Error(
                    out int lErrNr,
                    out int lSystemNr,
                    [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string szErrTxt);

        // Summary:
        //     Opens the object.
        //
        // Parameters:
        //   szIdentUser:
        //     Initialization identification.
        //
        // Returns:
        //     System result code
        [System.Runtime.InteropServices.DispIdAttribute(4)]
        int Open([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szIdentUser);

        // Summary:
        //     Gets the number of licenses.
        //
        // Parameters:
        //   nDevCategory:
        //     Device category.
        //
        //   lLicensCount:
        //     Returns the number of licenses.
        //
        // Returns:
        //     System result code
        [System.Runtime.InteropServices.DispIdAttribute(5)]
        int GetLicenseCount(short nDevCategory, out int lLicensCount);

        // Summary:
        //     Gets the number of light-version licenses.
        //
        // Parameters:
        //   nDevCategory:
        //     Device category.
        //
        //   lLicenseCountLight:
        //     Returns the number of light version licenses.
        //
        // Returns:
        //     System result code
        [System.Runtime.InteropServices.DispIdAttribute(6)]
        int GetLicenseCountLight(short nDevCategory, out int lLicenseCountLight);

        // Returns the number of each device type.
        [System.Runtime.InteropServices.DispIdAttribute(7)]
        int GetDevice(
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string szDeviceString,
            out int lCount);

        // Summary:
        //     Gets the number of available light-version licenses.
        //
        // Parameters:
        //   lLicenseCountLight:
        //     Number of light-version licenses.
        //
        // Returns:
        //     System result code
        [System.Runtime.InteropServices.DispIdAttribute(8)]
        int GetLicenseCountLightFree(out int lLicenseCountLight);

        // Summary:
        //     Gets the serial number.
        //
        // Parameters:
        //   szSerialNumber:
        //     Returns the serial number.
        //
        // Returns:
        //     System result code
        [System.Runtime.InteropServices.DispIdAttribute(9)]
        int GetSerialNumber([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string szSerialNumber);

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
        [System.Runtime.InteropServices.DispIdAttribute(10)]
        int GetBCF(
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szSystem,
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string szPara);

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
        [System.Runtime.InteropServices.DispIdAttribute(11)]
        int GetBCFPara(
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szSystem,
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szParaName,
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string szParaValue);

        // Summary:
        //     Sets the value for a key in the bus configuration file (BCF).
        //
        // Parameters:
        //   szSystem:
        //     System to for which content is to be changed.
        //
        //   szParaName:
        //     Key which is to be changed.
        //
        //   szParaValue:
        //     Value which is to be set.
        //
        // Returns:
        //     System result code
        [System.Runtime.InteropServices.DispIdAttribute(12)]
        int SetBCFPara(
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szSystem,
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szParaName,
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szParaValue);

        // Summary:
        //     Gets the OEM code.
        //
        // Parameters:
        //   szOEMCode:
        //     Returns the OEM code.
        //
        // Returns:
        //     System result code
        [System.Runtime.InteropServices.DispIdAttribute(13)]
        int GetOEMCode([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string szOEMCode);

        // Summary:
        //     Gets the number of available Virtual Ethernet licenses.
        //
        // Parameters:
        //   lLicenseCountVirtualES:
        //     Number of available licenses.
        //
        // Returns:
        //     System result code
        [System.Runtime.InteropServices.DispIdAttribute(14)]
        int GetLicenseCountVirtualES(out int lLicenseCountVirtualES);
        /// <summary>
        /// Same output as GetDevice, but queried on the machine named by szDComPC. This is the only
        /// method here where an input follows the outputs, and the parameter order must stay as
        /// declared for the native signature to line up.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(15)]
        int GetDeviceDCom(
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string szDevice,
            out int lCount,
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szDComPC);

        // Summary:
        //     Gets the number of licenses required for each device type.
        //
        // Parameters:
        //   nDevCategory:
        //     Device category.
        //
        //   lLicensCount:
        //     Required number of licenses.
        //
        // Returns:
        //     System result code
        [System.Runtime.InteropServices.DispIdAttribute(16)]
        int GetNeedLicenseCount(short nDevCategory, out int lLicensCount);

        // Summary:
        //     Checks to see if run in Demo Mode.
        //
        // Parameters:
        //   bDemo:
        //     Returns true if in Demo.
        //
        // Returns:
        //     System result code
        [System.Runtime.InteropServices.DispIdAttribute(17)]
        int GetDemo(out int bDemo);

        // Summary:
        //     Gets the license system Name.
        //
        // Parameters:
        //   licensingSystemName:
        //     Licensing system name.
        //
        // Returns:
        //     System result code
        [System.Runtime.InteropServices.DispIdAttribute(18)]
        int GetLicenseSystemName([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string licensingSystemName);

        // Summary:
        //     This method gets a XML string containing all licensing informations.
        //
        // Parameters:
        //   xmlLicensingInformations:
        //     All licinsing informations.
        //
        // Returns:
        //     System result code
        [System.Runtime.InteropServices.DispIdAttribute(19)]
        int GetLicenseInformations([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string xmlLicensingInformations);

        // Summary:
        //     Gets the license name for the product version.
        //
        // Parameters:
        //   licenseProductVersion:
        //     Returns the licensed product version.
        //
        // Returns:
        //     System result code
        [System.Runtime.InteropServices.DispIdAttribute(20)]
        int GetLicenseNameForProductVersion([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string licenseProductVersion);

        // Summary:
        //     Gets the license expiration date for the product version.
        //
        // Parameters:
        //   date:
        //     Returns date.
        //
        // Returns:
        //     System result code
        [System.Runtime.InteropServices.DispIdAttribute(21)]
        int GetLicenseExpirationDateForProductVersion(out System.DateTime date);

        // Summary:
        //     Gets the license count for specific license.
        //
        // Parameters:
        //   licenseType:
        //     Lcense type.
        //
        //   licenseCount:
        //     Returns the license count.
        //
        // Returns:
        //     System result code
        [System.Runtime.InteropServices.DispIdAttribute(22)]
        int GetLicenseCountForSpecificLicense(
            [System.Runtime.InteropServices.InAttribute()] int licenseType,
            out int licenseCount);

        // Summary:
        //     Gets the date of expiration for specific license.
        //
        // Parameters:
        //   licenseType:
        //     License type.
        //
        //   date:
        //     Returns the date.
        //
        // Returns:
        //     System result code
        [System.Runtime.InteropServices.DispIdAttribute(23)]
        int GetLicenseExpirationDateForSpecificLicense(
            [System.Runtime.InteropServices.InAttribute()] int licenseType,
            out System.DateTime date);
    }

    #pragma warning restore CS1591
}
