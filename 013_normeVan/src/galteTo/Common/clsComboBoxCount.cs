/*
 * Builds an array of inCount zero-padded number strings from inStart for combo box items, e.g.
 * start 1, count 3, digit 2 gives "01", "02", "03"; inDigit of 0 or less becomes 1.
 */
using System;

namespace galteTo.Common
{
    public class clsComboBoxCount
    {
        public string[] ItemsSource { get; private set; }

        public clsComboBoxCount(int inStart,int inCount, int inDigit)
        {
            String stFormat;
            string[] stSorce = new string[inCount];
            if (inDigit<=0)
            {
                inDigit=1;
            }
            stFormat = "D" + inDigit.ToString();
           
            for (int inIdx = inStart; inIdx < (inStart + inCount); inIdx++)
            {
  
                stSorce[inIdx - inStart] ="" + inIdx.ToString(stFormat);
            }
            this.ItemsSource = stSorce;

        }
    }
}
