/*
 * Finds the update packages waiting in a SQL database for one store and one register, writes each
 * stored zip to disk, and then either extracts it to its target folder or starts a separate
 * executable with elevation when the package replaces the updater itself. clsStore holds the
 * store's identity and database settings. Its StoreNumber and DataBaseServerName setters run a
 * query or reconfigure the shared clsDataBase.cnnStore, so assigning them has side effects.
 * GetDataStore fills a clsStore from a local config file, and SetCheckConnection(clsStore) builds
 * and tests clsDataBase.cnnStore. UpdateSystem and CheckNewVersion read clsDataBase.cnnStore, so
 * it must be built before they run. The remaining helpers cover zipping, recursive copy, folder
 * ACLs, localized IO error text and a flat JSON round trip.
 */
using System;
using System.IO;
using System.Data;
using System.Linq;
using System.Text;
using System.Drawing;
using System.Threading;
using System.Diagnostics;
using System.Windows.Forms;
using System.Data.SqlClient;
using System.IO.Compression;
using System.Collections.Generic;
using System.Security.AccessControl;

namespace GlobalClass
{
    public class clsProject
    {
        /// <summary>
        /// Results that UpdateSystem returns. Updated means the database lists no pending update.
        /// UpdatedNow means at least one archive was extracted and none failed. Error means any
        /// failure. None means control was handed to the external updater or nothing was applied.
        /// </summary>
        public enum status : ushort
        {
            None = 0,
            Updated = 1,
            UpdatedNow = 2,
            Executing = 3,
            Error = 4
        }
        public enum ErrorType : ushort
        {
            None = 0,
            RetailChannelConfigurationUtilityNotExist = 1,
            RetailChannelConfigurationUtilityNotConfig = 2
        }
        /// <summary>
        /// Reads the file's version resource and shows its company name, file version, comments and
        /// original file name in a message box, then returns true without comparing anything.
        /// </summary>
        public static bool CheckVersion(FileInfo file)
        {
            FileVersionInfo FileVersion = FileVersionInfo.GetVersionInfo(file.FullName);
            Twins.MessageBox.Show(FileVersion.CompanyName + "\n" + FileVersion.FileVersion + "\n" + FileVersion.Comments + "\n" + FileVersion.OriginalFilename);
            return true;
        }

        public void SaveLog()
        {
        }

        public void OpenApplication()
        {
        }

        /// <summary>
        /// Zips a whole directory into a new archive at zipFile. CreateFromDirectory throws if
        /// zipFile already exists. On any failure, whatever file sits at zipFile, including a file
        /// that existed before the call, is deleted, and msg gets GetMessage's localized text.
        /// </summary>
        public static bool CompressFile(string sourcePath, string zipFile, out string msg)
        {
            msg = "";
            try
            {
                ZipFile.CreateFromDirectory(sourcePath, zipFile);
                return true;
            }
            catch (Exception ex)
            {
                msg = clsProject.GetMessage(ex);
                if (File.Exists(zipFile))
                    File.Delete(zipFile);
                return false;
            }
        }

        /// <summary>
        /// Extracts every entry under extractPath and creates folders as needed, then deletes the
        /// archive. The first entry that fails makes it return false with msg set. When OverWrite
        /// is false, an error whose message contains "already exists" only skips that entry.
        /// </summary>
        public static bool ExtractFile(string zipFile, string extractPath, out string msg, bool OverWrite = false)
        {
            msg = "";
            try
            {
                using (ZipArchive zip = ZipFile.OpenRead(zipFile))
                {
                    // The base path is the full path with a trailing separator, and an empty
                    // extractPath means the current directory. For example, "C:\Upd" becomes
                    // "C:\Upd\".
                    string basePath = Path.GetFullPath(string.IsNullOrEmpty(extractPath) ? "." : extractPath);
                    if (!basePath.EndsWith(Path.DirectorySeparatorChar.ToString()))
                        basePath += Path.DirectorySeparatorChar;
                    foreach (ZipArchiveEntry entry in zip.Entries)
                    {
                        try
                        {
                            // The entry's path is resolved and must start with basePath. An entry
                            // "..\x.dll" under base "C:\Upd\" resolves to "C:\x.dll", and
                            // "C:\x.dll\" does not start with "C:\Upd\", so an IOException is
                            // thrown. The catch below turns it into a false result. The separator
                            // appended to destFile lets an entry that resolves to the folder
                            // itself still pass.
                            string destFile = Path.GetFullPath(Path.Combine(extractPath, entry.FullName));
                            if (!(destFile + Path.DirectorySeparatorChar).StartsWith(basePath, StringComparison.OrdinalIgnoreCase))
                                throw new IOException("Entry " + entry.FullName + " is outside the target folder.");
                            string destdir = (new FileInfo(destFile)).DirectoryName;
                            if (!Directory.Exists(extractPath))
                                Directory.CreateDirectory(extractPath);
                            if (!Directory.Exists(destdir))
                                Directory.CreateDirectory(destdir);
                            // An entry with a blank Name is a folder entry, meaning its FullName
                            // ends in a slash. Its directory was already created above, so no file
                            // is written.
                            if (entry.Name.Trim().Length == 0)
                            {
                                continue;
                            }
                            entry.ExtractToFile(destFile, OverWrite);
                        }
                        catch (Exception ex1)
                        {
                            // With OverWrite false, an error whose message contains "already
                            // exists" skips only this entry and the loop continues. Any other
                            // error ends extraction and returns its message.
                            if (!OverWrite && ex1.Message.ToUpper().Contains("ALREADY EXISTS"))
                            {
                            }
                            else
                            {
                                msg = ex1.Message;
                                return false;
                            }
                        }
                    }
                    // Disposing here releases the archive's file handle before File.Delete runs.
                    // The second Dispose at the end of the using block is harmless.
                    zip.Dispose();
                    // The archive is deleted only after every entry was extracted or skipped.
                    // Every early return leaves the archive file in place.
                    File.Delete(zipFile);
                }

                return true;
            }
            catch (Exception ex)
            {
                // This outer catch covers opening and deleting the archive. If that failure is an
                // "already exists" error and OverWrite is false, it is reported as success with
                // msg set to "ALREADY EXISTS".
                if (!OverWrite && ex.Message.ToUpper().Contains("ALREADY EXISTS"))
                {
                    msg = "ALREADY EXISTS";
                    return true;
                }
                else
                {
                    msg = ex.Message;
                    return false;
                }
            }
        }

