/*
 * Downloads update archives stored in the database, extracts them, and then relaunches the
 * updater. Main takes the update id list, store number, register id, connection string and a JSON
 * table from its arguments. It repeats the download-and-extract pass until one pass succeeds or
 * the timer reaches 40 ticks. A successful run is recorded in the update tables. In every case a
 * result box is shown, and appAutomaticUpdate.exe is started with restart arguments before the
 * process exits.
 */
namespace appInterfaceSoftware
{
    using System;
    using System.Linq;
    using System.Windows.Forms;
    using System.Data.SqlClient;
    using GlobalClass;
    using System.Data;
    using System.Diagnostics;
    using Twins;
    using System.IO;

    static class Program
    {
        /// <summary>
        /// A WinForms timer raises Tick only while messages are pumped. With no Application.Run
        /// here, that happens only in Application.DoEvents at the end of each pass, so TimeOut
        /// advances between passes.
        /// </summary>
        static Timer tmr1 = new Timer();
        private  static  int TimeOut = 0;
        [STAThread]
        static void Main(string[] args)
        {


            // Fewer than five arguments ends the run before any database work.
            if (args == null || args.Count()<5) { Application.Exit(); return; }
            // Converted to a quoted SQL IN list that is concatenated into the select, update and
            // insert statements below.
            string UpdateStoreIDList =ToSqlInList(args[0]);
            string StoreNumber       =args[1];
            string RegisterID        =args[2];
            SqlConnection cnn=new SqlConnection(args[3]);
            DataTable Software       =clsProject.JSONToDataTable( args[4]);


            clsProject.status Status = clsProject.status.None;


            

            TimeOut = 0;
            tmr1.Interval = 1000;
            tmr1.Tick += new System.EventHandler(Tmr1_Tick);
            tmr1.Enabled = true;
            tmr1.Start();
            // Each pass starts from Status None. Only a pass in which some file extracts and none
            // fails ends the loop early.
            while (Status != clsProject.status.UpdatedNow && TimeOut < 40)
            {
            try
            {
                
                try{
                 // Any running appAutomaticUpdate process is killed before files are written, and
                 // errors while enumerating or killing are ignored.
                 Process[] processes = Process.GetProcessesByName("appAutomaticUpdate");
                 foreach(var process in processes)  process.Kill();
                  }catch{}
                string MessageError = "";
                Status = clsProject.status.None;
                
                DataTable dtFile = clsDataBase.FillDataTable(
                    @"SELECT UpdateAttachFileId, UpdateId, FileName, Extension, SourcePath, DestPath, FileData, SaveDate, SaveTime, UserId, HostName, UserName FROM            [FileRep].[TBL_UpdateAttachFile] WHERE        (UpdateId IN " + UpdateStoreIDList + ") ORDER BY UpdateAttachFileId DESC"
                    , cnn);

                // If the query returns no rows or fails, the pass is marked Error and the loop
                // tries again.
                if (dtFile == null || dtFile.Rows == null || dtFile.Rows.Count == 0)
                {
                    MessageError = "فایلی جهت به روزرسانی وجود ندارد";
                    Status = clsProject.status.Error;
                }
                for (int i = 0; dtFile != null && i < dtFile.Rows.Count; i++)
                {
                    try
                    {
                        // A DBNull FileData makes this cast throw, and the catch below turns that
                        // into Error. An empty array stops processing of the remaining rows.
                        byte[] FileData = (byte[])(dtFile.Rows[i]["FileData"]);
                        if (FileData == null || FileData.Length == 0)
                        {
                            MessageError = "فایلهای به روزرسانی ناقص پیوست شده اند.";
                            Status = clsProject.status.Error;
                            break;

                        }
                        // The archive is named from the server's Persian date and time with dashes
                        // in place of separators, giving yyyy-MM-dd HH-mm-ss.zip in the startup
                        // folder.
                        string FileUpdate = System.Windows.Forms.Application.StartupPath + "\\" + clsGlobal.GetDate(cnn).Replace("/", "-") + " " + clsGlobal.GetTime(cnn).Replace(":", "-") + ".zip";
                        using (FileStream fs = new FileStream(FileUpdate, FileMode.Create, FileAccess.Write))
                        {
                            fs.Write(FileData, 0, FileData.Length);
                            fs.Close();
                            string DestPath = dtFile.Rows[i]["DestPath"].ToString().ToUpper()
                                .Replace("$WINDIR", Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86)).Replace("$STARTUPPATH", System.Windows.Forms.Application.StartupPath);
                            if (clsProject.ExtractFile(fs.Name, DestPath, out MessageError,true))
                            {
                                // An Error from an earlier row in this pass is not overwritten. A
                                // later failure still replaces UpdatedNow with Error.
                                if(Status!= clsProject.status.Error) 
                                Status = clsProject.status.UpdatedNow;
                            }
                            else { File.Delete(FileUpdate); throw new Exception("دسترسی به پوشه " +DestPath + " وجود ندارد."); }
                        }
                        if (File.Exists(FileUpdate)) File.Delete(FileUpdate);
                    }
                    catch (Exception ex)
                    {
                        
                        Status = clsProject.status.Error;
                        MessageError = ex.Message;


                    }
                }
               

                if (Status == clsProject.status.UpdatedNow) MessageError = "عملیات بروزرسانی با موفقیت انجام شد";
               
            }
            catch (Exception ex)
            {
                Status = clsProject.status.Error;
                Twins.MessageBox.Show(ex.Message);
            }
            Application.DoEvents();
            }

