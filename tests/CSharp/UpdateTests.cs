/*
 * Exercises the update path. clsProject.CheckNewVersion lists a store's pending packages, and
 * UpdateSystem extracts them under the startup folder. When a package holds GlobalClass.dll,
 * UpdateSystem instead starts appInterfaceSoftware.exe with the store, the register, the
 * connection string and the pending rows as JSON. That program's entry point, invoked directly
 * here, applies the package, records the outcome in the FileRep tables and restarts
 * appAutomaticUpdate.exe. The programs launched during the tests write their arguments to a file,
 * and WaitForArguments reads that file back.
 */
using System;
using System.Data;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using GlobalClass;
using Xunit;

namespace Tests
{
    /// <summary>The automatic update: clsProject.UpdateSystem and its hand-over to appInterfaceSoftware.</summary>
    public class UpdateTests
    {
        /// <summary>
        /// Loaded once for the class from the bin folder three levels above the startup path. Its
        /// EntryPoint is invoked with a null target and a single string[] argument, the way a
        /// static Main is called.
        /// </summary>
        private static readonly MethodInfo AppInterfaceSoftware =
            Assembly.LoadFrom(Path.Combine(Application.StartupPath, "..", "..", "..", "bin", "appInterfaceSoftware.exe")).EntryPoint;

        private static string[] WaitForArguments(string record)
        {
            // Polls up to 100 times at 100 ms, about ten seconds, then waits 200 ms more so the
            // launched program can finish writing. If the file never appears, ReadAllLines throws.
            for (int i = 0; i < 100 && !File.Exists(record); i++) Thread.Sleep(100);
            Thread.Sleep(200);
            return File.ReadAllLines(record);
        }

        [Fact]
        public void UpdateSystemExtractsTheStoresActiveUpdatesAndThenFindsNone()
        {
            Db.AddUpdate("S15", Files.Zip("upd15/data.txt"));
            clsStore store = Db.Store("S15", "R15");
            // A single row means the new package is the store's only pending update.
            Assert.Single(clsProject.CheckNewVersion(store).Rows);
            string message, ids;
            Assert.Equal(clsProject.status.UpdatedNow, clsProject.UpdateSystem(store, out message, out ids, true));
            Assert.Equal("عملیات بروزرسانی با موفقیت انجام شد", message);
            Assert.Equal("content of upd15/data.txt", File.ReadAllText(Path.Combine(Application.StartupPath, "upd15", "data.txt")));
            // A store with no pending packages gets Updated rather than UpdatedNow.
            Assert.Equal(clsProject.status.Updated, clsProject.UpdateSystem(Db.Store("S15-none", "R15"), out message, out ids));
            Assert.Equal("قبلا سیستم بروزرسانی شده است", message);
        }

        [Fact]
        public void UpdateSystemReturnsTheErrorOfADamagedPackage()
        {
            byte[] damaged = { 1, 2, 3 };
            Db.AddUpdate("S15D", damaged);
            string message, ids;
            Assert.Equal(clsProject.status.Error, clsProject.UpdateSystem(Db.Store("S15D", "R15D"), out message, out ids));
            // Three bytes are not a zip archive, and the message returned is exactly the one
            // ZipArchive throws for them.
            Assert.Equal(Record.Exception(() => new ZipArchive(new MemoryStream(damaged))).Message, message);
        }

        [Fact]
        public void APackageHoldingGlobalClassIsHandedToAppInterfaceSoftware()
        {
            int id = Db.AddUpdate("S15H", Files.Zip("GlobalClass.dll"));
            string record = Path.Combine(Files.NewFolder(), "arguments");
            string program = Files.FakeProgram("appInterfaceSoftware.exe", record);
            string message = null, ids;
            try
            {
                Assert.Equal(clsProject.status.None, Ui.Answer(() => clsProject.UpdateSystem(Db.Store("S15H", "R15H"), out message, out ids)));
                Assert.Equal("به روز رسانی برنامه جاری", message);
                string[] arguments = WaitForArguments(record);
                // The first three arguments are the id in parentheses, the store and the register.
                // The fourth is the connection string and the fifth is the JSON of the pending
                // rows, which is checked by its UpdateHeaderID and also as a whole against a fresh
                // CheckNewVersion.
                Assert.Equal(new[] { "(" + id + ")", "S15H", "R15H" }, arguments.Take(3));
                Assert.Contains("Data Source=" + Db.Server, arguments[3]);
                Assert.Equal(id.ToString(), clsProject.JSONToDataTable(arguments[4]).Rows[0]["UpdateHeaderID"]);
                Assert.Equal(clsProject.DataTableToJSONWithStringBuilder(clsProject.CheckNewVersion(Db.Store("S15H", "R15H"))), arguments[4]);
            }
            finally
            {
                // Deletes the recording program even when an assertion above fails.
                File.Delete(program);
            }
        }

