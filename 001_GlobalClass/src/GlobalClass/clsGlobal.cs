/*
 * Provides helpers for server date and time in the Persian calendar and for binding DataTables to
 * WinForms controls. It also runs a shell command and sends fixed PowerShell scripts to a remote
 * host given by IP. The date and time helpers query the database through
 * clsDataBase.FillDataTable. The script methods pass their script to
 * PowerShellScript.ExecutePowerShell and append the returned objects to message.
 */
using System;
using System.Collections.ObjectModel;
using System.Windows.Forms;
using System.Data;
using System.Data.SqlClient;


using System.Globalization;
using System.Diagnostics;
using System.Management.Automation;

namespace GlobalClass
{
    public class clsGlobal
    {

        /// <summary>
        /// Reads the year, month and day from the database server's clock, not the local one. If
        /// the query fails, FillDataTable returns null and the dt.Rows access throws
        /// NullReferenceException.
        /// </summary>
        public static string GetDate(SqlConnection cnn)
        {
            DataTable dt = clsDataBase.FillDataTable("SELECT YEAR(Getdate()) ,MONTH(Getdate()),DAY(Getdate())", cnn);
            return GetPersianDate(new DateTime(Convert.ToInt32(dt.Rows[0][0]), Convert.ToInt32(dt.Rows[0][1]), Convert.ToInt32(dt.Rows[0][2])));//yyyy/MM/dd
        }
        public static string GetPersianDate(DateTime date)
        {
            PersianCalendar pc = new PersianCalendar();
            string Year, Month, Day;
            Year = pc.GetYear(date).ToString();
            Month = pc.GetMonth(date).ToString();
            Day = pc.GetDayOfMonth(date).ToString();
            // Pads month and day to two digits, so month 1 and day 12 give yyyy/01/12.
            return Year + "/" + (Month.Length == 1 ? "0" + Month : Month) + "/" + (Day.Length == 1 ? "0" + Day : Day);
        }

        public static string GetTime(SqlConnection cnn)
        {
            // Each part is padded in SQL. Hour 7 becomes '07'; for hour 17, the string '017' is
            // cut back to '17' by RIGHT(...,2).
            DataTable dt = clsDataBase.FillDataTable("SELECT RIGHT('0'+CAST(Datepart(HOUR ,Getdate()) AS NVARCHAR(3)),2) AS H,RIGHT('0'+CAST(Datepart(MINUTE  ,Getdate()) AS NVARCHAR(3)),2) AS M,RIGHT('0'+CAST(Datepart(SECOND  ,Getdate()) AS NVARCHAR(3)),2) AS S", cnn);
            return dt.Rows[0]["H"].ToString() + ":" + dt.Rows[0]["M"].ToString() + ":" + dt.Rows[0]["S"].ToString();

        }
        public static string GetPersianTime(DateTime date)
        {
            PersianCalendar pc = new PersianCalendar();
            string hh, mm, ss;
            hh = pc.GetHour(date).ToString();
            mm = pc.GetMinute(date).ToString();
            ss = pc.GetSecond(date).ToString();
            return (hh.Length == 1 ? "0" + hh : hh) + ":" + (mm.Length == 1 ? "0" + mm : mm) + ":" + (ss.Length == 1 ? "0" + ss : ss);
        }


        public static void FillCombo(ComboBox cbo, DataTable dt, string DisplayFieldName, string ValueFieldName)
        {
            if (dt == null) return;
            // Clears DataSource first so that the new member names are not checked against the
            // previous source.
            cbo.DataSource = null;

            // TrimStart drops the leading dot when the table has no name. An unnamed table gives
            // "Name" from ".Name", while a table named "T" gives "T.Name".
            cbo.DisplayMember = (dt.TableName + "." + DisplayFieldName).TrimStart('.');
            cbo.ValueMember = (dt.TableName + "." + ValueFieldName).TrimStart('.');
            cbo.DataSource = dt;
        }

