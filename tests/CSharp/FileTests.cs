/*
 * Tests check the file helpers of clsProject and clsFileStoreServer on fresh temporary folders
 * from Files.NewFolder. They compare a server file with the store's copy by last write time, and
 * list such pairs with row colours. They compress, search and extract zip archives, and reject zip
 * entries that lead outside the target folder. They copy folder trees and map IOException HRESULTs
 * to Persian messages. Dialogs raised on failure are answered by Ui.Answer, and the tests count
 * them in Ui.Shown.
 */
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Security.AccessControl;
using System.Windows.Forms;
using GlobalClass;
using Xunit;

namespace Tests
{
    public class FileTests
    {
        /// <summary>A server file and the store's copy of it, written at the same time.</summary>
        private static void SameFile(string server, string store, string name)
        {
            // Each file's content is its own name.
            File.WriteAllText(Path.Combine(server, name), name);
            File.Copy(Path.Combine(server, name), Path.Combine(store, name));
            // The copy's write time is set explicitly, so the pair counts as unchanged whatever
            // File.Copy does with timestamps.
            File.SetLastWriteTime(Path.Combine(store, name), File.GetLastWriteTime(Path.Combine(server, name)));
        }

        [Fact]
        public void AServerFileIsComparedWithTheStoresCopy()
        {
            string server = Files.NewFolder(), store = Files.NewFolder();
            SameFile(server, store, "a.txt");
            var same = new clsFileStoreServer(Path.Combine(server, "a.txt"), Path.Combine(store, "a.txt"));
            Assert.False(same.Change);
            Assert.Equal(new[] { "a.txt", ".txt" }, new[] { same.StoreFullName.Name, same.StoreFullName.Extension });
            // An older store copy makes the pair changed.
            File.SetLastWriteTime(Path.Combine(store, "a.txt"), new DateTime(2020, 1, 1));
            Assert.True(new clsFileStoreServer(Path.Combine(server, "a.txt"), Path.Combine(store, "a.txt")).Change);
            // A store copy that does not exist also counts as changed.
            Assert.True(new clsFileStoreServer(Path.Combine(server, "a.txt"), Path.Combine(Files.NewFolder(), "a.txt")).Change);
        }

        [Fact]
        public void CheckVersionShowsTheFilesVersionInformation()
        {
            // The file is the assembly that holds clsProject, which the test expects to be
            // GlobalClass.dll; the check shows one dialog naming it and returns true.
            Assert.True(Ui.Answer(() => clsProject.CheckVersion(new FileInfo(typeof(clsProject).Assembly.Location))));
            Assert.Contains("GlobalClass.dll", Ui.Shown.Single());
        }

        [Fact]
        public void AFolderIsCompressedSearchedAndExtractedAndTheZipDeleted()
        {
            string source = Files.NewFolder(), target = Files.NewFolder(), zip = source + ".zip";
            Directory.CreateDirectory(Path.Combine(source, "sub"));
            File.WriteAllText(Path.Combine(source, "sub", "GlobalClass.dll"), "new");
            string msg;
            Assert.True(clsProject.CompressFile(source, zip, out msg));
            // The archive holds only sub/GlobalClass.dll, so one matching name is enough, the
            // match ignores case, and it finds the name inside a subfolder.
            Assert.True(clsProject.ZipHasFile(zip, "appAutomaticUpdate.exe", "globalclass.DLL"));
            Assert.False(clsProject.ZipHasFile(zip, "other.dll"));
            // Compressing again onto an existing zip fails, and the test expects the zip to be
            // deleted and a message set, so the retry below succeeds.
            Assert.False(clsProject.CompressFile(source, zip, out msg));
            Assert.True(File.Exists(zip) == false && msg.Length > 0);
            Assert.True(clsProject.CompressFile(source, zip, out msg));
            // After extracting, the zip itself is expected to be deleted.
            Assert.True(clsProject.ExtractFile(zip, target, out msg, true));
            Assert.Equal("new", File.ReadAllText(Path.Combine(target, "sub", "GlobalClass.dll")));
            Assert.False(File.Exists(zip));
        }

        [Fact]
        public void ExtractFileKeepsExistingFilesUnlessToldToOverwrite()
        {
            string target = Files.NewFolder(), zip = target + ".zip", msg;
            File.WriteAllText(Path.Combine(target, "a.txt"), "old");
            // Files.Zip writes "content of " followed by the entry name into each entry.
            File.WriteAllBytes(zip, Files.Zip("a.txt", "b.txt"));
            // Without the overwrite flag, the existing a.txt keeps "old" and only the missing
            // b.txt is added.
            Assert.True(clsProject.ExtractFile(zip, target, out msg));
            Assert.Equal("old", File.ReadAllText(Path.Combine(target, "a.txt")));
            Assert.True(File.Exists(Path.Combine(target, "b.txt")));
            File.WriteAllBytes(zip, Files.Zip("a.txt"));
            Assert.True(clsProject.ExtractFile(zip, target, out msg, true));
            Assert.Equal("content of a.txt", File.ReadAllText(Path.Combine(target, "a.txt")));
        }