        [Fact]
        public void ADataTableGoesToJsonAndBack()
        {
            var dt = new DataTable();
            dt.Columns.Add("UpdateHeaderID");
            dt.Columns.Add("StoreNumber");
            dt.Rows.Add("1", "S1");
            dt.Rows.Add("2", "S2");
            string json = clsProject.DataTableToJSONWithStringBuilder(dt);
            Assert.Equal("[{\"UpdateHeaderID\":\"1\",\"StoreNumber\":\"S1\"},{\"UpdateHeaderID\":\"2\",\"StoreNumber\":\"S2\"}]", json);
            DataTable back = clsProject.JSONToDataTable(json);
            Assert.Equal(new[] { "2", "S2" }, back.Rows[1].ItemArray);
            // An empty table gives an empty string, not "[]".
            Assert.Equal("", clsProject.DataTableToJSONWithStringBuilder(new DataTable()));
        }

        [Fact]
        public void AppInterfaceSoftwareAppliesThePackageRecordsItAndRestartsTheUpdater()
        {
            int id = Db.AddUpdate("S22", Files.Zip("aif22/appAutomaticUpdate.exe"));
            string record = Path.Combine(Files.NewFolder(), "arguments");
            string program = Files.FakeProgram("appAutomaticUpdate.exe", record);
            try
            {
                // Given only the id and the store, the program shows nothing.
                Ui.Answer(() => AppInterfaceSoftware.Invoke(null, new object[] { new string[] { "(" + id + ")", "S22" } }));
                Assert.Empty(Ui.Shown);
                Ui.Answer(() => AppInterfaceSoftware.Invoke(null, new object[] { new[] { "(" + id + ")", "S22", "R22", Db.Connection().cnn.ConnectionString, "[{\"UpdateHeaderID\":\"" + id + "\"}]" } }));
                Assert.Contains("عملیات بروزرسانی با موفقیت انجام شد", Ui.Shown.Single());
                // After the package is applied, appAutomaticUpdate.exe is started with "restart
                // appInterfaceSoftware".
                Assert.Equal(new[] { "restart", "appInterfaceSoftware" }, WaitForArguments(record));
            }
            finally
            {
                File.Delete(program);
            }
            Assert.Equal("content of aif22/appAutomaticUpdate.exe", File.ReadAllText(Path.Combine(Application.StartupPath, "aif22", "appAutomaticUpdate.exe")));
            // The outcome is written back: the store row gets Status 1, and a register row for R22
            // gets Status 1 and the log "Successful".
            Assert.Equal(1, Convert.ToInt32(Db.Query("SELECT Status FROM FileRep.TBL_UpdateStore WHERE UpdateID = @p0", id).Rows[0][0]));
            DataRow register = Db.Query("SELECT r.* FROM FileRep.TBL_UpdateRegister r JOIN FileRep.TBL_UpdateStore s ON s.UpdateStoreID = r.UpdateStoreID WHERE s.UpdateID = @p0", id).Rows[0];
            Assert.Equal(new object[] { "R22", 1, "Successful" }, new[] { register["RegisterID"], register["Status"], register["MessageLog"] });
        }

        [Fact]
        public void AppInterfaceSoftwareTriesAgainUntilThePackageArrives()
        {
            int id = Db.AddUpdate("S22L", Files.Zip("aif22l/data.txt"));
            // Negating UpdateID hides the package's attached file, and the thread restores it
            // after 1.5 s. The success message can therefore only come from an attempt made after
            // that point.
            Db.Exec("UPDATE FileRep.TBL_UpdateAttachFile SET UpdateID = @p0 WHERE UpdateID = @p1", -id, id);
            var arrives = new Thread(() => { Thread.Sleep(1500); Db.Exec("UPDATE FileRep.TBL_UpdateAttachFile SET UpdateID = @p0 WHERE UpdateID = @p1", id, -id); });
            string program = Files.FakeProgram("appAutomaticUpdate.exe", Path.Combine(Files.NewFolder(), "arguments"));
            try
            {
                arrives.Start();
                Ui.Answer(() => AppInterfaceSoftware.Invoke(null, new object[] { new[] { "(" + id + ")", "S22L", "R22L", Db.Connection().cnn.ConnectionString, "[{\"UpdateHeaderID\":\"" + id + "\"}]" } }));
                Assert.Contains("عملیات بروزرسانی با موفقیت انجام شد", Ui.Shown.Single());
            }
            finally
            {
                File.Delete(program);
            }
            Assert.Equal("content of aif22l/data.txt", File.ReadAllText(Path.Combine(Application.StartupPath, "aif22l", "data.txt")));
        }
    }
}