        /// <summary>
        /// Returns true when any entry's full path ends with any of the given names, compared
        /// without regard to case. For example, "bin/GlobalClass.dll" matches "GlobalClass.dll",
        /// and so does "OldGlobalClass.dll". Passing no names returns false. The archive is opened
        /// read-only and closed before the method returns.
        /// </summary>
        public static bool ZipHasFile(string zipFullPath, params string[] fileFullName)
        {
            using (ZipArchive zip = ZipFile.OpenRead(zipFullPath))
            {
                foreach (ZipArchiveEntry entry in zip.Entries)
                {
                    foreach (string Name in fileFullName)
                    {
                        if (entry.FullName.EndsWith(Name, StringComparison.OrdinalIgnoreCase))
                        {
                            return true;
                        }
                    }
                }
            }
            return false;
        }
        /// <summary>
        /// Copies the directory tree from Source to Dest. On failure it shows a localized message
        /// box and returns false, so callers get no exception details. Files copied before the
        /// failure stay in place.
        /// </summary>
        public static bool CopyFile(string Source, string Dest, bool OverWrite)
        {
            try
            {
                CopyFilesRecursively(new DirectoryInfo(Source), new DirectoryInfo(Dest), OverWrite);
                return true;
            }
            catch (Exception ex)
            {
                Twins.MessageBox.Show(clsProject.GetMessage(ex), "فروشگاه نمونه", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1);
                return false;
            }
        }

        /// <summary>
        /// Recurses into each subfolder first, creating it under target (CreateSubdirectory also
        /// returns an existing folder), and then copies this folder's files. With OverWrite false,
        /// an existing target file throws IOException, which ends the whole copy through CopyFile's
        /// catch.
        /// </summary>
        private static void CopyFilesRecursively(DirectoryInfo source, DirectoryInfo target, bool OverWrite)
        {
            foreach (DirectoryInfo dir in source.GetDirectories())
                CopyFilesRecursively(dir, target.CreateSubdirectory(dir.Name), OverWrite);
            foreach (FileInfo file in source.GetFiles())
                file.CopyTo(Path.Combine(target.FullName, file.Name), OverWrite);
        }

        /// <summary>
        /// Maps a few IO HResults to Persian user messages. Any other exception returns ex.Message
        /// unchanged.
        /// </summary>
        public static string GetMessage(Exception ex)
        {
            switch (ex.HResult)
            {
                case -2147024816://file exists
                    {
                        // When the message holds exactly one quoted path, the split gives three
                        // parts with the path at index 1. For example, "The file 'C:\a.txt'
                        // already exists." yields "C:\a.txt". A path that contains an apostrophe
                        // gives more parts, and the raw message is returned.
                        string[] items = ex.Message.Split('\'');
                        if (items.Count() == 3)
                            return "فایل" + items[1] + "وجود دارد.";
                        else
                            return ex.Message;
                    }
                case -2147024894://file not found
                    {
                        string[] items = ex.Message.Split('\'');
                        if (items.Count() == 3)
                            return "فایل" + items[1] + "وجود ندارد، لطفا مسیر فایل بررسی شود.";
                        else
                            return ex.Message;
                    }
                case -2147024893:// path not found
                    {
                        string[] items = ex.Message.Split('\'');
                        if (items.Count() == 3)
                            return "بخشی از مسیر پیدا نشد.\n" + items[1];
                        else
                            return ex.Message;
                    }
                case -2147024829:// share
                    {
                        return "نام شبکه یافت نمی شود.";
                    }
                case -2146233067:// path format
                    {
                        return "فرمت مسیر داده شده نادرست است.";
                    }
                default:
                    return ex.Message;
            }
        }

        public FileInfo[] GetNewFiles()
        {

            return null;
        }

        public void ShowFileList(FileInfo[] files)
        {

        }

