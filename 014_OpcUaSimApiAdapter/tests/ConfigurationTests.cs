/*
 * Checks that settings saved under a name load back with the same values, with the server address
 * completed and the password not written as plain text. Also checks that Save gathers every
 * problem into one exception and then writes no file.
 */
using System;
using System.IO;
using System.Text.RegularExpressions;
using OpcUaSimApi.Base;
using Xunit;

namespace OpcUaSimApi.Adapter.Tests
{
    /// <summary>
    /// The settings file OpcUaSimApi{Name}.xml.
    /// </summary>
    public class ConfigurationTests
    {
        [Fact]
        public void SaveAndLoadRoundTrip()
        {
            // Each test uses its own name, so its settings file is kept apart from those of other
            // tests.
            const string name = "AdapterTestsRoundTrip";
            var saved = new Configuration(name)
            {
                ServerAddress = "plant-server",
                UserName = "operator",
                Password = "secret",
                BrowseReferenceType = ReferenceType.Organizes,
                NumValuesPerRead = 500
            };
            saved.TopLevelNodeIds.AddRange(new[] { "ns=2;s=Reactor", "i=85" });
            saved.Save();

            var path = Configuration.GetConfigurationFilePath(name);
            // The password is kept in the file in a form that does not contain its plain text.
            Assert.DoesNotContain("secret", File.ReadAllText(path));

            var loaded = Configuration.Load(name);
            // A bare host name comes back as a full opc.tcp address with a trailing slash.
            Assert.Equal("opc.tcp://plant-server/", loaded.ServerAddress);
            Assert.Equal(new[] { "ns=2;s=Reactor", "i=85" }, loaded.TopLevelNodeIds);
            Assert.Equal("secret", loaded.Password);
            // LogLevel was never set, so Info is its default.
            Assert.Equal(LogLevel.Info, loaded.LogLevel);
            Assert.Equal(ReferenceType.Organizes, loaded.BrowseReferenceType);
            Assert.Equal(500u, loaded.NumValuesPerRead);

            // a password saved with another key loads as none.
            File.WriteAllText(path, Regex.Replace(File.ReadAllText(path), "<Password>.*</Password>", "<Password>" + Convert.ToBase64String(new byte[32]) + "</Password>"));
            // Load does not throw on such a password; it yields an empty string.
            Assert.Equal("", Configuration.Load(name).Password);
            File.Delete(path);
            // When no file exists for the name, Load yields null rather than throwing.
            Assert.Null(Configuration.Load(name));
        }

        [Fact]
        public void SaveRefusesInvalidSettings()
        {
            const string name = "AdapterTestsInvalid";
            // Three faults at once: no server address, a namespace index that is not a number, and
            // a password without a user name.
            var configuration = new Configuration(name) { Password = "secret" };
            configuration.TopLevelNodeIds.Add("ns=x;i=1");

            var e = Assert.Throws<InvalidOperationException>(() => configuration.Save());

            Assert.Contains("You must specify a server to connect to.", e.Message);
            Assert.Contains("Invalid format of NodeId (ns=x;i=1)", e.Message);
            Assert.Contains("A username is required when a password is provided.", e.Message);
            // The checks run before anything is written, so refused settings leave no file.
            Assert.False(File.Exists(Configuration.GetConfigurationFilePath(name)));
        }
    }
}
