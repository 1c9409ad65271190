using System;
using System.IO;
using galteTo.Common;
using normeVan;
using Xunit;

namespace normeVan.Tests
{
    // The boot settings file (ClnDdeBtCfgInfo.xml) that the window loads and OK/Apply save; the window
    // itself (and the boot file it writes) is WPF and does not run under Mono.
    public class BootSettingsTests
    {
        // Where Window_Loaded looks without MNOPCUACLIENT when started in the build output folder.
        static string ShippedSettings()
        {
            return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "settings", CDefine.MN_BT_CFGNAME);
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
    }
}
