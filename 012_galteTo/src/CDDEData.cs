/*
 * Pairs two identifier strings with a text value and an element count, and the constructor gives
 * each new instance defined defaults instead of null.
 */
namespace galteTo
{
    public class CDDEData
    {
        private string m_stDdeID;
        private string m_stNodeID;
        private int m_inArrayLength;
        private string m_stData;
        public string DdeID { get => m_stDdeID; set => m_stDdeID = value; }
        public string NodeID { get => m_stNodeID; set => m_stNodeID = value; }
        public int ArrayLength { get => m_inArrayLength; set => m_inArrayLength = value; }
        public string Data { get => m_stData; set => m_stData = value; }

        public CDDEData(string stDdeID, string stNodeID)
        {
            m_stDdeID = stDdeID;
            m_stNodeID = stNodeID;
            // Starts as an empty string, so reading Data before any assignment never yields null.
            m_stData = "";
            // Defaults to one, so a new entry counts as a single element until a caller changes
            // it.
            m_inArrayLength = 1;
        }
    }
}
