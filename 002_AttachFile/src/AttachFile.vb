Imports System.Data.SqlClient, System.Windows.Forms.ListView
Imports System.IO
''' <summary>
''' ItemCount returns the number of list rows, converted implicitly to a String.
''' </summary>
Public Class AttachFile
    ReadOnly Property ItemCount() As String
        Get
            Return LstFile.Items.Count
        End Get
    End Property
    ''' <summary>
    ''' CodeRemove holds the keys of stored rows the user has deleted, each quoted and followed by a
    ''' comma, for example "'5','7',". Save and SaveEdit drop the trailing comma and use the rest
    ''' inside a DELETE ... IN (...) clause. FillList resets it to empty.
    ''' </summary>
    Public CodeRemove As String

    Private TblFile As String = "tblAttachFile"
    ''' <summary>
    ''' TableFiles names the attachment table. It is concatenated directly into every SELECT, INSERT
    ''' and DELETE the control builds.
    ''' </summary>
    Property TableFiles() As String
        Get
            Return TblFile
        End Get
        Set(ByVal value As String)
            TblFile = value
        End Set
    End Property
    Private TblOwnerFile As String = ""
    ''' <summary>
    ''' TableFilesOwner names the table that SaveNew checks for at least one row before inserting
    ''' anything.
    ''' </summary>
    Property TableFilesOwner() As String
        Get
            Return TblOwnerFile
        End Get
        Set(ByVal value As String)
            TblOwnerFile = value
        End Set
    End Property

    Private FileCode As String = ""
    ''' <summary>
    ''' TableFilesCode is the key column name. SaveEdit and Save use it in their DELETE WHERE
    ''' clause, and the double-click handler uses it when it fetches one stored row.
    ''' </summary>
    Property TableFilesCode() As String
        Get
            Return FileCode
        End Get
        Set(ByVal value As String)
            FileCode = value
        End Set
    End Property

    Private OwnerFileCode As String = ""
    Property TableFilesOwnerCode() As String
        Get
            Return OwnerFileCode
        End Get
        Set(ByVal value As String)
            OwnerFileCode = value
        End Set
    End Property
    Public Enum TypeValue
        int
        Nvarchar
    End Enum
    Private KeyTypeValue As TypeValue = TypeValue.int
    ''' <summary>
    ''' KeyValue decides how key literals are written into SQL text. With int they are bare, as in
    ''' "=5", and Save inserts -1. With Nvarchar they are quoted, as in "=N'5'", and Save inserts
    ''' N'-1'.
    ''' </summary>
    Property KeyValue() As TypeValue
        Get
            Return KeyTypeValue
        End Get
        Set(ByVal value As TypeValue)
            KeyTypeValue = value
        End Set
    End Property
    Class ExtentionCollections
        Private MyFileName As String = ""
        Private MyExtention As String = ""
        Property FileName() As String
            Get
                Return Me.MyFileName
            End Get
            Set(ByVal value As String)
                Me.MyFileName = value
            End Set
        End Property
        Property Extention() As String
            Get
                Return Me.MyExtention
            End Get
            Set(ByVal value As String)
                Me.MyExtention = value
            End Set
        End Property
    End Class
    Dim MyExtentionCollections1 As New List(Of ExtentionCollections)
    Private MyExtention As String = ""
    ''' <summary>
    ''' Extention is a dash-separated list of file extensions, such as "jpg-png", which tsbAdd_Click
    ''' turns into the open dialog's filter. An empty value means all files.
    ''' </summary>
    Public Property Extention() As String
        Get
            Return Me.MyExtention
        End Get
        Set(ByVal value As String)
            MyExtention = value
        End Set
    End Property

    ''' <summary>
    ''' MaxSize is in megabytes. Both the add dialog and the save routines compare file sizes
    ''' against MaxSize * 1024 + 20 kilobytes, which is 51220 KB for the default of 50.
    ''' </summary>
    Private MaxSize As Integer = 50
    Public Property MaxSizeByMB() As Integer
        Get
            Return MaxSize
        End Get
        Set(ByVal value As Integer)
            MaxSize = value

        End Set
    End Property

    Property EnabledAddButton() As Boolean
        Get
            Return tsbAdd.Enabled
        End Get
        Set(ByVal value As Boolean)
            tsbAdd.Enabled = value
        End Set
    End Property

    Property EnabledDelButton() As Boolean
        Get
            Return tsbDel.Enabled
        End Get
        Set(ByVal value As Boolean)
            tsbDel.Enabled = value
        End Set
    End Property
    Property EnabledSaveButton() As Boolean
        Get
            Return tsbSave.Enabled
        End Get
        Set(ByVal value As Boolean)
            tsbSave.Enabled = value
        End Set
    End Property
    Property ShowSaveButton() As Boolean
        Get
            Return tsbSave.Visible
        End Get
        Set(ByVal value As Boolean)
            tsbSave.Visible = value
        End Set
    End Property
    Private ItemsUpdated As Boolean = False
    ''' <summary>
    ''' Setting UpdateItems also enables or disables the Save button, so pending changes and the
    ''' button state always move together.
    ''' </summary>
    Public Property UpdateItems() As Boolean
        Get
            Return ItemsUpdated
        End Get
        Set(ByVal value As Boolean)
            ItemsUpdated = value
            tsbSave.Enabled = ItemsUpdated
        End Set
    End Property

    Private StrCon As String = ""
    ''' <summary>
    ''' Every query opens its own SqlConnection from this string, so it must be set before FillList,
    ''' any save routine or a double-click on a stored file.
    ''' </summary>
    Property ConnectionString() As String
        Get
            Return StrCon
        End Get
        Set(ByVal value As String)
            StrCon = value
        End Set
    End Property

    Public Sub ClearList()
        LstFile.Items.Clear()
    End Sub
    ''' <summary>
    ''' Tries to open every newly added file, meaning any item whose Tag holds a path, for shared
    ''' reading. If another process holds the file in a way that blocks this, the method shows an
    ''' error naming the file, empties the whole list and returns False. Stored rows, whose Tag is
    ''' empty, are skipped.
    ''' </summary>
    Public Function checkOpenFile() As Boolean
        For i As Integer = 0 To LstFile.Items.Count - 1 Step 1
            Dim FileLocation As String = LstFile.Items(i).Tag
            If FileLocation <> "" Then
                Try
                    Dim Fs As New FileStream(LstFile.Items(i).Tag, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
                    Fs.Close()
                Catch ex As Exception
                    MessageBox.Show(" باز است  " & LstFile.Items(i).Tag & " فایل ", "", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.RightAlign)
                    ClearList()
                    Return False
                End Try

            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Runs src against StrCon. Text whose first six non-blank characters spell SELECT, in any
    ''' case, is loaded into a DataTable and returned. Any other text is executed as a non-query and
    ''' Nothing is returned. src must be at least six characters after trimming, or Substring
    ''' throws.
    ''' </summary>
    Public Function QryResult(ByVal src As String) As DataTable

        Dim C As New SqlConnection(StrCon)
        Dim Cmd As New SqlCommand
        ' A CommandTimeout of 0 lets the command wait indefinitely, which large attachment reads
        ' and writes may need.
        Cmd.CommandTimeout = 0
        With Cmd
            .Connection = C
            .CommandText = src
            .CommandType = CommandType.Text
        End With
        C.Open()

        If src.TrimStart().Substring(0, 6).ToUpper = "SELECT" Then
            Dim d As DataTable = New DataTable
            Try
                Dim R As SqlDataReader

                ' CloseConnection ties the connection's lifetime to the reader. The explicit Close
                ' calls afterwards also cover the error path before rethrowing.
                R = Cmd.ExecuteReader(CommandBehavior.CloseConnection)
                d.Load(R)

            Catch ex As SqlException
                C.Close()
                Throw
            End Try
            C.Close()

            Return d

        Else : Try
                Cmd.ExecuteNonQuery()

            Catch ex As Exception
                C.Close()
                Throw
            End Try
            C.Close()

            Return Nothing

        End If

    End Function
    ''' <summary>
    ''' Fills the list from a caller-supplied table whose column 2 is the file name shown as item
    ''' text. Column 0 becomes SubItems(1), the key that tsbDel_Click and the double-click handler
    ''' read back, and column 1 becomes SubItems(2). Tag stays empty, which marks each row as
    ''' already stored. Add and delete are then disabled.
    ''' </summary>
    Public Sub FillList(ByVal dt As DataTable)
        CodeRemove = ""
        ' ListView.Clear removes the columns as well as the items.
        LstFile.Clear()
        Dim FileExtension As String
        For i = 0 To dt.Rows.Count - 1
            LstFile.Items.Add(dt.Rows(i)(2).ToString)
            LstFile.Items(i).SubItems.Add(dt.Rows(i)(0))
            LstFile.Items(i).SubItems.Add(dt.Rows(i)(1))
            ' The icon key is the text after the last dot. For example, "plan.v2.dwg" gives
            ' ".dwg", while a name with no dot such as "README" gives ".README", which then falls
            ' to the ".oth" icon.
            FileExtension = "." + dt.Rows(i)(2).ToString.Split(".")(dt.Rows(i)(2).ToString.Split(".").Length - 1)
            If FileExtension.ToLower = ".pdf" Or FileExtension.ToLower = ".doc" Or FileExtension.ToLower = ".docx" Or FileExtension.ToLower = ".dll" Or FileExtension.ToLower = ".accdb" Or FileExtension.ToLower = ".xls" Or FileExtension.ToLower = ".pptx" Or FileExtension.ToLower = ".ppt" Or FileExtension.ToLower = ".xlsx" Or FileExtension.ToLower = ".bmp" Or FileExtension.ToLower = ".jpg" Or FileExtension.ToLower = ".jpeg" Or FileExtension.ToLower = ".gif" Or FileExtension.ToLower = ".zip" Or FileExtension.ToLower = ".dwg" Or FileExtension.ToLower = ".exe" Or FileExtension.ToLower = ".txt" Or FileExtension.ToLower = ".mdb" Or FileExtension.ToLower = ".dwf" Or FileExtension.ToLower = ".dwfx" Or FileExtension.ToLower = ".ppt" Or FileExtension.ToLower = ".pptx" Or FileExtension.ToLower = ".png" Then
                LstFile.Items(i).ImageKey = FileExtension
            Else
                LstFile.Items(i).ImageKey = ".oth"
            End If
        Next
        LstFile.Enabled = True
        UpdateItems = False
        tsbAdd.Enabled = False
        tsbDel.Enabled = False
    End Sub
    ''' <summary>
    ''' Same as the other FillList, but it loads every row of TblFile itself and leaves the add and
    ''' delete buttons as they are.
    ''' </summary>
    Public Sub FillList()
        CodeRemove = ""
        LstFile.Clear()
        Dim FileExtension As String
        Dim dt As DataTable = QryResult("Select * From " + TblFile)
        For i = 0 To dt.Rows.Count - 1
            LstFile.Items.Add(dt.Rows(i)(2).ToString)
            LstFile.Items(i).SubItems.Add(dt.Rows(i)(0))
            LstFile.Items(i).SubItems.Add(dt.Rows(i)(1))
            ' Assigning ImageKey below replaces this index, so the extension decides the icon.
            LstFile.Items(i).ImageIndex = i
            FileExtension = "." + dt.Rows(i)(2).ToString.Split(".")(dt.Rows(i)(2).ToString.Split(".").Length - 1)
            If FileExtension.ToLower = ".pdf" Or FileExtension.ToLower = ".doc" Or FileExtension.ToLower = ".docx" Or FileExtension.ToLower = ".dll" Or FileExtension.ToLower = ".accdb" Or FileExtension.ToLower = ".xls" Or FileExtension.ToLower = ".pptx" Or FileExtension.ToLower = ".ppt" Or FileExtension.ToLower = ".xlsx" Or FileExtension.ToLower = ".bmp" Or FileExtension.ToLower = ".jpg" Or FileExtension.ToLower = ".jpeg" Or FileExtension.ToLower = ".gif" Or FileExtension.ToLower = ".zip" Or FileExtension.ToLower = ".dwg" Or FileExtension.ToLower = ".exe" Or FileExtension.ToLower = ".txt" Or FileExtension.ToLower = ".mdb" Or FileExtension.ToLower = ".dwf" Or FileExtension.ToLower = ".dwfx" Or FileExtension.ToLower = ".ppt" Or FileExtension.ToLower = ".pptx" Or FileExtension.ToLower = ".png" Then
                LstFile.Items(i).ImageKey = FileExtension
            Else
                LstFile.Items(i).ImageKey = ".oth"

            End If
        Next
        LstFile.Enabled = True
        LstFile.Refresh()
        UpdateItems = False
    End Sub

    ''' <summary>
    ''' Inserts every list item as a new attachment row for OwnerCode, but only when the owner table
    ''' has at least one row. It does not check Tag, so every item must carry a file path, meaning
    ''' the list should hold only newly added files.
    ''' </summary>
    Public Sub SaveNew(ByVal OwnerCode As String)
        If QryResult("SELECT * From " + TblOwnerFile).Rows.Count > 0 Then

            Dim fs As FileStream
            For i As Integer = 0 To LstFile.Items.Count - 1 Step 1
                fs = New FileStream(LstFile.Items(i).Tag, IO.FileMode.OpenOrCreate, IO.FileAccess.Read, IO.FileShare.Read)
                Dim ImageBits(fs.Length) As Byte
                fs.Read(ImageBits, 0, fs.Length)

                Dim fi As FileInfo = New FileInfo(LstFile.Items(i).Tag)
                ' The three values are positional, so the table's insertable columns must be in
                ' the order owner code, file name, file bytes.
                Dim Str As String = "INSERT INTO " + TblFile + " VALUES (@OwnerCode,@FileName,@attach)"

                Dim con As New SqlConnection(StrCon)
                Dim cmdBlob As New SqlCommand(Str, con)
                cmdBlob.CommandTimeout = 0
                Try
                    cmdBlob.Connection.Open()
                    cmdBlob.Parameters.Add("@attach", SqlDbType.VarBinary).Value = ImageBits
                    cmdBlob.Parameters.Add("@OwnerCode", SqlDbType.NVarChar).Value = OwnerCode
                    cmdBlob.Parameters.Add("@FileName", SqlDbType.NVarChar).Value = fi.Name
                    ' The file is inserted only below the size limit. For example, with MaxSize 50
                    ' a 50 MB file is 51200 KB, which is under 51220 KB, so it is written. Larger
                    ' files are skipped silently.
                    If fs.Length / 1024 < MaxSize * 1024 + 20 Then

                        cmdBlob.ExecuteNonQuery()
                    End If
                Finally
                    ' Both the connection and the file handle are closed for each file, whether or
                    ' not the insert ran.
                    cmdBlob.Connection.Close()
                    fs.Close()
                End Try


            Next
        End If
        UpdateItems = False
    End Sub
    ''' <summary>
    ''' Applies the edits made since the last FillList. It first deletes the stored rows whose keys
    ''' were collected in CodeRemove, then inserts only items whose Tag holds a local path under
    ''' OwnerCode. Stored rows left in the list are not touched.
    ''' </summary>
    Public Sub SaveEdit(ByVal OwnerCode As String)

        If CodeRemove <> "" Then
            ' For CodeRemove "'5','7',", Remove strips the trailing comma, so the clause becomes
            ' "in ('5','7')".
            QryResult("DELETE FROM " + TblFile + " WHERE " + TableFilesCode + " in (" + CodeRemove.Remove(CodeRemove.Length - 1) + ")")
        End If

        Dim fs As FileStream
        For i As Integer = 0 To LstFile.Items.Count - 1 Step 1
            If LstFile.Items(i).Tag <> "" Then
                fs = New FileStream(LstFile.Items(i).Tag, IO.FileMode.OpenOrCreate, IO.FileAccess.Read, IO.FileShare.Read)
                Dim ImageBits(fs.Length) As Byte
                fs.Read(ImageBits, 0, fs.Length)

                Dim fi As FileInfo = New FileInfo(LstFile.Items(i).Tag)
                Dim Str As String = "INSERT INTO " + TblFile + " VALUES (@OwnerCode,@FileName,@attach)"

                Dim con As New SqlConnection(StrCon)
                Dim cmdBlob As New SqlCommand(Str, con)
                cmdBlob.CommandTimeout = 0
                Try
                    cmdBlob.Connection.Open()
                    cmdBlob.Parameters.Add("@attach", SqlDbType.VarBinary).Value = ImageBits
                    cmdBlob.Parameters.Add("@OwnerCode", SqlDbType.NVarChar).Value = OwnerCode
                    cmdBlob.Parameters.Add("@FileName", SqlDbType.NVarChar).Value = fi.Name
                    If fs.Length / 1024 < MaxSize * 1024 + 20 Then

                        cmdBlob.ExecuteNonQuery()
                    End If
                Finally
                    cmdBlob.Connection.Close()
                    fs.Close()
                End Try
            End If
        Next

        UpdateItems = False
    End Sub
    ''' <summary>
    ''' Works like SaveEdit, except that new rows get a literal owner code of -1, or N'-1' when
    ''' KeyValue is Nvarchar, instead of a caller-supplied code. This lets the Save button store
    ''' files before any owner exists.
    ''' </summary>
    Public Sub Save()
        If CodeRemove <> "" Then

            QryResult("DELETE FROM " + TblFile + " WHERE " + TableFilesCode + " in (" + CodeRemove.Remove(CodeRemove.Length - 1) + ")")

        End If

        Dim fs As FileStream
        For i As Integer = 0 To LstFile.Items.Count - 1 Step 1
            If LstFile.Items(i).Tag <> "" Then
                fs = New FileStream(LstFile.Items(i).Tag, IO.FileMode.OpenOrCreate, IO.FileAccess.Read, IO.FileShare.Read)
                Dim ImageBits(fs.Length) As Byte
                fs.Read(ImageBits, 0, fs.Length)

                Dim fi As FileInfo = New FileInfo(LstFile.Items(i).Tag)
                Dim Str As String = ""

                If KeyTypeValue = TypeValue.int Then
                    Str = "INSERT INTO " + TblFile + " VALUES (-1,@FileName,@attach)"

                Else : Str = "INSERT INTO " + TblFile + " VALUES (N'-1',@FileName,@attach)"

                End If
                Dim con As New SqlConnection(StrCon)
                Dim cmdBlob As New SqlCommand(Str, con)
                cmdBlob.CommandTimeout = 0
                Try
                    cmdBlob.Connection.Open()
                    cmdBlob.Parameters.Add("@attach", SqlDbType.VarBinary).Value = ImageBits
                    cmdBlob.Parameters.Add("@FileName", SqlDbType.NVarChar).Value = fi.Name
                    If fs.Length / 1024 < MaxSize * 1024 + 20 Then

                        cmdBlob.ExecuteNonQuery()
                    End If
                Finally
                    cmdBlob.Connection.Close()
                    fs.Close()
                End Try
            End If
        Next
        UpdateItems = False
    End Sub
    ''' <summary>
    ''' If the item has a Tag, the local file is opened with its associated program. Otherwise its
    ''' stored row is fetched by the key in SubItems(1), the Temp folder under the startup path is
    ''' emptied, and the bytes from column 3 are written there under the item's file name and then
    ''' opened. Any failure, including having no selected item, ends in a single error message.
    ''' </summary>
    Public Sub LstFile_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LstFile.MouseDoubleClick
        Dim RelatedFiles As DataTable
        Try
            If LstFile.Items(LstFile.SelectedItems(0).Index).Tag <> "" Then

                System.Diagnostics.Process.Start(LstFile.Items(LstFile.SelectedItems(0).Index).Tag)
            Else
                If KeyTypeValue = TypeValue.int Then
                    ' The key text is concatenated into the WHERE clause, bare for int keys and as
                    ' an N'...' literal for Nvarchar keys.
                    RelatedFiles = QryResult("SELECT * FROM " + TblFile + " WHERE (" & FileCode & " =" & LstFile.Items(LstFile.SelectedItems(0).Index).SubItems(1).Text & ")")
                Else
                    RelatedFiles = QryResult("SELECT * FROM " + TblFile + " WHERE (" & FileCode & " =N'" & LstFile.Items(LstFile.SelectedItems(0).Index).SubItems(1).Text & "')")
                End If
                Try
                    ' Errors while clearing old temp files are ignored, so a file still locked by
                    ' a viewer does not stop the new one from opening.
                    If System.IO.Directory.Exists(Application.StartupPath() + "\Temp") Then
                        Dim str() As String = System.IO.Directory.GetFiles(Application.StartupPath() + "\Temp")
                        Dim i As Integer
                        For i = 0 To str.Length - 1
                            System.IO.File.Delete(str(i))
                        Next
                    End If
                Catch ex As Exception
                End Try
                System.IO.Directory.CreateDirectory(Application.StartupPath() + "\Temp")
                Dim TempFolder As String = Path.GetFullPath(Application.StartupPath() + "\Temp")
                ' GetFileName drops any directory part of the item text. The StartsWith check then
                ' rejects a resolved path that does not lie directly under the Temp folder.
                Dim TempFile As String = Path.GetFullPath(Path.Combine(TempFolder, Path.GetFileName(LstFile.Items(LstFile.SelectedItems(0).Index).Text)))
                If Not TempFile.StartsWith(TempFolder.TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase) Then
                    Throw New IOException(TempFile)
                End If
                Using fs As New IO.FileStream(TempFile, IO.FileMode.Create, IO.FileAccess.Write)
                    ' Column 3 of the first returned row must hold the file bytes. If the query
                    ' returns no row, an exception is thrown and the error message is shown.
                    Dim Buffer As Byte() = RelatedFiles.Rows(0)(3)
                    fs.Write(Buffer, 0, Buffer.Length - 1)
                End Using

                System.Diagnostics.Process.Start(TempFile)
            End If

        Catch ex As Exception
            MessageBox.Show(" سیستم نرم افزاری برای اجرای فایل فوق ندارد", "خطا")
        End Try
    End Sub
    ''' <summary>
    ''' Lets the user pick several files and appends each one that fits the size limit as a new
    ''' item. Its Tag holds the full path, which marks it as unsaved for the save routines. Each
    ''' accepted file sets UpdateItems so Save becomes enabled.
    ''' </summary>
    Public Sub tsbAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbAdd.Click
        Dim PreviousFileCount As Integer = LstFile.Items.Count
        Dim fileDialog As New OpenFileDialog
        Dim ExtentionFilter As String = ""

        If Extention <> "" Then
            For i As Integer = 0 To Extention.Split("-").Length - 1 Step 1
                ' For Extention "jpg-png" the loop builds "JPG Files | *.jpg|PNG Files | *.png|",
                ' and the next line removes the trailing bar.
                ExtentionFilter += Extention.Split("-")(i).ToUpper + " Files | *." + Extention.Split("-")(i).ToLower + "|"
            Next
            ExtentionFilter = ExtentionFilter.Remove(ExtentionFilter.Length - 1, 1)
            If ExtentionFilter = " Files | *." Then
                ExtentionFilter = "ALLs File | *.*"
            End If
        Else
            ExtentionFilter = "Alls File | *.*"

        End If

        With fileDialog
            ' A token of "all" produces "ALL Files | *.all", which this replacement turns into an
            ' all-files filter.
            .Filter = ExtentionFilter.Replace("ALL Files | *.all", "All Files | *.*")
            .FilterIndex = 0
            .Title = " انتخاب عکس"
        End With
        fileDialog.Multiselect = True
        If fileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim MyCounter As Integer = 0
            ' i counts from the existing item count. Rejected files increase MyCounter, so i -
            ' MyCounter is the index of the item just added. For example, with 3 existing items
            ' and the second of three picks rejected, the new items land at indexes 3 and 4.
            For i As Integer = PreviousFileCount To fileDialog.FileNames.Length - 1 + PreviousFileCount

                Dim fInfo As New System.IO.FileInfo(fileDialog.FileNames(i - PreviousFileCount))
                ' Rejects files larger than MaxSize * 1024 + 20 KB. The message reports the size
                ' in MB rounded to one decimal place, for example 62914560 bytes shows as 60.
                If fInfo.Length / 1024 > MaxSize * 1024 + 20 Then

                    MessageBox.Show(" ظرفیت فایل " & fInfo.Name & " برابر " & Math.Round(fInfo.Length / CDbl(1024 ^ 2), 1).ToString & " مگابایت است شما حداکثر فایل هایی با ظرف " & MaxSize.ToString & " مگابایت را می توانید ذخیره نمائید", fInfo.Name, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.RtlReading)
                    MyCounter += 1

                Else
                    LstFile.Items.Add(fInfo.Name)
                    LstFile.Items(i - MyCounter).Tag = fInfo.FullName


                    If fInfo.Extension.ToLower = ".pdf" Or fInfo.Extension.ToLower = ".doc" Or fInfo.Extension.ToLower = ".docx" Or fInfo.Extension.ToLower = ".accdb" Or fInfo.Extension.ToLower = ".xls" Or fInfo.Extension.ToLower = ".pptx" Or fInfo.Extension.ToLower = ".ppt" Or fInfo.Extension.ToLower = ".xlsx" Or fInfo.Extension.ToLower = ".bmp" Or fInfo.Extension.ToLower = ".jpg" Or fInfo.Extension.ToLower = ".jpeg" Or fInfo.Extension.ToLower = ".gif" Or fInfo.Extension.ToLower = ".zip" Or fInfo.Extension.ToLower = ".dll" Or fInfo.Extension.ToLower = ".dwg" Or fInfo.Extension.ToLower = ".exe" Or fInfo.Extension.ToLower = ".txt" Or fInfo.Extension.ToLower = ".mdb" Or fInfo.Extension.ToLower = ".dwf" Or fInfo.Extension.ToLower = ".dwfx" Or fInfo.Extension.ToLower = ".ppt" Or fInfo.Extension.ToLower = ".pptx" Or fInfo.Extension.ToLower = ".png" Then
                        LstFile.Items(i - MyCounter).ImageKey = fInfo.Extension
                    Else
                        LstFile.Items(i - MyCounter).ImageKey = ".oth"
                    End If

                    UpdateItems = True
                End If

            Next
        End If
    End Sub


    ''' <summary>
    ''' Removes the first selected item. A stored row, whose Tag is empty, also has its key appended
    ''' to CodeRemove so the next Save or SaveEdit deletes it from the table. With no selection, the
    ''' exception is swallowed and nothing changes.
    ''' </summary>
    Public Sub tsbDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbDel.Click
        Try
            If LstFile.Items(LstFile.SelectedItems(0).Index).Tag = "" Then
                CodeRemove += "'" & LstFile.Items(LstFile.SelectedItems(0).Index).SubItems(1).Text & "',"
                LstFile.SelectedItems(0).Remove()

            Else
                LstFile.SelectedItems(0).Remove()

            End If
            UpdateItems = True
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The drop-down items are indexed by the numeric View value, so their order must match the
    ''' View enum. The cycle runs LargeIcon to SmallIcon to List to Tile and back to LargeIcon, and
    ''' Details also goes to SmallIcon.
    ''' </summary>
    Private Sub tssbView_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tssbView.ButtonClick
        CType(tssbView.DropDownItems(LstFile.View), ToolStripMenuItem).Checked = False
        Me.LstFile.View = IIf(LstFile.View = View.LargeIcon, View.SmallIcon, Val(LstFile.View + 1) Mod 5)
        CType(tssbView.DropDownItems(LstFile.View), ToolStripMenuItem).Checked = True
    End Sub

    ''' <summary>
    ''' Asks for confirmation and then calls Save, so files are stored with the placeholder owner
    ''' code rather than a real owner.
    ''' </summary>
    Public Sub tsbSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbSave.Click
        If MessageBox.Show("آيا از ذخيره فایل ها اطمينان داريد؟", "دخیره", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2, MessageBoxOptions.RtlReading) = Windows.Forms.DialogResult.Yes Then
            Save()
        End If


    End Sub


    ''' <summary>
    ''' Each view menu handler sets one view and checks only its own menu item, keeping the menu
    ''' consistent with what the split button cycles through.
    ''' </summary>
    Private Sub tsmiTitle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmiTitle.Click
        Me.LstFile.View = View.Tile
        Me.tsmiTitle.Checked = True
        Me.tsmiLargeIcon.Checked = False
        Me.tsmiSmallIcon.Checked = False
        Me.tsmiList.Checked = False
        Me.tsmiDetail.Checked = False
    End Sub
    Private Sub tsmiLargeIcon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmiLargeIcon.Click
        Me.LstFile.View = View.LargeIcon
        Me.tsmiTitle.Checked = False
        Me.tsmiLargeIcon.Checked = True
        Me.tsmiSmallIcon.Checked = False
        Me.tsmiList.Checked = False
        Me.tsmiDetail.Checked = False
    End Sub
    Private Sub tsmiSmallIcon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmiSmallIcon.Click
        Me.LstFile.View = View.SmallIcon
        Me.tsmiTitle.Checked = False
        Me.tsmiLargeIcon.Checked = False
        Me.tsmiSmallIcon.Checked = True
        Me.tsmiList.Checked = False
        Me.tsmiDetail.Checked = False
    End Sub
    Private Sub tsmiList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmiList.Click
        Me.LstFile.View = View.List
        Me.tsmiTitle.Checked = False
        Me.tsmiLargeIcon.Checked = False
        Me.tsmiSmallIcon.Checked = False
        Me.tsmiList.Checked = True
        Me.tsmiDetail.Checked = False
    End Sub
    Private Sub tsmiDetail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmiDetail.Click
        Me.LstFile.View = View.Details
        Me.tsmiTitle.Checked = False
        Me.tsmiLargeIcon.Checked = False
        Me.tsmiSmallIcon.Checked = False
        Me.tsmiList.Checked = False
        Me.tsmiDetail.Checked = True
    End Sub
End Class
