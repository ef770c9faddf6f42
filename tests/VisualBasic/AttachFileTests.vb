''' <summary>The AttachFile control as a form hosts it, on the SQL Server stand-in's tblAttachFile.</summary>
Public Class AttachFileTests
    Implements IDisposable

    Private ReadOnly host As New Form
    ''' <summary>
    ''' The server address is read from an environment variable, so the tests run against whichever
    ''' server it names.
    ''' </summary>
    Private ReadOnly attach As New AttachFile.AttachFile With {.TableFilesCode = "Code", .ShowSaveButton = True,
        .ConnectionString = "Data Source=" & Environment.GetEnvironmentVariable("SQLSERVER_STANDIN") & ";Initial Catalog=Store;User ID=sa;Password=sa"}

    Public Sub New()
        host.Controls.Add(attach)
        host.Show()
        ' xUnit builds a new instance for each test, so each test starts with an empty table. Ui
        ' disables parallel runs, so no two tests use the table at once.
        attach.QryResult("DELETE FROM tblAttachFile")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        host.Dispose()
    End Sub

    Private ReadOnly Property List As ListView
        Get
            Return Find(Of ListView)(attach, "LstFile")
        End Get
    End Property

    Private Sub Add(ByVal path As String)
        ' Runs the add handler and answers its file dialog by typing path and pressing Enter.
        Answer(Sub() attach.tsbAdd_Click(Nothing, EventArgs.Empty), FileName(path))
    End Sub

    ''' <summary>Double click on the item: a stored file is written to Temp and handed to Process.Start, which
    ''' under Mono 6.8 reaches no file opener, so the control says that no program opens it.</summary>
    Private Function Open(ByVal index As Integer) As String
        List.Items(index).Selected = True
        ' Exactly one message box must show, and its text must begin with the given prefix.
        Answer(Sub() attach.LstFile_MouseDoubleClick(List, New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0)))
        Assert.StartsWith("خطا", Shown.Single())
        ' The handler wrote the stored file under Temp beside the executable, named as the item,
        ' so callers can compare its bytes.
        Return Path.Combine(Application.StartupPath, "Temp", List.Items(index).Text)
    End Function

    <Fact>
    Public Sub AFileAddedAndSavedComesBackFromTheTableAsTheSameBytes()
        ' Values run from 0 to 250 and then wrap (i = 251 gives 0), so a shifted or cut copy fails
        ' the comparison.
        Dim bytes As Byte() = Enumerable.Range(0, 30000).Select(Function(i) CByte(i Mod 251)).ToArray()
        Add(NewFile("report.pdf", bytes))
        Assert.Equal("1", attach.ItemCount)
        Assert.Equal(".pdf", List.Items(0).ImageKey)
        attach.Save()
        attach.FillList()
        Assert.Equal("report.pdf", List.Items(0).Text)
        Assert.Equal("-1", List.Items(0).SubItems(2).Text)
        Assert.Equal(bytes, File.ReadAllBytes(Open(0)))
    End Sub

    <Fact>
    Public Sub SaveNewAndSaveEditStoreTheFilesUnderTheirOwner()
        Add(NewFile("a.txt", {1, 2, 3}))
        attach.TableFilesOwner = "tblAttachFile"
        attach.Save()
        ' Save, SaveNew and SaveEdit each add a row for the one listed file. Read back by Code,
        ' the rows carry the owners -1, owner7 and owner8.
        attach.SaveNew("owner7")
        attach.SaveEdit("owner8")
        Dim owners = attach.QryResult("SELECT OwnerCode FROM tblAttachFile ORDER BY Code").Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString())
        Assert.Equal({"-1", "owner7", "owner8"}, owners)
        ' This overload lists only the rows of the given query result.
        attach.FillList(attach.QryResult("SELECT * FROM tblAttachFile WHERE OwnerCode = N'owner8'"))
        Assert.Equal("a.txt", List.Items(0).Text)
        Assert.Equal(New Byte() {1, 2, 3}, File.ReadAllBytes(Open(0)))
    End Sub

    <Fact>
    Public Sub AStoredFileRemovedFromTheListIsDeletedByTheNextSave()
        Add(NewFile("x.zip", {9}))
        Add(NewFile("y.doc", {8}))
        attach.Save()
        attach.FillList()
        Assert.Equal(".zip", List.Items(0).ImageKey)
        List.Items(0).Selected = True
        attach.tsbDel_Click(Nothing, EventArgs.Empty)
        ' With an unknown code column Save throws and both rows stay, so the removal is applied
        ' only by a later save that succeeds.
        attach.TableFilesCode = "NoSuchColumn"
        Assert.ThrowsAny(Of Exception)(Sub() attach.Save())
        Assert.Equal(2, attach.QryResult("SELECT FileName FROM tblAttachFile").Rows.Count)
        attach.TableFilesCode = "Code"
        attach.Save()
        Assert.Equal({"y.doc"}, attach.QryResult("SELECT FileName FROM tblAttachFile").Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString()))
    End Sub

    <Fact>
    Public Sub AFileOverTheSizeLimitOrOfAnotherTypeIsNotAdded()
        attach.MaxSizeByMB = 0
        ' New Byte(30000) {} holds 30001 bytes, which is over a 0 MB limit. Shown(0) is the file
        ' dialog and Shown(1) is the message naming the file.
        Add(NewFile("big.txt", New Byte(30000) {}))
        Assert.Equal("0", attach.ItemCount)
        Assert.Contains("big.txt", Shown(1))
        attach.Extention = "txt-pdf"
        Dim types As String() = Nothing
        ' The answer reads the drop-down list of file types and closes the dialog. "txt-pdf" gives
        ' one entry per extension, each with a trailing space.
        Answer(Sub() attach.tsbAdd_Click(Nothing, EventArgs.Empty),
               Sub(f)
                   types = All(f).OfType(Of ComboBox).Where(Function(b) b.DropDownStyle = ComboBoxStyle.DropDownList).First().Items.Cast(Of Object).Select(Function(o) o.ToString()).ToArray()
                   f.Close()
               End Sub)
        Assert.Equal({"TXT Files ", "PDF Files "}, types)
    End Sub

    <Fact>
    Public Sub CheckOpenFileClearsTheListWhenAFileCannotBeRead()
        Dim path As String = NewFile("gone.txt", {1})
        Add(path)
        Assert.True(attach.checkOpenFile())
        File.Delete(path)
        Dim ok As Boolean
        ' Once the file is gone the check fails, empties the list and shows a single message.
        Answer(Sub() ok = attach.checkOpenFile())
        Assert.False(ok)
        Assert.Equal("0", attach.ItemCount)
        Assert.Single(Shown)
    End Sub

    <Fact>
    Public Sub TheSplitButtonCyclesTheViewsAndTheMenuPicksOne()
        Dim strip As ToolStrip = Find(Of ToolStrip)(attach, "ToolStrip1")
        Dim split As ToolStripSplitButton = CType(strip.Items("tssbView"), ToolStripSplitButton)
        Dim seen As New List(Of View)
        For i As Integer = 1 To 4
            split.PerformButtonClick()
            seen.Add(List.View)
            ' DropDownItems is indexed by the View value, so the menu must follow the enum order.
            ' Details, value 1, is the second item, and Tile, value 4, is the fifth.
            Assert.True(CType(split.DropDownItems(List.View), ToolStripMenuItem).Checked)
        Next
        Assert.Equal(New View() {View.Tile, View.LargeIcon, View.SmallIcon, View.List}, seen.ToArray())
        split.DropDownItems("tsmiDetail").PerformClick()
        Assert.Equal(View.Details, List.View)
        Assert.Equal({False, True, False, False, False}, split.DropDownItems.Cast(Of ToolStripMenuItem).Select(Function(m) m.Checked))
    End Sub
End Class
