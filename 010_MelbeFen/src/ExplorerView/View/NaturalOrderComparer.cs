/*
 * Orders directory list entries by file name without extension in natural order, for use as a list
 * view sorter. The Order property only decides whether the result keeps its sign or is flipped.
 */
using Model;
using System.Collections;
using System.IO;
using System.Windows.Forms;

namespace MelbeFen.ExplorerView.View
{
    #region NaturalOrderComparer
    public sealed class NaturalOrderComparer : IComparer
    {
        #region Class variables
        private SortOrder OrderOfSort;

        public SortOrder Order { get => OrderOfSort; set => OrderOfSort = value; }
        #endregion

        #region Public Methods
        /// <summary>
        /// This method sort the string array in Natural Order.
        /// <param name="a"></param>
        /// A - previous string
        /// <param name="b"></param>
        /// B - current string
        /// <returns></returns>
        /// </summary>
        public int Compare(object a, object b)
        {
            string sA = Path.GetFileNameWithoutExtension(((DirInformation)a).Name);
            string sB = Path.GetFileNameWithoutExtension(((DirInformation)b).Name);
            // StrCmpLogicalW compares digit runs by numeric value, so "page2" sorts before
            // "page10". Descending negates the result, while None or any other value sorts
            // ascending.
            int result = SafeNativeMethods.StrCmpLogicalW(sA, sB);
            if (OrderOfSort == SortOrder.Ascending)
                return result;
            else if (OrderOfSort == SortOrder.Descending)
                return -result;
            else
                return result;
        }
        #endregion
    }
    #endregion
}
