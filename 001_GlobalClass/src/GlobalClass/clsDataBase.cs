/*
 * Shared SQL helpers: process-wide static connection settings, a transactional non-query runner
 * with binary parameters, a reader that fills a DataTable, and a mapper from exception text to
 * user messages. ExecuteQuery and FillDataTable each open the passed connection themselves and
 * close it before returning. On failure they do not throw; they append the message and the SQL
 * text to log.dll in the application's startup folder. FillDataTable then returns null and
 * ExecuteQuery returns false.
 */
using System;
using System.Windows.Forms;
using System.Data.SqlClient;
using Twins;
using System.Data;
 
 
namespace GlobalClass
{
    public class clsDataBase
    {

        /// <summary>
        /// These static connection settings are shared by the whole process. cnnMy stays null until
        /// some caller assigns it. cnnStore starts with an empty server and database, so
        /// SetConnection must be called before its cnn is used.
        /// </summary>
        public static clsConnection cnnMy; 
        public static clsConnection cnnServer5 = new clsConnection(true, @"172.31.64.5\Node", "SampleDynamicsAX", "", "");
        public static clsConnection cnnokDC1_g017 = new clsConnection(true, @"dbserver.example\node", "DBA", "", "");



        public static clsConnection cnnStore = new clsConnection();



        /// <summary>
        /// The connection must be closed on entry, because Open on an already open SqlConnection
        /// throws. Open and BeginTransaction run before the try, so their exceptions reach the
        /// caller instead of producing false.
        /// </summary>
        public static bool ExecuteQuery(string StrCmm, SqlConnection cnn, params byte[][] paramFile)
        {
            cnn.Open();
            SqlCommand cmm = new SqlCommand(StrCmm, cnn, cnn.BeginTransaction());
            cmm.CommandTimeout = 300;
            try
            {
                // Binary parameters are named by position, so StrCmm must refer to them by those
                // names. For example, two arrays become @param0 and @param1.
                for (int i = 0; i < paramFile.Length; i++)
                    cmm.Parameters.Add("@param" + i.ToString(), System.Data.SqlDbType.VarBinary).Value = paramFile[i];
                cmm.ExecuteNonQuery();
                // Commit happens only after the statement succeeds, and this is the only path that
                // returns true.
                cmm.Transaction.Commit();
                cnn.Close();
                return true;
            }
            catch (Exception ex)
            {
                // The inner try keeps a failing rollback or log write from escaping. In that case
                // the connection is still closed and false is returned.
                try
                {
                    cmm.Transaction.Rollback();
                    cnn.Close();

                    System.IO.File.AppendAllText(System.Windows.Forms.Application.StartupPath  + "/log.dll", "\n----[;lll---------\n" + ex.Message + "\n" + StrCmm);
                }
                catch { cnn.Close(); }
                return false;
            }

        }


        /// <summary>
        /// انواع خطای پرتاب شده از سمت سیستم عامل ویندوز را در قالب خطای فارسی به کاربر نمایش می دهد.
        /// </summary>
        /// <param name="Ex"></param>
        public static void ErrReporter(Exception Ex)
        {
            // Matches on the first 18 characters of the message in lower case, and shorter
            // messages are used whole. For example, "There is no row at position 0." becomes
            // "there is no row at". Any message that matches no case falls to the default box with
            // a Stop icon.
            switch ((Ex.Message.Length > 18 ? Ex.Message.Substring(0, 18) : Ex.Message).ToLower())
            {

                case "there is no row at":
                    Twins.MessageBox.Show("هیچ موردی یافت نشد", "سیستم مدیریت بیمارستان ها", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1);
                    break;
                case "violation of prima":
                    Twins.MessageBox.Show("کد تکراری می باشد", "سیستم مدیریت بیمارستان ها", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1);
                    break;

                case "the connection was":
                    Twins.MessageBox.Show("اتصال با سرور قطع نشده است", "سیستم مدیریت بیمارستان ها", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1);
                    break;
                case "an error has occur":
                    Twins.MessageBox.Show("خطا در اتصال به سرور، این خطا ممکن است در اثر تنظیمات پایه سرور به وجود آمده باشد که امکان اتصال دور را نداشته باشد", "سیستم مدیریت بیمارستان ها", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1);
                    break;


                case "the connectionstri":
                    Twins.MessageBox.Show("رشته اتصال موجود نمی باشد", "سیستم مدیریت بیمارستان ها", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1);
                    break;

                case "executenonquery re":
                    Twins.MessageBox.Show("اجرای پرس و جو نیاز یه یک اتصال باز دارد", "سیستم مدیریت بیمارستان ها", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1);
                    break;

                case "executereader requ":
                    Twins.MessageBox.Show("اجرای پرس و جو نیاز یه یک اتصال باز دارد", "سیستم مدیریت بیمارستان ها", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1);
                    break;
                case "incorrect syntax n":
                    Twins.MessageBox.Show("خطا ...", "سیستم مدیریت بیمارستان ها", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1);
                    break;
                case "line 1: incorrect ":
                    Twins.MessageBox.Show("خطا ...", "سیستم مدیریت بیمارستان ها", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1);
                    break;
                case "delete statement c":
                    Twins.MessageBox.Show("کد در حال استفاده می باشد", "سیستم مدیریت بیمارستان ها", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1);
                    break;
                case "string or binary d":
                    Twins.MessageBox.Show("نوع اطلاعات ثبت شده غلط است", "سیستم مدیریت بیمارستان ها", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1);
                    break;
                case "cannot open databa":
                    Twins.MessageBox.Show("امکان باز شدن پایگاه داده وجود ندارد", "سیستم مدیریت بیمارستان ها", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1);
                    break;

                    


                default:
                    Twins.MessageBox.Show("خطا", "سیستم مدیریت بیمارستان ها", MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1);
                    break;


            }

        }

        /// <summary>
        /// Returns null rather than an empty table when opening or filling fails, so callers must
        /// test for null. The 3000-second timeout applies to the select command.
        /// </summary>
        public static DataTable FillDataTable(string StrCmm, SqlConnection cnn)
        {
            DataTable dtb = new DataTable();
            try
            {
                cnn.Open();
                SqlDataAdapter sda = new SqlDataAdapter(StrCmm, cnn);
                sda.SelectCommand.CommandTimeout = 3000;
                sda.Fill(dtb);
            }
            catch (Exception Ex)
            {
                dtb = null;
                try
                {
                    System.IO.File.AppendAllText(Application.StartupPath + "/log.dll", "\n-------------\n" + Ex.Message + "\n" + StrCmm);
                }
                catch { }
            }
            // Runs after both the success path and the catch, so the connection is closed
            // whichever path was taken.
            cnn.Close();
            return dtb;
        }


    }
}