        /// <summary>
        /// Walks ServerPath recursively and pairs each server file with the same relative path
        /// under StorePath. The StorePath.CreateSubdirectory calls create any missing folders, so
        /// listing also builds the server's folder structure under StorePath. Subfolder files are
        /// added before the files of the current folder.
        /// </summary>
        public static List<clsFileStoreServer> GetFiles(DirectoryInfo ServerPath, DirectoryInfo StorePath)
        {
            List<clsFileStoreServer> Files = new List<clsFileStoreServer>();
            foreach (DirectoryInfo directory in ServerPath.GetDirectories())
                Files.AddRange(GetFiles(
                                        ServerPath.CreateSubdirectory(directory.Name),
                                        StorePath.CreateSubdirectory(directory.Name)));

            foreach (FileInfo file in ServerPath.GetFiles())
            {
                Files.Add(new clsFileStoreServer(file.FullName, Path.Combine(StorePath.FullName, file.Name)));
            }

            return Files;
        }

        /// <summary>
        /// Builds a Details ListView with one row per file pair. Each row shows the store file's
        /// name, extension, company and comments, plus the version and write time of both sides. A
        /// row is pink when Change is true and green otherwise. Columns are sized to their content
        /// after filling. It carries the same folder-creating side effect as GetFiles.
        /// </summary>
        public static ListView ShowList(string ServerPath, string StorePath)
        {
            List<clsFileStoreServer> Files = GetFiles(new DirectoryInfo(ServerPath), new DirectoryInfo(StorePath));
            ListView lv = new ListView();
            lv.View = View.Details;
            lv.Columns.Add("نام فایل");
            lv.Columns.Add("پسوند");
            lv.Columns.Add("نسخه(فروشگاه)");
            lv.Columns.Add("نسخه(سرور)");
            lv.Columns.Add("تاریخ(فروشگاه)");
            lv.Columns.Add("تاریخ(سرور)");
            lv.Columns.Add("شرکت");
            lv.Columns.Add("شرح");
            foreach (clsFileStoreServer files in Files)
            {
                ListViewItem item = new ListViewItem(files.StoreFullName.Name);
                item.SubItems.Add(files.StoreFullName.Extension);
                item.SubItems.Add(files.StoreFullName.FileVersion);
                item.SubItems.Add(files.ServerFullName.FileVersion);
                item.SubItems.Add(files.StoreFullName.LastWriteTime.ToString());
                item.SubItems.Add(files.ServerFullName.LastWriteTime.ToString());
                item.SubItems.Add(files.StoreFullName.CompanyName);
                item.SubItems.Add(files.StoreFullName.Comments);
                item.BackColor = files.Change ? Color.FromArgb(255, 180, 225) : Color.FromArgb(175, 255, 175);
                lv.Items.Add(item);
            }
            foreach (ColumnHeader item in lv.Columns)
            {
                item.AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent);
            }
            return lv;
        }

