/*
 * Names device category numbers 1 through 9, each set explicitly, so the source order of members
 * affects no value.
 */
namespace BCSLib
{
    public enum BCSDeviceCategorys
    {
        BCS_DEVICE_CATEGORY_BASIC = 1,
        BCS_DEVICE_CATEGORY_BVS = 8,
        BCS_DEVICE_CATEGORY_FP = 9,
        BCS_DEVICE_CATEGORY_INDUSTRY = 4,
        BCS_DEVICE_CATEGORY_INDUSTRY_SPEZIAL = 7,
        BCS_DEVICE_CATEGORY_LABELER = 2,
        BCS_DEVICE_CATEGORY_PSS = 6,
        BCS_DEVICE_CATEGORY_RETAIL = 3,
        BCS_DEVICE_CATEGORY_STRANGE = 5
    }
}
