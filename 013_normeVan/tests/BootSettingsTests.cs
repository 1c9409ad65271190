using System;
using System.IO;
using galteTo.Common;
using normeVan;
using Xunit;

namespace normeVan.Tests
{
    // The boot settings file (ClnDdeBtCfgInfo.xml) and the galteTo boot file (mnOPCDDEBoot.cfg) that
    // OK/Apply write; the window itself is WPF and does not run under Mono.
    public class BootSettingsTests
    {
        static readonly string ExeDir = Path.GetDirectoryName(typeof(CClnDdeBtCfgInfoMgr).Assembly.Location);
        // Written the way fnSaveSvrBootCfg names it (backslash; MONO_IOMAP maps it on Linux).
        static readonly string BootFile = ExeDir + "\\mnOPCDDEBoot.cfg";

        // Where Window_Loaded looks without MNOPCUACLIENT when started in the build output folder.
        static string ShippedSettings()
        {
            return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "settings", CDefine.MN_BT_CFGNAME);
        }

        static string[] WriteBootFile(BootOptionConfiguration option)
        {
            var mgr = new CClnDdeBtCfgInfoMgr();
            mgr.cConfiguration.BootOptions.Add(option);
            File.Delete(BootFile);
            Assert.True(mgr.fnSaveSvrBootCfg());
            string[] lines = File.ReadAllLines(BootFile);
            File.Delete(BootFile);
            return lines;
        }

        [Fact]
        public void ShippedSettingsLoadAndSaveBack()
        {
            string copy = Path.GetTempFileName();
            try
            {
                var mgr = new CClnDdeBtCfgInfoMgr();
                mgr.fnLoadXmlSetting(ShippedSettings());
                BootOptionConfiguration o = Assert.Single(mgr.cConfiguration.BootOptions);
                // fnDispBootTab expands both paths, so they must be present (empty), not null.
                Assert.Equal("", o.DEFFILEPATH);
                Assert.Equal("", o.LOGOUTDIR);
                Assert.True(o.LOGLV_INF && o.LOGLV_OPE && o.LOGLV_ERR);
                Assert.False(o.LOGLV_DBG || o.LOADDEFFILE || o.LOGOUTFILE || o.OPT_SLT);

                o.LOGOUTFILE = true;
                o.LOGOUTDIR = @"%TEMP%\galteTo";
                Assert.True(mgr.fnWriteXmlSetting(copy));

                var back = new CClnDdeBtCfgInfoMgr();
                back.fnLoadXmlSetting(copy);
                BootOptionConfiguration b = Assert.Single(back.cConfiguration.BootOptions);
                Assert.True(b.LOGOUTFILE);
                Assert.Equal(@"%TEMP%\galteTo", b.LOGOUTDIR);
                Assert.Equal("", b.DEFFILEPATH);
                Assert.True(b.LOGLV_INF && b.LOGLV_OPE && b.LOGLV_ERR);
                Assert.False(b.LOGLV_DBG || b.LOADDEFFILE || b.OPT_SLT);
            }
            finally { File.Delete(copy); }
        }

        [Fact]
        public void UnreadableSettingsKeepThePreviousConfiguration()
        {
            string file = Path.GetTempFileName();
            try
            {
                var mgr = new CClnDdeBtCfgInfoMgr();
                mgr.fnLoadXmlSetting(ShippedSettings());
                CBootConfig loaded = mgr.cConfiguration;

                // Same root name in another namespace: the serializer refuses it.
                File.WriteAllText(file, "<CClnDdeBtCfgInfoMgr.Configuration xmlns=\"http://other.example/\"><BootOptions /></CClnDdeBtCfgInfoMgr.Configuration>");
                mgr.fnLoadXmlSetting(file);
                Assert.Same(loaded, mgr.cConfiguration);

                mgr.fnLoadXmlSetting(file + ".missing");
                Assert.Same(loaded, mgr.cConfiguration);
            }
            finally { File.Delete(file); }
        }

        [Fact]
        public void BootFileStartsGalteToWithAllOptions()
        {
            string[] lines = WriteBootFile(new BootOptionConfiguration {
                OPT_SLT = true,
                LOADDEFFILE = true, DEFFILEPATH = @"C:\mnOPCUA\settings\ClnDdeConfigInfo.xml",
                LOGOUTFILE = true, LOGOUTDIR = @"C:\mnOPCUA\log",
                LOGLV_OPE = true, LOGLV_DBG = true });

            Assert.Equal(new[] {
                "# galteTo.exe Start-Up",
                "\"" + ExeDir + "\\galteTo.exe\" -silent -dpath \"C:\\mnOPCUA\\settings\\ClnDdeConfigInfo.xml\""
                    + " -logLevel h0a -logpath \"C:\\mnOPCUA\\log\"",
                "" }, lines);
        }

        [Fact]
        public void BootFileLeavesOutWhatIsOffOrEmpty()
        {
            // Dialog mode, data file on without a path, levels set while log output is off.
            string[] lines = WriteBootFile(new BootOptionConfiguration {
                LOADDEFFILE = true, DEFFILEPATH = "",
                LOGOUTFILE = false, LOGOUTDIR = @"C:\mnOPCUA\log",
                LOGLV_INF = true, LOGLV_ERR = true });

            Assert.Equal("\"" + ExeDir + "\\galteTo.exe\"", lines[1]);
        }

        // galteTo.exe reads -logLevel hXX as a mask of the CDefine.MN_LOGLEVEL_* bits.
        [Theory]
        [InlineData(true, false, false, false, CDefine.MN_LOGLEVEL_INFO)]
        [InlineData(false, true, false, false, CDefine.MN_LOGLEVEL_OPRTN)]
        [InlineData(false, false, true, false, CDefine.MN_LOGLEVEL_ERROR)]
        [InlineData(false, false, false, true, CDefine.MN_LOGLEVEL_DEBUG)]
        public void EachLogLevelIsGalteTosBit(bool inf, bool ope, bool err, bool dbg, int bit)
        {
            string[] lines = WriteBootFile(new BootOptionConfiguration {
                LOGOUTFILE = true, LOGOUTDIR = "log",
                LOGLV_INF = inf, LOGLV_OPE = ope, LOGLV_ERR = err, LOGLV_DBG = dbg });

            Assert.Contains(" -logLevel h" + bit.ToString("x2") + " ", lines[1]);
        }
    }
}