        /// <summary>
        /// Single quotes are doubled before being embedded in SQL literals, so O'Neil becomes
        /// O''Neil. The query returns the active update headers assigned to this store, ordered by
        /// header ID. Each row carries the store's status (0 when null) and a StatusRegister that
        /// is 1 when this register has a status-1 record for that assignment, and null otherwise.
        /// </summary>
        public static DataTable CheckNewVersion(clsStore Store)
        {
            string registerId = (Store.RegisterId ?? "").Replace("'", "''");
            string storeNumber = (Store.StoreNumber ?? "").Replace("'", "''");
            return clsDataBase.FillDataTable(@"SELECT        FileRep.TBL_UpdateHeader.UpdateHeaderID, FileRep.TBL_UpdateHeader.VersionNumber, FileRep.TBL_UpdateHeader.VersionDate, FileRep.TBL_UpdateHeader.Active, ISNULL(FileRep.TBL_UpdateStore.Status, 0) AS Status, 
                         FileRep.TBL_UpdateStore.StoreNumber, TBL_UpdateRegister.Status AS StatusRegister
FROM            FileRep.TBL_UpdateHeader INNER JOIN
                         FileRep.TBL_UpdateStore ON FileRep.TBL_UpdateHeader.UpdateHeaderID = FileRep.TBL_UpdateStore.UpdateID LEFT OUTER JOIN
                             (SELECT        UpdateStoreID, Status
                              FROM            FileRep.TBL_UpdateRegister AS TBL_UpdateRegister_1
                              WHERE        (RegisterID = N'" + registerId + @"')  AND (Status = 1) 
                              GROUP BY UpdateStoreID, Status ) AS TBL_UpdateRegister ON FileRep.TBL_UpdateStore.UpdateStoreID = TBL_UpdateRegister.UpdateStoreID
WHERE        ([FileRep].[TBL_UpdateHeader].UpdateHeaderID IN (SELECT        TBL_Update_1.UpdateHeaderID FROM            [FileRep].[TBL_UpdateStore] AS TBL_UpdateStore_1 INNER JOIN [FileRep].[TBL_UpdateHeader] AS TBL_Update_1 ON TBL_UpdateStore_1.UpdateId = TBL_Update_1.UpdateHeaderID WHERE        (TBL_Update_1.Active = 1)  AND (TBL_UpdateStore_1.StoreNumber =  '" + storeNumber + @"'))) AND ([FileRep].[TBL_UpdateHeader].Active =1)  AND ([FileRep].[TBL_UpdateStore].StoreNumber = '" + storeNumber + @"')  ORDER BY UpdateHeaderID", clsDataBase.cnnStore.cnn);
        }

        /// <summary>
        /// Copies every explicit and inherited access rule of Source onto Destination. It makes one
        /// PermissionSet call per rule, so Destination's ACL is read and written once for each
        /// rule.
        /// </summary>
        private void PermissionGet(DirectoryInfo Source, DirectoryInfo Destination)
        {
            DirectorySecurity ds = Source.GetAccessControl();
            foreach (FileSystemAccessRule fsar in ds.GetAccessRules(true, true, typeof(System.Security.Principal.NTAccount)))
            {
                string Username = fsar.IdentityReference.Value;
                PermissionSet(Username, fsar.FileSystemRights, fsar.AccessControlType, Destination);
            }
        }

        public static void PermissionSet(string Username, FileSystemRights Permission, AccessControlType Access, DirectoryInfo Destination)
        {
            DirectorySecurity ds = Destination.GetAccessControl();
            // The three-argument FileSystemAccessRule constructor sets no inheritance flags, so
            // each added rule applies to the folder itself and not to its children.
            ds.AddAccessRule(new FileSystemAccessRule(Username, Permission, Access));
            Destination.SetAccessControl(ds);
        }

        protected string GetLoggedInUsername()
        {
            // Uses the web request's user when an HttpContext exists, and otherwise the account
            // running the process.
            return System.Web.HttpContext.Current?.User.Identity.Name ?? System.Environment.UserName;
        }
        /// <summary>
        /// Applies pending updates for one store and register. Pending header IDs become an IN
        /// list, and the attachments of those headers are loaded. Each archive is then either
        /// extracted or, when it replaces the updater, triggers a hand-off to
        /// appInterfaceSoftware.exe. UpdateIds returns the list in the form "(3,7,12)".
        /// </summary>
        public static status UpdateSystem(clsStore store, out string Message, out string UpdateIds, bool OverWrite = false)
        {
            // Ret collects the outcome across all archives. Once it is Error, a later success
            // cannot reset it (see the check before setting UpdatedNow).
            status Ret = status.None;
            string ErrorMessage = "";
            UpdateIds = "";
            try
            {
                DataTable NewVersions = CheckNewVersion(store);
                if (NewVersions == null || NewVersions.Rows == null || NewVersions.Rows.Count == 0)
                {
                    Message = "قبلا سیستم بروزرسانی شده است";
                    return status.Updated;
                }
                // For headers 3, 7 and 12 this builds "3,7,12,", and the trailing comma is then
                // removed below.
                for (int i = 0; i < NewVersions.Rows.Count; i++)
                {
                    UpdateIds += NewVersions.Rows[i]["UpdateHeaderID"].ToString() + ",";
                }
                // The result, for example "(3,7,12)", is used directly as a SQL IN list and is
                // also passed to the external program.
                UpdateIds = "(" + UpdateIds.Remove(UpdateIds.Length - 1) + ")";
                // Loads the attachment blobs of those updates for this store, newest attachment
                // first. UpdatedRegisterID is the highest status-1 record of this register for the
                // assignment, and it is null when this register has not recorded the update.
                DataTable UpdateInfo = clsDataBase.FillDataTable(@"SELECT        FileRep.TBL_UpdateAttachFile.UpdateAttachFileID, FileRep.TBL_UpdateAttachFile.UpdateID, FileRep.TBL_UpdateAttachFile.FileName, FileRep.TBL_UpdateAttachFile.Extension, FileRep.TBL_UpdateAttachFile.SourcePath, 
                         FileRep.TBL_UpdateAttachFile.DestPath, FileRep.TBL_UpdateAttachFile.FileData, FileRep.TBL_UpdateAttachFile.SaveDate, FileRep.TBL_UpdateAttachFile.SaveTime, FileRep.TBL_UpdateAttachFile.UserId, 
                         FileRep.TBL_UpdateAttachFile.Hostname, FileRep.TBL_UpdateAttachFile.Username, FileRep.TBL_UpdateStore.StoreNumber, TUpdateRegister.UpdatedRegisterID
FROM            FileRep.TBL_UpdateStore INNER JOIN
                         FileRep.TBL_UpdateAttachFile ON FileRep.TBL_UpdateStore.UpdateID = FileRep.TBL_UpdateAttachFile.UpdateID LEFT OUTER JOIN
                             (SELECT MAX(UpdatedRegisterID) AS UpdatedRegisterID, UpdateStoreID
                                FROM            FileRep.TBL_UpdateRegister
                                WHERE        (Status = 1) AND (RegisterID = '" + (store.RegisterId ?? "").Replace("'", "''") + @"')
                                GROUP BY UpdateStoreID) AS TUpdateRegister ON FileRep.TBL_UpdateStore.UpdateStoreID = TUpdateRegister.UpdateStoreID
WHERE        (FileRep.TBL_UpdateAttachFile.UpdateID IN " + UpdateIds + @") AND (FileRep.TBL_UpdateStore.StoreNumber = '" + (store.StoreNumber ?? "").Replace("'", "''")
            + @"') ORDER BY UpdateAttachFileID DESC", clsDataBase.cnnStore.cnn);
                // Pending headers that have no attachments count as an error.
                if (UpdateInfo == null || UpdateInfo.Rows == null || UpdateInfo.Rows.Count == 0)
                {
                    Message = "فایلی جهت به روزرسانی وجود ندارد";
                    return status.Error;
                }
                for (int i = 0; i < UpdateInfo.Rows.Count; i++)
                {
                    // The temporary archive is named from the database server's date and time,
                    // with slashes and colons replaced so the text is a valid file name. It is
                    // placed in the application folder and deleted before the next row reuses a
                    // name.
                    string FileUpdate = Application.StartupPath + "\\" + clsGlobal.GetDate(clsDataBase.cnnStore.cnn).Replace("/", "-") + " " + clsGlobal.GetTime(clsDataBase.cnnStore.cnn).Replace(":", "-") + ".zip";
                    try
                    {
                        // Casting a DBNull blob throws, and the inner catch handles it. An empty
                        // blob returns Error at once and abandons the remaining rows.
                        Byte[] FileData = (byte[])UpdateInfo.Rows[i]["FileData"];
                        if (FileData == null || FileData.Length == 0)
                        {
                            Message = "فایلهای به روزرسانی ناقص پیوست شده اند.";
                            return status.Error;
                        }
                        using (FileStream fs = new FileStream(FileUpdate, FileMode.Create, FileAccess.Write))
                        {
                            fs.Write(FileData, 0, FileData.Length);
                            // The stream is closed before ZipHasFile and ExtractFile reopen the
                            // file by name. fs.Name stays readable after the close.
                            fs.Close();
                            // The path is uppercased first, so the $WINDIR and $STARTUPPATH tokens
                            // match in any case. $WINDIR becomes the Program Files (x86) folder
                            // and $STARTUPPATH the application folder. For example,
                            // "$startuppath\Plugins" becomes the startup path followed by
                            // "\PLUGINS".
                            string dest = UpdateInfo.Rows[i]["DestPath"].ToString().ToUpper().Replace("$WINDIR", Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86)).Replace("$STARTUPPATH", Application.StartupPath);
                            // An archive holding appAutomaticUpdate.exe or GlobalClass.dll
                            // replaces files of the running program, so it is not extracted here.
                            if (clsProject.ZipHasFile(fs.Name, new string[2] { "appAutomaticUpdate.exe", "GlobalClass.dll" }))
                            {
                                // The hand-off happens only when this register has no applied
                                // record. Otherwise the archive is neither extracted nor reported,
                                // and it is deleted below.
                                if (UpdateInfo.Rows[i]["UpdatedRegisterID"] == null || UpdateInfo.Rows[i]["UpdatedRegisterID"].ToString().Trim().Length == 0)
                                {
                                    if (File.Exists(FileUpdate))
                                        File.Delete(FileUpdate);

                                    System.Diagnostics.ProcessStartInfo startInfo = new System.Diagnostics.ProcessStartInfo(Application.StartupPath + "\\appInterfaceSoftware.exe");
                                    string conString = clsDataBase.cnnStore.cnn.ConnectionString;
                                    startInfo.Verb = "runas";
                                    // Five quoted arguments are passed: the update ID list, the
                                    // store number, the register ID, the connection string, and
                                    // NewVersions as JSON. Double quotes in the JSON are
                                    // backslash-escaped so it stays one argument. The "runas" verb
                                    // requests elevation.
                                    startInfo.Arguments = "\"" + UpdateIds + "\" \"" + store.StoreNumber + "\" \"" + store.RegisterId + "\" \"" + conString + "\" \"" + DataTableToJSONWithStringBuilder(NewVersions).Replace("\"", "\\\"") + "\"";
                                    System.Diagnostics.Process.Start(startInfo);
                                    // Exit asks the message loops to close, but this method still
                                    // returns None. Archives later in the list are not processed.
                                    Application.Exit();
                                    Message = "به روز رسانی برنامه جاری";
                                    return status.None;
                                }
                            }
                            else if (clsProject.ExtractFile(fs.Name, dest, out Message, OverWrite))
                            {
                                Message = "عملیات بروزرسانی با موفقیت انجام شد";
                                if (Ret != status.Error)
                                    Ret = status.UpdatedNow;
                            }
                            else
                            {
                                Ret = status.Error;
                                // The failure becomes an exception so the inner catch records it.
                                // The text shows the destination with only $WINDIR replaced,
                                // followed by ExtractFile's message.
                                throw new Exception("دسترسی به پوشه " + UpdateInfo.Rows[i]["DestPath"].ToString().ToUpper().Replace("$WINDIR", Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86)) + " وجود ندارد." + "\n" + Message);
                            }
                        }
                        if (File.Exists(FileUpdate))
                            File.Delete(FileUpdate);
                    }
                    catch (Exception ex)
                    {
                        // A failure of one archive is recorded and the loop moves on to the next.
                        // ErrorMessage keeps only the most recent error text.
                        if (File.Exists(FileUpdate))
                            File.Delete(FileUpdate);
                        Ret = status.Error;
                        Message = ex.Message;
                        ErrorMessage = ex.Message;
                    }
                }
                // The final result is Error with the last error text, or UpdatedNow with the
                // success text.
                if (Ret == status.Error)
                {
                    Message = ErrorMessage;
                    return status.Error;
                }
                if (Ret == status.UpdatedNow)
                {
                    Message = "عملیات بروزرسانی با موفقیت انجام شد";
                    return status.UpdatedNow;
                }
            }
            catch (Exception ex)
            {
                Message = ex.Message;
                return status.Error;
            }
            // This is reached when every archive was an updater package already recorded for this
            // register, so nothing was applied.
            Message = "";
            return status.None;
        }
        /// <summary>
        /// Writes the rows as a JSON array of flat objects, with every value written as quoted
        /// ToString text. For example, one row with UpdateHeaderID 5 and Active true gives
        /// [{"UpdateHeaderID":"5","Active":"True"}]. An empty table gives an empty string, not
        /// "[]". Column names and values are written as they are.
        /// </summary>
        public static string DataTableToJSONWithStringBuilder(System.Data.DataTable table)
        {
            var JSONString = new System.Text.StringBuilder();
            if (table.Rows.Count > 0)
            {
                JSONString.Append("[");
                for (int i = 0; i < table.Rows.Count; i++)
                {
                    JSONString.Append("{");
                    for (int j = 0; j < table.Columns.Count; j++)
                    {
                        if (j < table.Columns.Count - 1)
                        {
                            JSONString.Append("\"" + table.Columns[j].ColumnName.ToString() + "\":" + "\"" + table.Rows[i][j].ToString() + "\",");
                        }
                        else if (j == table.Columns.Count - 1)
                        {
                            JSONString.Append("\"" + table.Columns[j].ColumnName.ToString() + "\":" + "\"" + table.Rows[i][j].ToString() + "\"");
                        }
                    }
                    if (i == table.Rows.Count - 1)
                    {
                        JSONString.Append("}");
                    }
                    else
                    {
                        JSONString.Append("},");
                    }
                }
                JSONString.Append("]");
            }
            return JSONString.ToString();
        }

        /// <summary>
        /// Parses the flat format that DataTableToJSONWithStringBuilder produces into a table of
        /// string columns. Only the first colon of a pair separates name from value, so "10:30"
        /// survives intact. A value containing a comma is cut, and the piece without a colon is
        /// ignored.
        /// </summary>
        public static DataTable JSONToDataTable(string JSONData)
        {
            DataTable table = new DataTable();
            // All brackets are removed, then the text is split between records. For example,
            // [{"a":"1"},{"a":"2"}] gives {"a":"1" and "a":"2"}, and the remaining braces are
            // removed later.
            string[] itemData = System.Text.RegularExpressions.Regex.Split(JSONData.Replace("[", "").Replace("]", ""), "},{");
            List<string> columns = new List<string>();
            foreach (string itemString in itemData)
            {
                string[] items = System.Text.RegularExpressions.Regex.Split(itemString.Replace("{", "").Replace("}", ""), ",");
                foreach (string itemPair in items)
                {
                    try
                    {
                        int propNameStopIndex = itemPair.IndexOf(":");
                        string propertyName = itemPair.Substring(0, propNameStopIndex).Replace("\"", "").Trim();
                        if (!columns.Contains(propertyName))
                        {
                            columns.Add(propertyName);
                        }
                    }
                    catch
                    {
                        // A pair in the first record without a colon makes Substring throw, which
                        // is reported with that fragment.
                        throw new Exception(string.Format("Error Parsing Column Name : {0}", itemPair));
                    }
                }
                // Columns are taken from the first record only. A key that appears only in later
                // records makes the row assignment throw, and that pair is silently dropped.
                break;
            }
            foreach (string columnName in columns)
            {
                table.Columns.Add(columnName);
            }
            foreach (string itemString in itemData)
            {
                string[] items = System.Text.RegularExpressions.Regex.Split(itemString.Replace("{", "").Replace("}", ""), ",");
                DataRow row = table.NewRow();
                foreach (string itemPair in items)
                {
                    try
                    {
                        int propNameStopIndex = itemPair.IndexOf(":");
                        string propertyName = itemPair.Substring(0, propNameStopIndex).Replace("\"", "").Trim();
                        string value = itemPair.Substring(propNameStopIndex + 1).Replace("\"", "").Trim();
                        row[propertyName] = value;
                    }
                    catch
                    {
                    }
                }
                table.Rows.Add(row);
            }
            return table;
        }

        /// <summary>
        /// Builds the shared clsDataBase.cnnServer5 from the HeadOfficeServer app setting, or from
        /// the built-in server name when the setting is absent, then tests it with an open and
        /// close. If construction fails, cnnServer5 keeps its previous value. If the test fails,
        /// the new but unreachable connection stays assigned. Both failures show a message box and
        /// return false.
        /// </summary>
        public static bool SetCheckConnection()
        {
            try
            {
                clsDataBase.cnnServer5 = new clsConnection(true, System.Configuration.ConfigurationManager.AppSettings["HeadOfficeServer"] ?? "172.31.64.5\\Node", "DynamicsAX", "", "");
            }
            catch
            {
                Twins.MessageBox.Show("تنظیمات شبکه انجام نشده است پس از اجرای نرم افزار تنظیمات شبکه را انجام و مجددا نرم افزار را اجرا نمائید", "فروشگاه نمونه", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1);
                return false;
            }
            try
            {
                // The connection is opened only when it is not already open, and Close always
                // runs, so the connection ends up closed even if it was open before.
                if (clsDataBase.cnnServer5.cnn.State != ConnectionState.Open)
                    clsDataBase.cnnServer5.cnn.Open();
                clsDataBase.cnnServer5.cnn.Close();
            }
            catch
            {
                Twins.MessageBox.Show("ارتباط با سرور ستاد قطع شده است، لطفا ارتباط با سرور ستاد و سرویس های SQL آن بررسی شود.", "فروشگاه نمونه", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1);
                return false;
            }
            return true;
        }

        /// <summary>
        /// Builds and tests clsDataBase.cnnStore for the given store. A server name containing the
        /// specific host text uses the true flag, database DBA and empty credentials. Any other
        /// name uses the false flag with the store's database name, user and password. Each failure
        /// shows a message and calls Application.Exit before returning false.
        /// </summary>
        public static bool SetCheckConnection(clsStore MyStore)
        {
            try
            {
                if (MyStore.DataBaseServerName.ToUpper().Trim().Contains("SQLHOST.EXAMPLE\\NODE"))
                    clsDataBase.cnnStore = new clsConnection(true, MyStore.DataBaseServerName, "DBA", "", "");
                else
                    clsDataBase.cnnStore = new clsConnection(false, MyStore.DataBaseServerName, MyStore.DataBaseName, MyStore.DataBaseUserId, MyStore.DataBasePassword);
            }
            catch
            {
                Twins.MessageBox.Show("تنظیمات شبکه انجام نشده است پس از اجرای نرم افزار تنظیمات شبکه را انجام و مجددا نرم افزار را اجرا نمائید", "فروشگاه نمونه", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1);
                Application.Exit();
                return false;
            }
            try
            {
                if (clsDataBase.cnnStore.cnn.State != ConnectionState.Open)
                    clsDataBase.cnnStore.cnn.Open();
                clsDataBase.cnnStore.cnn.Close();
            }
            catch
            {
                Twins.MessageBox.Show("ارتباط با سرور بانک اطلاعاتی فروشگاه قطع شده است، لطفا سرویس های SQL آن بررسی شود.", "فروشگاه نمونه", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1);
                Application.Exit();
                return false;
            }
            return true;
        }

        /// <summary>
        /// Reads the retail utility config file under Program Files (x86) and scans every "add"
        /// element (name compared without regard to case) for three keys. A missing file returns
        /// false with its path in Message.
        /// </summary>
        public static bool GetDataStore(clsStore MyStore, out string Message)
        {
            Message = "";
            string FileName = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86) + "\\Microsoft Dynamics AX\\60\\Retail Database Utility\\RetailDatabaseUtility.exe.Config";
            if (!File.Exists(FileName))
            {
                Message = "فایل " + FileName + " وجود ندارد";
                return false;
            }
            System.Xml.XmlReader reader = System.Xml.XmlReader.Create(FileName);
            using (reader)
            while (reader.Read())
                if (reader.Name.ToUpper() == "ADD" && reader.HasAttributes)
                {
                    // Assignment order follows the element order in the file. The StoreNumber
                    // setter queries with the server name set so far, and the DataBaseServerName
                    // setter reconfigures clsDataBase.cnnStore using the current StoreNumber.
                    if (reader.GetAttribute("key") == "StoreID")
                        MyStore.StoreNumber = reader.GetAttribute("value");
                    if (reader.GetAttribute("key") == "StoreServerName")
                        MyStore.DataBaseServerName = reader.GetAttribute("value").ToUpper();
                    if (reader.GetAttribute("key") == "TerminalID")
                        MyStore.RegisterId = reader.GetAttribute("value");
                }
            reader.Close();
            // A key missing from the file leaves its empty default, which fails this check.
            if (MyStore.StoreNumber == "" || MyStore.DataBaseServerName == "" || MyStore.RegisterId == "")
            {
                Message = "تنظیمات  Retail Channel Configuration Utility درست انجام نشده";
                return false;

            }
            // The POS executable path is set only after every required key was found.
            MyStore.ExecutePath = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86) + "\\Microsoft Dynamics AX\\60\\Retail POS\\POS.exe";
            return true;
        }
    }
    /// <summary>
    /// Store identity and database settings. StoreNumber and DataBaseServerName have setters with
    /// side effects, and Password and HostNameAsync are derived values.
    /// </summary>
    public class clsStore
    {

        /// <summary>
        /// One password per region, read by Password as Pass[Region - 1].
        /// </summary>
        private static readonly string[] Pass = {  "<region-1-password>",
                                                   "<region-2-password>",
                                                   "<region-3-password>",
                                                   "<region-4-password>",
                                                   "<region-5-password>",
                                                   "<region-6-password>",
                                                   "<region-7-password>",
                                                   "<region-8-password>",
                                                   "<region-9-password>",
                                                   "<region-10-password>",
                                                   "<region-11-password>",
                                                   "<region-12-password>",
                                                   "<region-13-password>",
                                                   "<region-14-password>",
                                                   "<region-15-password>",
                                                   "<region-16-password>",
                                                   "<region-17-password>",
                                                   "<region-18-password>",
                                                   "<region-19-password>",
                                                   "<region-20-password>"};


        string storename = "";
        public string StoreName
        {
            get { return storename; }
            set { storename = value; }
        }

        /// <summary>
        /// Region is 1-based and is filled from INVENTSITEID by the StoreNumber setter.
        /// </summary>
        int region = 0;
        public int Region
        {
            get { return region; }
            set { region = value; }
        }

        string registerid = "";
        public string RegisterId
        {
            get { return registerid; }
            set { registerid = value; }
        }
        string asyncip = "";
        public string AsyncIP
        {
            get { return asyncip; }
            set { asyncip = value; }
        }

        string hostnamecore = "";
        public string HostNameCore
        {
            get { return hostnamecore; }
            set { hostnamecore = value; }
        }
        string storenumber = "";
        public string StoreNumber
        {
            get { return storenumber; }
            set
            {
                // Looks up the store's region and name in INVENTLOCATION through a new connection
                // rather than cnnStore. For other servers, the store number is passed as the
                // database name. When no row matches, Region and StoreName keep their earlier
                // values. A null value throws at Trim.
                storenumber = value;
                clsConnection conn;
                if (databaseservername.ToUpper().Trim().Contains("SQLHOST.EXAMPLE\\NODE"))
                    conn = new clsConnection(true, DataBaseServerName, "DBA", "", "");
                else
                    conn = new clsConnection(false, DataBaseServerName, value, DataBaseUserId, DataBasePassword);

                DataTable t = clsDataBase.FillDataTable(@"DECLARE @StoreNumber VARCHAR(10)
SET @StoreNumber = '" + value.Trim().Replace("'", "''") + @"'
SELECT INVENTLOCATIONID AS StoreNumber, CAST(INVENTSITEID AS INT) AS Region,NAME AS StoreName
FROM INVENTLOCATION
WHERE INVENTLOCATIONID = @StoreNumber", conn.cnn);
                if (t != null && t.Rows != null && t.Rows.Count > 0)
                {
                    Region = Convert.ToInt32(t.Rows[0]["Region"]);
                    StoreName = t.Rows[0]["StoreName"].ToString();
                }
            }
        }

        public string Password
        {
            get
            {
                try
                {
                    // Region 1 reads Pass[0]. Region 0, a negative region or one above 20 throws
                    // an index error, which is caught and returns an empty string.
                    return Pass[Region - 1];
                }
                catch
                {
                    return "";
                }
            }
        }
        public string HostNameAsync
        {
            get
            {
                // Uppercases the host name, removes every "SRV" and appends "ASYNC". For example,
                // "st12srv" becomes "ST12ASYNC", and an empty name stays empty.
                return HostNameCore.Length == 0 ? "" : HostNameCore.ToUpper().Replace("SRV", "") + "ASYNC";
            }
        }

        string severesxiip = "";
        public string SeverEsxiIP
        {
            get { return severesxiip; }
            set { severesxiip = value; }
        }

        string register1ip = "";
        public string Register1IP
        {
            get { return register1ip; }
            set { register1ip = value; }
        }

        string register2ip = "";
        public string Register2IP
        {
            get { return register2ip; }
            set { register2ip = value; }
        }

        string register3ip = "";
        public string Register3IP
        {
            get { return register3ip; }
            set { register3ip = value; }
        }

        string register4ip = "";
        public string Register4IP
        {
            get { return register4ip; }
            set { register4ip = value; }
        }

        string updatepath = "";
        public string UpdatePath
        {
            get { return updatepath; }
            set { updatepath = value; }
        }

        string executepath = "";
        public string ExecutePath
        {
            get { return executepath; }
            set { executepath = value; }
        }

        string databaseservername = "";
        public string DataBaseServerName
        {
            get { return databaseservername; }
            set
            {
                // Every assignment re-targets the shared clsDataBase.cnnStore. Non-special servers
                // use the current StoreNumber as the database name.
                databaseservername = value;
                if (databaseservername.ToUpper().Trim().Contains("SQLHOST.EXAMPLE\\NODE"))
                    clsDataBase.cnnStore.SetConnection(true, databaseservername, "DBA", "", "");
                else
                    clsDataBase.cnnStore.SetConnection(false, databaseservername, StoreNumber, DataBaseUserId, DataBasePassword);
            }
        }

        public string DataBaseName { get { return "DBA"; } }
        public string DataBaseUserId { get { return "sa"; } }
        /// <summary>
        /// Empty for the specific host and a fixed literal for every other server, matching the
        /// branch in SetCheckConnection(clsStore).
        /// </summary>
        public string DataBasePassword { get { return databaseservername.ToUpper().Trim().Contains("SQLHOST.EXAMPLE\\NODE") ? "" : "<sa-password>"; } }
    }

    /// <summary>
    /// Pairs a user name and a password as a value type. Assigning or passing an Account copies it,
    /// so setting a property on a copy leaves the original unchanged.
    /// </summary>
    public struct Account
    {
        // Private fields
        private string userName;
        private string password;

        // Constructor.
        public Account(string userName, string password)
        {
            this.userName = userName;
            this.password = password;
        }

        // Public properties
        public string UserName
        {
            get { return userName; }
            set { userName = value; }
        }

        public string Password
        {
            get { return password; }
            set { password = value; }
        }
    }

}
