/*
 * Tests run the GlobalClass database, date and settings helpers against the SQL Server at
 * Db.Server, expecting SQL logins to work and Windows logins to fail. Each test opens its own
 * connection through Db.Connection, or writes rows with Db.Exec, and checks the result. Calls that
 * may show a message box are wrapped in Ui.Answer, which presses Enter on each dialog and records
 * its text in Ui.Shown. The tests then assert on that text, so they expect exactly one dialog or
 * none. Some tests also use the log file in the startup folder or a settings file at a fixed
 * rooted path.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using GlobalClass;
using Xunit;

namespace Tests
{
    public class DatabaseTests
    {
        [Fact]
        public void ConnectionOpensWithSqlAuthenticationAndWindowsAuthenticationCannotLogIn()
        {
            // Db.Connection logs in with SQL authentication as sa, so opening it shows that the
            // server accepts SQL logins.
            using (var cnn = Db.Connection().cnn)
            {
                cnn.Open();
                Assert.Equal(ConnectionState.Open, cnn.State);
            }
            // The first argument true asks for Windows authentication; the test expects the
            // connection string to drop the sa login and password and to fail on Open, because the
            // server only takes SQL logins.
            var windows = new clsConnection(true, Db.Server, "Store", "sa", "sa").cnn;
            Assert.Contains("Integrated Security=True", windows.ConnectionString);
            Assert.DoesNotContain("sa", windows.ConnectionString.Replace("Data Source", ""));
            Assert.ThrowsAny<Exception>(() => windows.Open());
        }

        [Fact]
        public void ExecuteQueryWritesAVarBinaryParameterThatFillDataTableReadsBack()
        {
            // The 20000 bytes repeat 0 to 255, since the cast to byte wraps (i = 256 gives 0), so
            // a round trip that truncated or reordered them would be caught.
            byte[] data = Enumerable.Range(0, 20000).Select(i => (byte)i).ToArray();
            // The extra argument is expected to be sent as the parameter @param0, the first of the
            // values after the connection.
            Assert.True(clsDataBase.ExecuteQuery("INSERT INTO tblAttachFile (OwnerCode, FileName, FileData) VALUES (N'job3', N'a.bin', @param0)",
                                                 Db.Connection().cnn, data));
            DataTable t = clsDataBase.FillDataTable("SELECT FileData FROM tblAttachFile WHERE OwnerCode = N'job3'", Db.Connection().cnn);
            Assert.Equal(data, (byte[])t.Rows[0][0]);
        }

        [Fact]
        public void ExecuteQueryRollsBackTheWholeBatchAndLogsTheFailure()
        {
            // The log is deleted first so that every text found in it below comes from this test's
            // two failures.
            string log = Path.Combine(Application.StartupPath, "log.dll");
            File.Delete(log);
            // The two statements go in one batch; the first is valid, and the second fails on a
            // missing table.
            Assert.False(clsDataBase.ExecuteQuery("INSERT INTO tblAttachFile (OwnerCode, FileName) VALUES (N'rollback', N'x')\nINSERT INTO NoSuchTable VALUES (1)",
                                                  Db.Connection().cnn));
            // No row of the valid first INSERT remains, which shows that the whole batch was
            // rolled back, not just the failing statement.
            Assert.Equal(0, Db.Query("SELECT * FROM tblAttachFile WHERE OwnerCode = @p0", "rollback").Rows.Count);
            Assert.Contains("NoSuchTable", File.ReadAllText(log));
            // FillDataTable is expected to return null when its query fails, and to add that query
            // to the same log, so both failing statements must appear in it.
            Assert.Null(clsDataBase.FillDataTable("SELECT * FROM NoSuchTable", Db.Connection().cnn));
            Assert.Contains("INSERT INTO NoSuchTable", File.ReadAllText(log));
            Assert.Contains("SELECT * FROM NoSuchTable", File.ReadAllText(log));
            File.Delete(log);
        }

        /// <summary>
        /// Each known SQL Server message maps to its own Persian text; the last two rows fix the
        /// generic text for messages that match none of them, one with an ellipsis and one without.
        /// </summary>
        [Theory]
        [InlineData("Violation of PRIMARY KEY constraint 'PK_x'.", "کد تکراری می باشد")]
        [InlineData("Cannot open database \"x\" requested by the login.", "امکان باز شدن پایگاه داده وجود ندارد")]
        [InlineData("ExecuteNonQuery requires an open and available Connection.", "اجرای پرس و جو نیاز یه یک اتصال باز دارد")]
        [InlineData("Incorrect syntax near 'x'.", "خطا ...")]
        [InlineData("short", "خطا")]
        public void ErrReporterShowsThePersianMessageOfAKnownError(string error, string shown)
        {
            Ui.Answer(() => clsDataBase.ErrReporter(new Exception(error)));
            // TextOf follows every control's text with a space, so the expected text must be set
            // off by spaces; Single also requires that exactly one dialog was shown.
            Assert.Contains(" " + shown + " ", Ui.Shown.Single());
        }

        [Fact]
        public void GetDateAndGetTimeGiveTheServersDateAsPersian()
        {
            // The time is taken before reading the server's time, so the range below can allow one
            // second on each side for clock differences and rounding; the date check assumes that
            // the test does not cross midnight.
            DateTime before = DateTime.Now;
            string date = clsGlobal.GetDate(Db.Connection().cnn), time = clsGlobal.GetTime(Db.Connection().cnn);
            Assert.Equal(clsGlobal.GetPersianDate(before), date);
            Assert.InRange(TimeSpan.Parse(time), before.TimeOfDay.Add(TimeSpan.FromSeconds(-1)), DateTime.Now.TimeOfDay.Add(TimeSpan.FromSeconds(1)));
            // 20 March 2024 is the first day of the Persian year 1403, and both the date and the
            // time parts are zero-padded.
            Assert.Equal("1403/01/01", clsGlobal.GetPersianDate(new DateTime(2024, 3, 20)));
            Assert.Equal("07:05:09", clsGlobal.GetPersianTime(new DateTime(2024, 3, 20, 7, 5, 9)));
        }

        [Fact]
        public void ADataTableIsShownInAComboListViewAndGrid()
        {
            var dt = new DataTable();
            dt.Columns.Add("Code");
            dt.Columns.Add("Name");
            dt.Rows.Add("1", "One");
            dt.Rows.Add("2", "Two");
            // The form is shown so that the controls get a binding context; without one, the
            // ComboBox's data binding, and so SelectedValue, would not work.
            using (var form = new Form())
            {
                var cbo = new ComboBox();
                var lst = new ListView();
                lst.Columns.Add("x");
                var grid = new DataGridView();
                form.Controls.AddRange(new Control[] { cbo, lst, grid });
                form.Show();
                clsGlobal.FillCombo(cbo, dt, "Name", "Code");
                clsGlobal.FillListView(lst, dt, "Name", "Code");
                clsGlobal.FillDataGridView(grid, dt);
                cbo.SelectedIndex = 1;
                // The columns were added without a type, so they hold strings, and SelectedValue
                // is the string "2".
                Assert.Equal("2", cbo.SelectedValue);
                Assert.Equal("Two", cbo.Text);
                // The item's text is the Name column, and its first subitem is the Code column.
                Assert.Equal(new[] { "One", "1" }, lst.Items[0].SubItems.Cast<ListViewItem.ListViewSubItem>().Select(s => s.Text));
                // The grid may add an empty row for new entries, so only real rows are counted.
                Assert.Equal(2, grid.Rows.Cast<DataGridViewRow>().Count(r => !r.IsNewRow));
            }
        }

        [Fact]
        public void TheStoreNumberLooksUpItsRegionAndNameAndThePasswordFollowsTheRegion()
        {
            // The region is stored as the text "3" and is expected to be read back as the number
            // 3.
            Db.Exec("INSERT INTO INVENTLOCATION VALUES (@p0, @p1, @p2)", "S20", "3", "Store twenty");
            // Db.Store sets StoreNumber last; the test expects that setting to look the store up
            // on the server already set, filling Region and StoreName.
            clsStore store = Db.Store("S20", "R1");
            Assert.Equal(3, store.Region);
            Assert.Equal("Store twenty", store.StoreName);
            Assert.Equal("<region-3-password>", store.Password);
            Assert.Equal(Db.Server, clsDataBase.cnnStore.Server);
            Assert.Equal("", new clsStore().Password);
            // For example, "store12srv" gives "STORE12ASYNC": an upper-case name ending in ASYNC.
            Assert.Equal("STORE12ASYNC", new clsStore { HostNameCore = "store12srv" }.HostNameAsync);
            Assert.Equal("", new clsStore().HostNameAsync);
        }

        [Fact]
        public void SetCheckConnectionOpensTheStoreDatabaseOrSaysWhyNot()
        {
            // The store's server is reachable, so the check passes without any dialog.
            Assert.True(Ui.Answer(() => clsProject.SetCheckConnection(new clsStore { DataBaseServerName = Db.Server })));
            Assert.Empty(Ui.Shown);
            Assert.False(Ui.Answer(() => clsProject.SetCheckConnection(new clsStore { DataBaseServerName = "127.0.0.1,1" })));
            Assert.Contains("ارتباط با سرور بانک اطلاعاتی فروشگاه قطع شده است", Ui.Shown.Single());
        }

        [Fact]
        public void SetCheckConnectionToTheHeadOfficeUsesTheSettingAndWindowsAuthentication()
        {
            Assert.False(Ui.Answer(() => clsProject.SetCheckConnection()));
            Assert.Equal("127.0.0.1,1", clsDataBase.cnnServer5.Server);
            Assert.Contains("ارتباط با سرور ستاد قطع شده است", Ui.Shown.Single());
        }

        [Fact]
        public void GetDataStoreReadsTheRetailDatabaseUtilitySettings()
        {
            // The folder path is rooted, so the settings file is written outside any temporary
            // folder and must be removed in the finally below.
            string folder = "/Microsoft Dynamics AX/60/Retail Database Utility";
            Directory.CreateDirectory(folder);
            File.WriteAllText(folder + "/RetailDatabaseUtility.exe.Config", "<configuration><appSettings><add key=\"StoreServerName\" value=\"" + Db.Server +
                              "\" /><add key=\"StoreID\" value=\"S18\" /><add key=\"TerminalID\" value=\"R18\" /></appSettings></configuration>");
            var store = new clsStore();
            string message;
            try
            {
                // StoreServerName, StoreID and TerminalID in appSettings are expected to become
                // DataBaseServerName (upper-cased), StoreNumber and RegisterId.
                Assert.True(clsProject.GetDataStore(store, out message));
            }
            finally
            {
                File.Delete(folder + "/RetailDatabaseUtility.exe.Config");
            }
            Assert.Equal(new[] { "S18", Db.Server.ToUpper(), "R18" }, new[] { store.StoreNumber, store.DataBaseServerName, store.RegisterId });
            // With the file deleted, the call fails, and its message names the missing config
            // file.
            Assert.False(clsProject.GetDataStore(new clsStore(), out message));
            Assert.Contains("RetailDatabaseUtility.exe.Config وجود ندارد", message);
        }
    }
}
