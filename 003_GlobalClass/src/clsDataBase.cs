/*
 * Static helpers that run SQL text on a caller-supplied SqlConnection and report errors.
 * ExecuteQuery runs a statement in a transaction with optional binary parameters and returns a
 * success flag. FillDataTable runs a query into a DataTable. Both open and close the connection
 * themselves, so it must arrive closed, and both append the error and SQL text to log.dll in the
 * startup folder. The static clsConnection fields hold shared settings whose cnn property supplies
 * connections.
 */
using System;
using System.Linq;
using System.Data.SqlClient;
using System.Data;


namespace GlobalClass
{
    /// <summary>
    /// کلاسی برای دسترسی به بانک داده
    /// </summary>
    /// <Last_review_date>1393/10/4</Last_review_date>
    public class clsDataBase
    {

        /// <summary>
        /// Has no initializer, so it stays null until some code assigns it.
        /// </summary>
        public static clsConnection cnnMy;
        
        /// <summary>
        /// Fixed settings using Windows authentication, so user id and password are left empty; the
        /// next field has the same form.
        /// </summary>
        public static clsConnection cnnServer5 = new clsConnection(true, @"172.31.64.5\Node", "RetailDynamicsAX", "", "");

        public static clsConnection cnnokDC1_g017 = new clsConnection(true, @"db-host.example\node", "DBA", "", "");

        /// <summary>
        /// Built with the empty constructor: all strings empty and SQL authentication, so its
        /// settings must be filled before cnn yields a usable connection.
        /// </summary>
        public static clsConnection cnnStore = new clsConnection();
        public static bool ExecuteQuery(string StrCmm, SqlConnection cnn, params byte[][] paramFile)
        {
            // Open sits outside the try, so a failure to open propagates to the caller instead of
            // returning false.
            cnn.Open();
            // The command joins a transaction begun on this connection, so all effects of the
            // statement commit or roll back together.
            var cmm = new SqlCommand(StrCmm, cnn, cnn.BeginTransaction());
            cmm.CommandTimeout = 300;
            try
            {
                for (int i = 0; i < paramFile.Length; i++)
                    cmm.Parameters.Add("@param" + i, SqlDbType.VarBinary).Value = paramFile[i];
                cmm.ExecuteNonQuery();
                cmm.Transaction.Commit();
                cnn.Close();
                return true;

            }
            catch (Exception ex)
            {
                try
                {
                    // Rollback and logging sit in their own try so that a failure there still
                    // closes the connection and returns false.
                    cmm.Transaction.Rollback();
                    cnn.Close();
                    // Appends to the log, creating log.dll on the first failure.
                    System.IO.File.AppendAllText(System.Windows.Forms.Application.StartupPath + "/log.dll", "\n----[;lll---------\n" + ex.Message + "\n" + StrCmm);
                }
                catch { cnn.Close(); }
                return false;
            }
        }
        public static void ErrReporter(Exception Ex)
        {
            string StrEx = Ex.Message;
            // Only the first 18 characters, lowercased, are matched: "Violation of PRIMARY KEY
            // constraint" becomes "violation of prima" and picks the duplicate-code warning. A
            // shorter message is compared whole and needs an exact match.
            StrEx = StrEx.Substring(0, Math.Min(18, StrEx.Length)).ToLower();
            // Two pairs of cases share a text: the two open-connection prefixes and the two
            // syntax-error prefixes.
            switch (StrEx)
            {
                case "there is no row at":
                    Twins.MessageBox.Show("هیچ موردی یافت نشد", "سیستم مدیریت بیمارستان ها", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                    break;
                case "violation of prima":
                    Twins.MessageBox.Show("کد تکراری می باشد", "سیستم مدیریت بیمارستان ها", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                    break;
                case "the connection was":
                    Twins.MessageBox.Show("اتصال با سرور قطع نشده است", "سیستم مدیریت بیمارستان ها", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                    break;
                case "an error has occur":
                    Twins.MessageBox.Show("خطا در اتصال به سرور، این خطا ممکن است در اثر تنظیمات پایه سرور به وجود آمده باشد که امکان اتصال دور را نداشته باشد", "سیستم مدیریت بیمارستان ها", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                    break;
                case "the connectionstri":
                    Twins.MessageBox.Show("رشته اتصال موجود نمی باشد", "سیستم مدیریت بیمارستان ها", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                    break;
                case "executenonquery re":
                    Twins.MessageBox.Show("اجرای پرس و جو نیاز یه یک اتصال باز دارد", "سیستم مدیریت بیمارستان ها", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                    break;
                case "executereader requ":
                    Twins.MessageBox.Show("اجرای پرس و جو نیاز یه یک اتصال باز دارد", "سیستم مدیریت بیمارستان ها", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                    break;
                case "incorrect syntax n":
                    Twins.MessageBox.Show("خطا ...", "سیستم مدیریت بیمارستان ها", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                    break;
                case "line 1: incorrect ":
                    Twins.MessageBox.Show("خطا ...", "سیستم مدیریت بیمارستان ها", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                    break;
                case "delete statement c":
                    Twins.MessageBox.Show("کد در حال استفاده می باشد", "سیستم مدیریت بیمارستان ها", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                    break;
                case "string or binary d":
                    Twins.MessageBox.Show("نوع اطلاعات ثبت شده غلط است", "سیستم مدیریت بیمارستان ها", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                    break;
                case "cannot open databa":
                    Twins.MessageBox.Show("امکان باز شدن پایگاه داده وجود ندارد", "سیستم مدیریت بیمارستان ها", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                    break;

                // An unmatched message shows a generic text with an error icon, while every listed
                // case uses a warning icon.
                default:
                    Twins.MessageBox.Show("خطا", "سیستم مدیریت بیمارستان ها", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                    break;
            }
        }
        /// <summary>
        /// Returns null on any failure, after logging the error, so callers can tell "no rows" from
        /// "query failed". The connection must be closed on entry.
        /// </summary>
        public static DataTable FillDataTable(string StrCmm, SqlConnection cnn)
        {
            var dt = new DataTable();
            try
            {
                // Opening is inside the try, so an open failure also yields null and a log entry.
                cnn.Open();
                var sda = new SqlDataAdapter(StrCmm, cnn);
                // 3000 seconds, ten times the ExecuteQuery timeout.
                sda.SelectCommand.CommandTimeout = 3000;
                sda.Fill(dt);
            }
            catch (Exception ex)
            {
                // A partly filled table is discarded too, so callers never see rows from a failed
                // query.
                dt = null;
                try
                {
                    System.IO.File.AppendAllText(System.Windows.Forms.Application.StartupPath + "/log.dll", "\n-------------\n" + ex.Message + "\n" + StrCmm);
                }
                catch { }
            }
            // Runs on both paths; Close on an already closed SqlConnection does nothing.
            cnn.Close();
            return dt;
        }
    }

}
