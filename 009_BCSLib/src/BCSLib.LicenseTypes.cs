/*
 * Explicit numeric license-type codes; declaration order differs from numeric order (MX is 9, VS
 * is 5), so keep each number.
 */
namespace BCSLib
{
    public enum LicenseTypes
    {
        BCS_LICENSE_TYPE_DEVICE_CX = 1,
        BCS_LICENSE_TYPE_DEVICE_GX = 2,
        BCS_LICENSE_TYPE_DEVICE_IX = 3,
        BCS_LICENSE_TYPE_DEVICE_MX = 9,
        BCS_LICENSE_TYPE_DEVICE_BRAIN = 4,
        BCS_LICENSE_TYPE_INTERFACE_2DB = 7,
        BCS_LICENSE_TYPE_INTERFACE_2FILE = 6,
        BCS_LICENSE_TYPE_INTERFACE_2SAP = 8,
        BCS_LICENSE_TYPE_VS = 5
    }
}