            // Only after success are the store rows flagged and one register row inserted per
            // matching update, stamped with the server date and time. Quotes in RegisterID and
            // StoreNumber are doubled.
            if (Status==clsProject.status.UpdatedNow)
            {
                
                clsDataBase.ExecuteQuery(
       @"UPDATE [FileRep].[TBL_UpdateStore] SET  [Status] =1  where UpdateID IN " + UpdateStoreIDList + @"
            INSERT INTO [FileRep].[TBL_UpdateRegister] ([UpdateStoreID] ,[RegisterID] ,[Status] ,[MessageLog] ,[SaveDate] ,[SaveTime] ) 
            SELECT  UpdateStoreID ,N'" + RegisterID.Replace("'", "''") + "',1,N'Successful',N'" + clsGlobal.GetDate(cnn)
             + "',N'" + clsGlobal.GetTime(cnn) + "'  FROM  [FileRep].[TBL_UpdateStore]  WHERE StoreNumber='" +
               StoreNumber.Replace("'", "''") + "' AND [UpdateId] IN " + UpdateStoreIDList, cnn);
                Twins.MessageBox.Show("عملیات بروزرسانی با موفقیت انجام شد", "فروشگاه نمونه", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1);

                Status = clsProject.status.UpdatedNow;
            }
            else
            {
                Twins.MessageBox.Show("عملیات بروزرسانی ناموفق به پایان رسید", "فروشگاه نمونه", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1); 
                Status = clsProject.status.UpdatedNow;
            }

            // The runas verb asks the shell to start the updater elevated, with restart and this
            // program's name as arguments.
            ProcessStartInfo processInfo = new ProcessStartInfo(Application.StartupPath + "\\appAutomaticUpdate.exe");
            processInfo.Verb = "runas";
            processInfo.Arguments = "restart appInterfaceSoftware";
            Process.Start(processInfo);
            Application.Exit();

        }

        private  static void Tmr1_Tick(object sender, EventArgs e)
        {
            TimeOut++;
        }

        /// <summary>
        /// Builds an IN list of N-prefixed literals, so "(1, '2',3)" becomes "(N'1',N'2',N'3)".
        /// Outer parentheses, surrounding spaces and quotes are stripped, and inner quotes are
        /// doubled. A null or empty input gives "(NULL)", which matches no rows.
        /// </summary>
        private static string ToSqlInList(string idList)
        {
            string body = (idList ?? "").Trim();
            if (body.StartsWith("(") && body.EndsWith(")")) body = body.Substring(1, body.Length - 2);
            var items = body.Split(',')
                .Select(s => s.Trim().Trim('\'').Trim())
                .Where(s => s.Length > 0)
                .Select(s => "N'" + s.Replace("'", "''") + "'")
                .ToArray();
            return items.Length == 0 ? "(NULL)" : "(" + string.Join(",", items) + ")";
        }
    }
}
