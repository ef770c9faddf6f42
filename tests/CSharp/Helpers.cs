/*
 * Test helpers answer dialogs, reach the database and make files for the tests. Ui.Answer runs a
 * call while a Windows Forms timer answers each modal form it opens and records the form's text in
 * Ui.Shown. Db opens SQL connections to the server named by SQLSERVER_STANDIN and binds values as
 * @p0, @p1 and so on; AddUpdate builds its update rows on top of these. Files makes unique
 * temporary folders, zips in memory and shell scripts that record their arguments. Parallel test
 * runs are turned off because Ui.Shown is shared and static and the tests share one database.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using GlobalClass;

[assembly: Xunit.CollectionBehavior(DisableTestParallelization = true)]

namespace Tests
{
    /// <summary>Answers the dialogs that the code under test shows, as a user at the screen would.</summary>
    static class Ui
    {
        /// <summary>
        /// Ui.Shown is cleared when each Answer starts, so it holds only the texts of the dialogs
        /// answered during the latest call.
        /// </summary>
        public static readonly List<string> Shown = new List<string>();

        /// <summary>Runs action while a timer hands each modal form that opens to answer (by default Enter, or closing it).</summary>
        public static T Answer<T>(Func<T> action, Action<Form> answer = null)
        {
            // The set makes each form get answered only once, even if it stays visible across
            // several ticks.
            var answered = new HashSet<Form>();
            // A Windows Forms timer ticks through the UI thread's message loop, which a modal
            // dialog keeps running, so Tick can reach the dialog while action waits for it.
            var timer = new Timer { Interval = 100 };
            timer.Tick += (s, e) =>
            {
                // The open forms are copied first because answering a form can close it and change
                // Application.OpenForms during the loop.
                foreach (Form f in Application.OpenForms.Cast<Form>().ToArray())
                    if (f.Modal && f.Visible && answered.Add(f))
                    {
                        Shown.Add(TextOf(f));
                        (answer ?? Enter)(f);
                    }
            };
            Shown.Clear();
            timer.Start();
            try { return action(); }
            finally
            {
                timer.Dispose();
                Application.DoEvents(); // takes the quit message that Application.Exit leaves for the next modal loop
            }
        }

        /// <summary>
        /// The void form wraps the action in one that returns 0, so both forms share the same timer
        /// logic.
        /// </summary>
        public static void Answer(Action action, Action<Form> answer = null) => Answer(() => { action(); return 0; }, answer);

        /// <summary>Enter on the form: its default (accept) button is pressed; with none it is closed.</summary>
        public static void Enter(Form f)
        {
            if (f.AcceptButton == null) { f.Close(); return; }
            // ProcessDialogKey is protected, so it is called by reflection; with Enter, it clicks
            // the AcceptButton as a key press would.
            typeof(Form).GetMethod("ProcessDialogKey", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(f, new object[] { Keys.Enter });
        }

        /// <summary>
        /// Each control's text is followed by a space and then its children's texts; for example, a
        /// form "T" with one label "L" gives "T L ".
        /// </summary>
        public static string TextOf(Control c) => c.Text + " " + string.Join(" ", c.Controls.Cast<Control>().Select(TextOf));

        /// <summary>
        /// The search covers all nested controls, and it throws if no control has the name.
        /// </summary>
        public static T Find<T>(Control c, string name) where T : Control => (T)c.Controls.Find(name, true)[0];
    }

    /// <summary>The SQL Server stand-in that .ci/run starts (SQLSERVER_STANDIN is its address).</summary>
    static class Db
    {
        public static string Server => Environment.GetEnvironmentVariable("SQLSERVER_STANDIN");

        /// <summary>
        /// False selects SQL authentication with the sa login; true would give a
        /// Windows-authentication connection string.
        /// </summary>
        public static clsConnection Connection(string catalog = "Store") => new clsConnection(false, Server, catalog, "sa", "sa");

        public static DataTable Query(string sql, params object[] values)
        {
            using (var cnn = Connection().cnn)
            using (var cmd = Command(sql, cnn, values))
            {
                var table = new DataTable();
                table.Load(cmd.ExecuteReader());
                return table;
            }
        }

        public static void Exec(string sql, params object[] values)
        {
            using (var cnn = Connection().cnn)
            using (var cmd = Command(sql, cnn, values))
                cmd.ExecuteNonQuery();
        }

        private static SqlCommand Command(string sql, SqlConnection cnn, object[] values)
        {
            cnn.Open();
            var cmd = new SqlCommand(sql, cnn);
            for (int i = 0; i < values.Length; i++)
                cmd.Parameters.AddWithValue("@p" + i, values[i]);
            return cmd;
        }

        /// <summary>An active update for a store, its package written to destPath; returns its UpdateHeaderID.</summary>
        public static int AddUpdate(string store, byte[] package, string destPath = "$STARTUPPATH")
        {
            Exec("INSERT INTO FileRep.TBL_UpdateHeader (VersionNumber, VersionDate, Active) VALUES (@p0, @p1, 1)", "2.0", "1405/09/25");
            // The highest id is taken as the new row's id, which works only because tests do not
            // run in parallel.
            int id = Convert.ToInt32(Query("SELECT MAX(UpdateHeaderID) FROM FileRep.TBL_UpdateHeader").Rows[0][0]);
            Exec("INSERT INTO FileRep.TBL_UpdateStore (UpdateID, StoreNumber, Status) VALUES (@p0, @p1, 0)", id, store);
            Exec("INSERT INTO FileRep.TBL_UpdateAttachFile (UpdateID, FileName, Extension, DestPath, FileData) VALUES (@p0, @p1, @p2, @p3, @p4)",
                 id, "package", ".zip", destPath, package);
            return id;
        }

        public static clsStore Store(string number, string register)
        {
            // StoreNumber is set after the server and register because the tests expect that
            // setting to look the store up on this server.
            var store = new clsStore { DataBaseServerName = Server, RegisterId = register };
            store.StoreNumber = number;
            return store;
        }
    }

    static class Files
    {
        public static string NewFolder()
        {
            // The "N" format gives 32 hex digits without dashes, so every call gets a new, empty
            // folder.
            string path = Path.Combine(Path.GetTempPath(), "gc-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(path);
            return path;
        }

        public static byte[] Zip(params string[] entries)
        {
            var ms = new MemoryStream();
            // The archive is disposed to finish writing the zip, and leaveOpen keeps the
            // MemoryStream usable for ToArray.
            using (var zip = new ZipArchive(ms, ZipArchiveMode.Create, true))
                foreach (string entry in entries)
                    using (var writer = new StreamWriter(zip.CreateEntry(entry).Open()))
                        writer.Write("content of " + entry);
            return ms.ToArray();
        }

        /// <summary>A program of this name in the runner's folder that records the arguments it is started with.</summary>
        public static string FakeProgram(string name, string record)
        {
            string path = Path.Combine(Application.StartupPath, name);
            // The shell script writes each argument on its own line to the record file, replacing
            // what was there.
            File.WriteAllText(path, "#!/bin/sh\nprintf '%s\\n' \"$@\" > '" + record + "'\n");
            // The script is made executable, and the wait makes sure it can be started once this
            // method returns.
            System.Diagnostics.Process.Start("chmod", "+x \"" + path + "\"").WaitForExit();
            return path;
        }
    }
}
