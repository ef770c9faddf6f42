/*
 * Runs PowerShell scripts on remote computers over WS-Management, checks credentials and opens
 * Remote Desktop sessions. ExecutePowerShell and RemoteServer walk an ordered list of accounts,
 * falling back to a built-in list when none is given, and stop at the first that works;
 * GetDataPowerShell uses one administrator credential with at most one retry. Each call builds,
 * opens and disposes its own connection and runspace, so calls share no state. Failures come back
 * as false or null, a message string, or a message box.
 */
using System;
using System.Collections.ObjectModel;
using System.Diagnostics;
using System.Linq;
using System.Management.Automation;
using System.Management.Automation.Runspaces;
using System.Net;
using System.Windows.Forms;

namespace GlobalClass
{
    public class PowerShellScript
    {
        public static bool ExecutePowerShell(ref Collection<PSObject> Result, out string Message, string Script, string ComputerName, Account[] account = null)
        {
            // Accounts are tried first to last, so the order of this list sets which credential is
            // attempted first.
            if (account == null)
                account = new Account[] { new Account("administrator", "<ADMIN_PASSWORD>"), new Account("administrator", "<DEFAULT_PASSWORD>"), new Account(@"support", "<SUPPORT_PASSWORD>"), new Account(@"support", "<DEFAULT_PASSWORD>") };


            try
            {
                Runspace Runspace = null;

                // Each attempt builds a fresh connection; a failure before the last account is
                // swallowed, and only the last account's error message is returned.
                for (int i = 0; i < account.Count(); i++)
                {
                    try
                    {
                        WSManConnectionInfo Connection = new WSManConnectionInfo();

                        Connection.Credential = new PSCredential(account[i].UserName, new NetworkCredential(account[i].UserName, account[i].Password).SecurePassword);
                        Connection.ComputerName = ComputerName;
                        Runspace = RunspaceFactory.CreateRunspace(Connection);
                        Runspace.Open();
                        break;
                    }
                    catch (Exception ex)
                    {
                        if (i == account.Count() - 1)
                        {
                            Message = ex.Message;
                            return false;
                        }
                    }
                }
                // Disposing the runspace here closes the remote session once the script has run.
                using (Runspace)
                using (PowerShell PowerShellInstance = PowerShell.Create())
                {
                    PowerShellInstance.Runspace = Runspace;
                    // Because Result is passed by ref, the caller's collection is replaced by the
                    // script output.
                    Result = PowerShellInstance.AddScript(Script).Invoke();
                }

            }
            catch (Exception ex)
            {
                // Besides connection errors, failures thrown while invoking the script land here
                // and are also shown in a dialog.
                Message = ex.Message;
                MessageBox.Show(ex.Message, "Instal Server", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return false;
            }
            // Any non-null result, even an empty one, counts as success.
            if (Result != null && Result.Count >= 0)
            {
                Message = "";
                return true;
            }
            Message = "خطا";
            return false;
        }
        public static Collection<PSObject> GetDataPowerShell(string Script, string ComputerName, string Password = "<DEFAULT_PASSWORD>")
        {
            Collection<PSObject> Result = null;
            try
            {
                WSManConnectionInfo Connection = new WSManConnectionInfo();

                // The password sent is one of two literals, chosen by comparing Password with the
                // default literal; Password itself is never sent.
                Connection.Credential = new PSCredential("administrator", new NetworkCredential("administrator", Password == "<DEFAULT_PASSWORD>" ? "<ADMIN_PASSWORD>" : "<DEFAULT_PASSWORD>").SecurePassword);

                Connection.ComputerName = ComputerName;
                Runspace Runspace = RunspaceFactory.CreateRunspace(Connection);
                Runspace.Open();
                using (Runspace)
                using (PowerShell PowerShellInstance = PowerShell.Create())
                {
                    PowerShellInstance.AddScript(Script);
                    PowerShellInstance.Runspace = Runspace;
                    Result = PowerShellInstance.Invoke();

                }

            }
            catch (Exception ex)
            {
                // The retry passes a value that does not equal the default literal, so this
                // recursion happens at most once; any other exception falls through with Result
                // still null.
                if (Password == "<DEFAULT_PASSWORD>" && ex is System.Management.Automation.Remoting.PSRemotingTransportException)
                    return GetDataPowerShell(Script, ComputerName, "<ADMIN_PASSWORD>");
            }
            // An empty collection is reported as null, the same as a failure.
            if (Result != null && Result.Count > 0)
            {

                return Result;
            }
            else
            {
                return null;
            }
        }

        public static bool CheckUserPass(string ComputerName, string UserName, string Password)
        {
            try
            {
                WSManConnectionInfo Connection = new WSManConnectionInfo();
                Connection.Credential = new PSCredential(UserName, new NetworkCredential(UserName, Password).SecurePassword);
                Connection.ComputerName = ComputerName;
                // Opening the runspace is the whole test: success means the credential was
                // accepted, and the runspace is disposed right away.
                using (Runspace Runspace = RunspaceFactory.CreateRunspace(Connection))
                    Runspace.Open();
                return true;
            }

            catch
            {
                return false;
            }
        }

        public static bool RemoteServer(string Server, Account[] account = null)
        {
            if (account == null)
                account = new Account[] { new Account("administrator", "<ADMIN_PASSWORD>"), new Account("administrator", "<DEFAULT_PASSWORD>"), new Account(@"support", "<SUPPORT_PASSWORD>"), new Account(@"support", "<DEFAULT_PASSWORD>") };

            // The next account is tried only when starting cmdkey or mstsc throws; cmdkey's exit
            // code is not read, so the first account is normally the one stored.
            for (int i = 0; i < account.Count(); i++)
            {
                Process process;

                try
                {
                    process = new Process();

                    // cmdkey stores the credential under TERMSRV/<server> so that mstsc, started
                    // on the same Process object once cmdkey has finished, can use it.
                    process.StartInfo.FileName = Environment.ExpandEnvironmentVariables(@"%SystemRoot%\system32\cmdkey.exe");
                    process.StartInfo.Arguments = @"/generic:" + QuoteArgument("TERMSRV/" + Server) + " /user:" + QuoteArgument(account[i].UserName) + " /pass:" + QuoteArgument(account[i].Password);
                    process.Start();
                    // Waiting lets cmdkey finish storing the credential before mstsc starts and
                    // looks it up.
                    process.WaitForExit();
                    process.StartInfo.FileName = Environment.ExpandEnvironmentVariables(@"%SystemRoot%\system32\mstsc.exe");
                    process.StartInfo.Arguments = "/v " + QuoteArgument(Server);
                    process.Start();
                    return true;
                }
                catch (Exception ex)
                {

                    if (i == account.Count() - 1)
                    {
                        MessageBox.Show(ex.Message, "Instal Server", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        return false;
                    }
                    else
                        continue;
                }

            }
            return false;

        }

        /// <summary>
        /// Wraps a value in double quotes and escapes inner quotes, so a"b becomes "a\"b" and null
        /// becomes "".
        /// </summary>
        private static string QuoteArgument(string value)
        {
            return "\"" + (value ?? "").Replace("\"", "\\\"") + "\"";
        }
    }

}
