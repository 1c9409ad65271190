/*
 * Groups CDDEData entries under a header ID and a node ID in a string-keyed dictionary that the
 * constructor creates empty.
 */
using System.Collections.Generic;

namespace galteTo
{
    public class CDdeGroupData
    {
        private string m_stDdeHeaderID;
        private string m_stVarNodeId;
        private Dictionary<string, CDDEData> m_CDDEDatas;
        public string DdeHeaderID { get => m_stDdeHeaderID; set => m_stDdeHeaderID = value; }
        public string VarNodeId { get => m_stVarNodeId; set => m_stVarNodeId = value; }
        /// <summary>
        /// The setter swaps in another dictionary, so references to the old one stop reflecting
        /// this group.
        /// </summary>
        public Dictionary<string, CDDEData> CDDEDatas { get => m_CDDEDatas; set => m_CDDEDatas = value; }
        public CDdeGroupData(string stDdeHeaderID, string stVarNodeId)
        {
            m_stDdeHeaderID = stDdeHeaderID;
            m_stVarNodeId = stVarNodeId;
            // Keys use the default string comparer, which is ordinal and case-sensitive.
            m_CDDEDatas = new Dictionary<string, CDDEData>();
        }
    }
}
