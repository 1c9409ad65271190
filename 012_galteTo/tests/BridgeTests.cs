using System;
using System.IO;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using NDde.Client;
using NormeTra.UaBase;
using Xunit;
using YourCompany.Tests;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace galteTo.Tests
{
    /// <summary>
    /// The main window against 017's valberel server (a Mono process on a free loopback port): a saved DDE configuration
    /// is loaded at start (-dpath), connects and subscribes its item; a DDE client in the test receives the value by
    /// advise and request, and a poke writes a value to the server.
    /// </summary>
    public class BridgeTests
    {
        private const string Item = "DDE3.Value";

        [Fact]
        public void SavedConfigurationConnectsAndServesTheValueToDdeClients()
        {
            using (ServerProcess server = new ServerProcess("valberel.exe", 2))
            {
                string folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "galteto-" + Guid.NewGuid().ToString("N"))).FullName;
                string configPath = Path.Combine(folder, "ClnDdeConfigInfo.xml");
                CClnDdeConfigMgr saved = new CClnDdeConfigMgr();
                CDdeSetting setting = new CDdeSetting { OpenUri = server.Url, OpenEndPoints = "valberel [None, None]" };
                CDdeGroup group = new CDdeGroup { DdeHeader = "DDE3", VarNodeID = "ns=2;i=5001" };
                group.DdeData.Add(new CDdeData { DdeId = Item, TagNodeID = "ns=2;i=6010" });
                setting.DdeGroup.Add(group);
                saved.cClnDdeConfig.DdeSetting.Add(setting);
                Assert.True(saved.fnWriteXmlSetting(configPath));

                Program.m_options = new Program.mnCommandOptions { stOptDPath = configPath };
                MainForm form = new MainForm(TestApplication.Started);

                try
                {
                    using (DdeClient client = new DdeClient(mnOPCDDEServer.SERVICE_NAME, mnOPCDDEServer.TOPIC_TAGVALUE))
                    {
                        string advised = null;
                        client.Connect();
                        client.Advise += (sender, e) => advised = Encoding.ASCII.GetString(e.Data);
                        client.StartAdvise(Item, 1);

                        form.Show();
                        Assert.True(PumpUntil(() => advised != null, 30000), "no advise:\n" + server.Output);

                        Assert.Equal("1234.56", advised);
                        Assert.Equal("1234.56", Encoding.ASCII.GetString(client.Request(Item, 1)));
                        Assert.Equal("", Encoding.ASCII.GetString(client.Request("DDE3.Unknown", 1)));

                        // header (value count 1 in fReserved), then one NUM record: format 1, 8 bytes, a double.
                        byte[] poke = new byte[20];
                        BitConverter.GetBytes((ushort)1).CopyTo(poke, 4);
                        BitConverter.GetBytes((ushort)1).CopyTo(poke, 8);
                        BitConverter.GetBytes((ushort)8).CopyTo(poke, 10);
                        BitConverter.GetBytes(7.25).CopyTo(poke, 12);
                        client.Poke(Item, poke, 1);
                        Assert.True(server.WaitForOutput("Write Value: 7.25, NodeId: ns=2;i=6010", 10000), server.Output);

                        // the export writes what is connected and served now; the saved DDE id stays.
                        string exportPath = Path.Combine(folder, "export.xml");
                        Assert.True(form.SaveDDeSettings(exportPath));
                        CClnDdeConfigMgr exported = new CClnDdeConfigMgr();
                        Assert.True(exported.fnLoadXmlSetting(exportPath));
                        Assert.Equal(server.Url, exported.GetUri());
                        Assert.StartsWith("valberel [None, None] [", exported.GetEndPoints());
                        CDdeData data = exported.cClnDdeConfig.DdeSetting[0].DdeGroup[0].DdeData[0];
                        Assert.Equal(Item, data.DdeId);
                        Assert.Equal("ns=2;i=6010", data.TagNodeID);
                    }
                }
                finally
                {
                    form.m_DDESvr.Unregister();
                    form.Dispose();
                    Directory.Delete(folder, true);
                }
            }
        }

        private static bool PumpUntil(Func<bool> condition, int timeout)
        {
            DateTime deadline = DateTime.UtcNow.AddMilliseconds(timeout);

            while (!condition())
            {
                if (DateTime.UtcNow > deadline) return false;
                Application.DoEvents();
                Thread.Sleep(20);
            }

            return true;
        }
    }

    /// <summary>
    /// The process's client application, started once as Program.Main starts it (demo mode, certificate created).
    /// </summary>
    static class TestApplication
    {
        private static readonly Lazy<ApplicationInstance> s_started = new Lazy<ApplicationInstance>(() =>
        {
            ApplicationInstance.Default.AutoCreateCertificate = true;
            ApplicationInstance.Default.Start(null, null);
            return ApplicationInstance.Default;
        });

        public static ApplicationInstance Started
        {
            get { return s_started.Value; }
        }
    }
}
