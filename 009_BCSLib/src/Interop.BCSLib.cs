/*
 * Declares BCSLw, whose CoClass attribute lets new BCSLw() create a BCSLwClass COM object.
 */
namespace BCSLib
{
    #pragma warning disable CS1591

    [System.Runtime.InteropServices.GuidAttribute("7FF3CDC2-5364-11D5-AA53-0000E23CC613")]
    [System.Runtime.InteropServices.CoClassAttribute(typeof(BCSLwClass))]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public interface BCSLw : IBCSLw
    {
    }

    #pragma warning restore CS1591
}
