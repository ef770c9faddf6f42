/*
 * Checks the remote-administration helpers in clsGlobal, PowerShellScript and clsProject: reading
 * the desktop user, running cmd commands, running PowerShell scripts against a host with the first
 * account that is accepted, checking a credential and opening a remote desktop session. Most tests
 * first set PS_STANDIN_ACCOUNTS to a name:password pair, and that pair decides which credentials
 * the calls succeed with.
 */
using System;
using System.Collections.ObjectModel;
using System.Linq;
using System.Management.Automation;
using GlobalClass;
using Xunit;

namespace Tests
{
    /// <summary>Remote administration, against the stand-ins for a remote Windows machine and its programs.</summary>
    public class RemoteTests
    {
        /// <summary>
        /// Tried in this order. With "c:3" only the third entry matches, and with "a:2" none does,
        /// because a is paired with 1 and b with 2.
        /// </summary>
        private static readonly Account[] Accounts = { new Account("a", "1"), new Account("b", "2"), new Account("c", "3") };

        /// <summary>
        /// Exposes clsProject's GetLoggedInUsername as a property so the test can read it.
        /// </summary>
        private class Project : clsProject
        {
            public string UserName => GetLoggedInUsername();
        }

        [Fact]
        public void GetLoggedInUsernameGivesTheDesktopsUser()
        {
            Assert.Equal(Environment.UserName, new Project().UserName);
        }

        [Fact]
        public void ExecuteCommandRunsTheCommandThroughCmdAndReturnsItsOutput()
        {
            Assert.Contains("hello from cmd", clsGlobal.ExecuteCommand("echo hello from cmd"));
        }

        [Fact]
        public void DateTimeRunsItsScriptWithTheFirstAccountThatOpensARunspace()
        {
            Environment.SetEnvironmentVariable("PS_STANDIN_ACCOUNTS", "c:3");
            string message = "";
            // Only account c is accepted, so success means the call got past a and b; message then
            // holds the script that ran.
            Assert.True(clsGlobal.DateTime("localhost", ref message, Accounts));
            Assert.StartsWith(" Get-Date\n$NTPServer='172.31.0.2'\n", message);
            Assert.EndsWith("W32tm /resync /force\nGet-Date\n", message);
        }

        [Fact]
        public void IPDnsSuffixCoreGivesTheLastAccountsErrorWhenNoneIsAccepted()
        {
            Environment.SetEnvironmentVariable("PS_STANDIN_ACCOUNTS", "c:3");
            string message;
            Assert.True(clsGlobal.IPDnsSuffixCore(Environment.MachineName, out message, Accounts));
            Assert.Contains("Set-DnsClientGlobalSetting -SuffixSearchList @(\"corp.example\")\n", message);
            // No entry in Accounts matches "a:2", so every attempt is refused and message holds
            // the error from the last one.
            Environment.SetEnvironmentVariable("PS_STANDIN_ACCOUNTS", "a:2");
            Assert.False(clsGlobal.IPDnsSuffixCore("localhost", out message, Accounts));
            Assert.Equal("Connecting to remote server localhost failed: Access is denied.", message);
            // An unreachable host fails for a different reason, and message carries that reason
            // instead.
            Assert.False(clsGlobal.IPDnsSuffixCore("10.0.0.1", out message, Accounts));
            Assert.Contains("cannot reach", message);
        }

        [Fact]
        public void GetDataPowerShellRetriesOnceWithTheOtherPassword()
        {
            Environment.SetEnvironmentVariable("PS_STANDIN_ACCOUNTS", "administrator:<DEFAULT_PASSWORD>");
            Collection<PSObject> result = PowerShellScript.GetDataPowerShell("hostname\nipconfig", "127.0.0.1");
            // Each script line comes back as one object, in order, so two lines give "hostname"
            // and then "ipconfig".
            Assert.Equal(new[] { "hostname", "ipconfig" }, result.Select(o => o.ToString()));
            Environment.SetEnvironmentVariable("PS_STANDIN_ACCOUNTS", "");
            // When no pair is accepted the call returns null, not an empty collection.
            Assert.Null(PowerShellScript.GetDataPowerShell("hostname", "127.0.0.1"));
        }

        [Fact]
        public void CheckUserPassAcceptsOnlyCredentialsThatOpenARunspace()
        {
            Environment.SetEnvironmentVariable("PS_STANDIN_ACCOUNTS", "support:s3cret");
            Assert.True(PowerShellScript.CheckUserPass("localhost", "support", "s3cret"));
            Assert.False(PowerShellScript.CheckUserPass("localhost", "support", "wrong"));
        }

        [Fact]
        public void RemoteServerStoresTheCredentialAndOpensRemoteDesktop()
        {
            Assert.True(PowerShellScript.RemoteServer("srv1", Accounts));
            string systemRoot = Environment.GetEnvironmentVariable("SystemRoot");
            // With SystemRoot set to a missing folder, the same call returns false. The finally
            // block puts the old value back so later tests see the real one.
            Environment.SetEnvironmentVariable("SystemRoot", "/nonexistent");
            try
            {
                Assert.False(Ui.Answer(() => PowerShellScript.RemoteServer("srv1", Accounts)));
                Assert.Single(Ui.Shown);
            }
            finally
            {
                Environment.SetEnvironmentVariable("SystemRoot", systemRoot);
            }
        }
    }
}
