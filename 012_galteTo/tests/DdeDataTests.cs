using System.IO;
using Xunit;

namespace galteTo.Tests
{
    /// <summary>
    /// The DDE item table that the saved configuration and the monitored items fill, and the configuration file.
    /// </summary>
    public class DdeDataTests
    {
        [Fact]
        public void SavedIdsKeepTheirHeadAndNewHeadsFollowThem()
        {
            mnOPCDDEServer server = new mnOPCDDEServer("galteTo.DdeDataTests");

            // a saved id keeps its head and pushes the counter past it.
            Assert.Equal("DDE5.Level", server.AddDDEData("ns=2;i=5001", "ns=2;i=6010", "", "DDE5.Level"));
            Assert.Equal(6, server.inDDEHeadID);
            // a variable of the same node joins its group; another node gets the next head.
            Assert.Equal("DDE5.Flow", server.AddDDEData("ns=2;i=5001", "ns=2;i=6011", "Flow"));
            Assert.Equal("DDE6.Speed", server.AddDDEData("ns=2;i=5002", "ns=2;i=6020", "Speed"));

            // refused: the same id again, an id without head, a head numbered 0, no variable node.
            Assert.Equal("", server.AddDDEData("ns=2;i=5003", "ns=2;i=6030", "", "DDE5.Level"));
            Assert.Equal("", server.AddDDEData("ns=2;i=5003", "ns=2;i=6030", "", "Level"));
            Assert.Equal("", server.AddDDEData("ns=2;i=5003", "ns=2;i=6030", "", "DDE0.Level"));
            Assert.Equal("", server.AddDDEData("", "ns=2;i=6030", "Level"));

            // a removed item leaves its group, so the node keeps its head.
            server.DelDDEData("DDE6.Speed");
            Assert.Equal(-1, server.GetDataArrayLength("DDE6.Speed"));
            Assert.Equal("DDE6.Speed", server.AddDDEData("ns=2;i=5002", "ns=2;i=6020", "Speed"));
            Assert.Equal(3, server.CDdeAllDatas.Count);
        }

        [Fact]
        public void UnreadableConfigurationKeepsTheLoadedOne()
        {
            string path = Path.GetTempFileName();

            try
            {
                CClnDdeConfigMgr manager = new CClnDdeConfigMgr();
                manager.cClnDdeConfig.DdeSetting.Add(new CDdeSetting { OpenUri = "opc.tcp://localhost:4840", UseUserName = true });
                File.WriteAllText(path, "<CClnDdeConfigMgr.CClnDdeConfig");

                Assert.False(manager.fnLoadXmlSetting(path));
                Assert.Equal("opc.tcp://localhost:4840", manager.GetUri());
                Assert.True(manager.GetUseUserName());

                manager.ClearAllDatas();
                Assert.Equal("", manager.GetUri());
                Assert.False(manager.GetUseUserName());
            }
            finally
            {
                File.Delete(path);
            }
        }
    }
}
