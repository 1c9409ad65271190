/*
 * Two device states; with no explicit values, ACTIV is 0 and PASSIV 1.
 */
namespace BCSLib
{
    public enum BCSDeviceStates
    {
        BCS_DEVICE_STATE_ACTIV,
        BCS_DEVICE_STATE_PASSIV
    }
}