        [Fact]
        public void ExtractFileRefusesAnEntryOutsideItsFolder()
        {
            string target = Files.NewFolder(), zip = target + ".zip", msg;
            // The entry's "../" would put the file beside the target folder, not inside it.
            File.WriteAllBytes(zip, Files.Zip("../escaped.txt"));
            Assert.False(clsProject.ExtractFile(zip, target, out msg, true));
            Assert.Contains("outside the target folder", msg);
            // Nothing may be written outside the folder, even though the extraction is refused.
            Assert.False(File.Exists(Path.Combine(Path.GetDirectoryName(target), "escaped.txt")));
        }

        [Fact]
        public void CopyFileCopiesAFolderTreeAndShowsWhyItCannot()
        {
            string source = Files.NewFolder(), dest = Files.NewFolder();
            Directory.CreateDirectory(Path.Combine(source, "x", "y"));
            File.WriteAllText(Path.Combine(source, "x", "y", "f.txt"), "f");
            Assert.True(clsProject.CopyFile(source, dest, false));
            Assert.Equal("f", File.ReadAllText(Path.Combine(dest, "x", "y", "f.txt")));
            // A second copy into the same folder fails because the files already exist and
            // overwrite is false, and exactly one dialog says why.
            Assert.False(Ui.Answer(() => clsProject.CopyFile(source, dest, false)));
            Assert.Single(Ui.Shown);
        }

        /// <summary>
        /// Each row gives an HRESULT and a message; a name quoted in the message is put into the
        /// Persian text, and the original message is returned when no name is quoted or the HRESULT
        /// is not a known one.
        /// </summary>
        [Theory]
        [InlineData(-2147024816, "The file 'a.txt' already exists.", "فایلa.txtوجود دارد.")]
        [InlineData(-2147024894, "Could not find file 'b.txt'.", "فایلb.txtوجود ندارد، لطفا مسیر فایل بررسی شود.")]
        [InlineData(-2147024893, "Could not find a part of the path '/x/y'.", "بخشی از مسیر پیدا نشد.\n/x/y")]
        [InlineData(-2147024829, "The network name cannot be found.", "نام شبکه یافت نمی شود.")]
        [InlineData(-2146233067, "The given path's format is not supported.", "فرمت مسیر داده شده نادرست است.")]
        [InlineData(-2147024894, "no quoted name", "no quoted name")]
        [InlineData(5, "other", "other")]
        public void GetMessageGivesPersianTextForFileErrors(int hresult, string message, string expected)
        {
            // This IOException constructor sets HResult to the given value, which GetMessage is
            // expected to use to pick the text.
            Assert.Equal(expected, clsProject.GetMessage(new IOException(message, hresult)));
        }

        [Fact]
        public void ShowListPutsServerAndStoreFilesSideBySide()
        {
            string server = Files.NewFolder(), store = Files.NewFolder();
            SameFile(server, store, "same.txt");
            Directory.CreateDirectory(Path.Combine(server, "sub"));
            File.WriteAllText(Path.Combine(server, "sub", "changed.txt"), "c");
            Directory.CreateDirectory(Path.Combine(store, "sub"));
            File.WriteAllText(Path.Combine(store, "sub", "changed.txt"), "c");
            // Only the store's copy in the subfolder is older, so that pair counts as changed.
            File.SetLastWriteTime(Path.Combine(store, "sub", "changed.txt"), new DateTime(2020, 1, 1));
            // GetFiles is expected to recurse into the subfolder and return one entry per pair,
            // two in all.
            Assert.Equal(2, clsProject.GetFiles(new DirectoryInfo(server), new DirectoryInfo(store)).Count);
            ListView list = clsProject.ShowList(server, store);
            var colours = list.Items.Cast<ListViewItem>().ToDictionary(i => i.Text, i => i.BackColor);
            // The test expects a green row for a matching pair and a pink row for a changed one,
            // with eight columns.
            Assert.Equal(Color.FromArgb(175, 255, 175), colours["same.txt"]);
            Assert.Equal(Color.FromArgb(255, 180, 225), colours["changed.txt"]);
            Assert.Equal(8, list.Columns.Count);
        }

        [Fact]
        public void PermissionSetNeedsWindowsAccessControl()
        {
            // Directory access rules are a Windows feature, so the test expects the call to throw
            // on its runner.
            Assert.ThrowsAny<Exception>(() => clsProject.PermissionSet("Everyone", FileSystemRights.Read, AccessControlType.Allow,
                                                                        new DirectoryInfo(Files.NewFolder())));
        }
    }
}
