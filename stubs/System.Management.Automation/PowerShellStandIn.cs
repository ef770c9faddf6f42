// Stand-in for System.Management.Automation (Windows PowerShell remoting over WS-Management).
// It stands in for a remote Windows machine, which these machines must not command: a runspace
// opens only for a ComputerName of this machine (localhost, 127.0.0.1 or its host name) and for
// a user and password listed in the environment variable PS_STANDIN_ACCOUNTS
// ("user:password;user2:password2"); otherwise Open throws PSRemotingTransportException, as an
// unreachable or refusing host would. Invoke runs nothing: it returns the script's lines, one
// PSObject each, as the stand-in machine's transcript of what it was told to run.
using System.Collections.ObjectModel;
using System.Management.Automation.Remoting;
using System.Management.Automation.Runspaces;
using System.Net;
using System.Security;

namespace System.Management.Automation
{
    /// <summary>
    /// With no Runspace set, this stub's Invoke throws, whereas the real PowerShell class opens a
    /// default local runspace for Invoke; here a Runspace that was disposed also makes Invoke
    /// throw, because Dispose clears IsOpen.
    /// </summary>
    public class PSObject
    {
        private readonly object baseObject;

        public PSObject(object obj)
        {
            baseObject = obj;
        }

        public object BaseObject
        {
            get { return baseObject; }
        }

        public override string ToString()
        {
            return baseObject == null ? "" : baseObject.ToString();
        }
    }

    public sealed class PSCredential
    {
        public PSCredential(string userName, SecureString password)
        {
            UserName = userName;
            Password = password;
        }

        public string UserName { get; private set; }
        public SecureString Password { get; private set; }

        internal string PlainPassword
        {
            get { return new NetworkCredential("", Password).Password; }
        }
    }

    public sealed class PowerShell : IDisposable
    {
        private string script = "";

        private PowerShell()
        {
        }

        public Runspace Runspace { get; set; }

        public static PowerShell Create()
        {
            return new PowerShell();
        }

        public PowerShell AddScript(string script)
        {
            this.script += script + "\n";
            return this;
        }

        public Collection<PSObject> Invoke()
        {
            if (Runspace == null || !Runspace.IsOpen)
                throw new InvalidOperationException("The runspace is not open.");
            Collection<PSObject> result = new Collection<PSObject>();
            foreach (string line in script.Split('\n'))
                if (line.Trim().Length > 0)
                    result.Add(new PSObject(line.TrimEnd('\r')));
            return result;
        }

        /// <summary>
        /// This Dispose does nothing; the real PowerShell class releases the pipeline and other
        /// resources it holds.
        /// </summary>
        public void Dispose()
        {
        }
    }
}

namespace System.Management.Automation.Runspaces
{
    public sealed class WSManConnectionInfo
    {
        public PSCredential Credential { get; set; }
        public string ComputerName { get; set; }
    }

    public static class RunspaceFactory
    {
        public static Runspace CreateRunspace(WSManConnectionInfo connectionInfo)
        {
            return new Runspace(connectionInfo);
        }
    }

    public sealed class Runspace : IDisposable
    {
        private readonly WSManConnectionInfo connection;

        internal Runspace(WSManConnectionInfo connectionInfo)
        {
            connection = connectionInfo;
        }

        internal bool IsOpen { get; private set; }

        public void Open()
        {
            string computer = (connection.ComputerName ?? "").Trim();
            if (!(computer.Equals("localhost", StringComparison.OrdinalIgnoreCase) || computer == "127.0.0.1"
                  || computer.Equals(Dns.GetHostName(), StringComparison.OrdinalIgnoreCase)))
                throw new PSRemotingTransportException("Connecting to remote server " + computer +
                    " failed: the WinRM client cannot reach the destination.");
            string wanted = connection.Credential == null ? "" : connection.Credential.UserName + ":" + connection.Credential.PlainPassword;
            foreach (string account in (Environment.GetEnvironmentVariable("PS_STANDIN_ACCOUNTS") ?? "").Split(';'))
                if (account.Length > 0 && account == wanted)
                {
                    IsOpen = true;
                    return;
                }
            throw new PSRemotingTransportException("Connecting to remote server " + computer +
                " failed: Access is denied.");
        }

        public void Dispose()
        {
            IsOpen = false;
        }
    }
}

namespace System.Management.Automation.Remoting
{
    public class PSRemotingTransportException : Exception
    {
        public PSRemotingTransportException(string message) : base(message)
        {
        }
    }
}