        public static void FillListView(ListView lst, DataTable dt, string DisplayFieldName, string ValueFieldName)
        {
            if (dt == null) return;
            lst.Items.Clear();

            foreach (DataRow r in dt.Rows)
                lst.Items.Add(new ListViewItem(new string[]{r[DisplayFieldName].ToString(),r[ValueFieldName].ToString()}));
            // The ListView must already have at least one column, or Columns[0] throws.
            lst.Columns[0].Name = DisplayFieldName;
        }
        /// <summary>
        /// Exceptions from binding are swallowed, and a null table leaves the grid untouched.
        /// </summary>
        public static void FillDataGridView(DataGridView dgv, DataTable dt)
        { try {
             if (dt == null) return;
             dgv.DataSource =  dt;
            dgv.DataMember =  dt.TableName ;

                }
            catch (Exception) { }
        }
        public static string ExecuteCommand(string command)
        {
            Process p = new Process();
            p.StartInfo.FileName = "cmd.exe";

            p.StartInfo.RedirectStandardInput = true;
            p.StartInfo.RedirectStandardOutput = true;
            p.StartInfo.CreateNoWindow = true;
            p.StartInfo.UseShellExecute = false;
            p.Start();

            p.StandardInput.WriteLine(command);
            p.StandardInput.Flush();
            // Closing standard input makes cmd exit after running the command, which lets
            // ReadToEnd return. The output also includes cmd's banner and the echoed prompt.
            p.StandardInput.Close();
            using (p)
                return p.StandardOutput.ReadToEnd();
        }
        public static bool DateTime(string IP, ref string message, Account[] account = null)
        {
           
                // The script prints the time and queries a fixed time server over UDP port 123
                // with 2-second timeouts. It reads the transmit seconds from bytes 40 to 43,
                // reversed for BitConverter, and sets the clock to that count past the 1900 epoch.
                // It then forces a w32tm resync and prints the time again.
                const string commands = @" Get-Date
$NTPServer='172.31.0.2'
$NTPData    = New-Object byte[] 48
$NTPData[0] = 27
$Socket = New-Object Net.Sockets.Socket ( 'InterNetwork', 'Dgram', 'Udp' )
$Socket.SendTimeOut    = 2000
$Socket.ReceiveTimeOut = 2000
$Socket.Connect($NTPServer, 123)
$Null = $Socket.Send($NTPData)
$Null = $Socket.Receive($NTPData)
$Socket.Shutdown('Both')
$Socket.Close()
$Seconds = [BitConverter]::ToUInt32( $NTPData[43..40], 0)
Set-Date(( [datetime]'1/1/1900').AddSeconds( $Seconds).ToLocalTime())
W32tm /resync /force
Get-Date";

                Collection<PSObject> results = new Collection<PSObject>();
                
                // ExecutePowerShell sets message, and then each result's text is appended on its
                // own line. The returned flag is ExecutePowerShell's result, unchanged.
                bool rtn = PowerShellScript.ExecutePowerShell(ref results, out message, commands, IP, account);
                foreach (PSObject item in results)
                    message += (item)+ "\n";
                return rtn;

        }
        public static bool IPDnsSuffixCore(string IP, out string message, Account[] account = null)
        {
            message = "";

                // Prints the DNS suffix list and server addresses of interface Ethernet0, then
                // replaces the servers with two fixed ones in index order. It sets a single search
                // suffix and prints both values again for comparison.
                const string commands = @"
write ------Befor--------
$dnsSuffix = Get-DnsClientGlobalSetting
$dnsSuffix.SuffixSearchList
$IPSuffix= Get-DnsClientServerAddress -InterfaceAlias ""Ethernet0"" | Select-Object serverAddresses
$IPSuffix.serverAddresses
write ------Execute--------
netsh interface ip delete dnsservers ""Ethernet0"" all
netsh interface ip add dns name=""Ethernet0"" address=172.31.0.2  index=1
netsh interface ip add dns name=""Ethernet0"" address=172.31.0.4 index=2
Set-DnsClientGlobalSetting -SuffixSearchList @(""corp.example"")
write ------After--------
$dnsSuffix = Get-DnsClientGlobalSetting
$dnsSuffix.SuffixSearchList
$IPSuffix= Get-DnsClientServerAddress -InterfaceAlias ""Ethernet0"" | Select-Object serverAddresses
$IPSuffix.serverAddresses";

                Collection<PSObject> results = new Collection<PSObject>();
                bool rtn = PowerShellScript.ExecutePowerShell(ref results, out message, commands, IP, account);

                // Null and whitespace-only results are skipped, so message holds only visible
                // lines.
                foreach (PSObject item in results)
                    if (item != null && ((item.ToString().Trim().Length > 0)))
                    {
                        message += (item) + "\n";
                    }
                return rtn;
          

        }


   
     

    }
}
