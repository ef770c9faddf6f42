Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Answers the dialogs that the code under test shows, as a user at the screen would.</summary>
Module Ui
    Public ReadOnly Shown As New List(Of String)

    ''' <summary>Runs action while a timer hands each modal form that opens to answer (by default Enter on it).</summary>
    Public Sub Answer(ByVal action As Action, Optional ByVal answer As Action(Of Form) = Nothing)
        Dim answered As New HashSet(Of Form)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                       If f.Modal AndAlso f.Visible AndAlso answered.Add(f) Then
                                           Shown.Add(TextOf(f))
                                           If answer Is Nothing Then Enter(f) Else answer(f)
                                       End If
                                   Next
                               End Sub
        Shown.Clear()
        timer.Start()
        Try
            action()
        Finally
            timer.Dispose()
            Application.DoEvents()
        End Try
    End Sub

    ''' <summary>Enter on the form: its default button (or OK) is pressed; with none it is closed.</summary>
    Public Sub Enter(ByVal f As Form)
        If f.AcceptButton Is Nothing Then
            Dim ok As Button = All(f).OfType(Of Button).FirstOrDefault(Function(b) b.Text = "OK")
            If ok Is Nothing Then f.Close() Else ok.PerformClick()
        Else
            GetType(Form).GetMethod("ProcessDialogKey", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, New Object() {Keys.Enter})
        End If
    End Sub

    ''' <summary>Types path into a file dialog's file name box before Enter; other dialogs just get Enter.</summary>
    Public Function FileName(ByVal path As String) As Action(Of Form)
        Return Sub(f)
                   For Each box As ComboBox In All(f).OfType(Of ComboBox)()
                       If box.GetType() Is GetType(ComboBox) AndAlso box.DropDownStyle = ComboBoxStyle.DropDown Then box.Text = path
                   Next
                   Enter(f)
               End Sub
    End Function

    Public Function All(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(child) All(child).Concat({child}))
    End Function

    Public Function TextOf(ByVal c As Control) As String
        Return c.Text & " " & String.Join(" ", All(c).Select(Function(child) child.Text))
    End Function

    Public Function Find(Of T As Control)(ByVal c As Control, ByVal name As String) As T
        Return CType(c.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>A click on a control, as the mouse gives it.</summary>
    Public Sub Click(ByVal c As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, New Object() {EventArgs.Empty})
    End Sub

    Public Function NewFile(ByVal name As String, ByVal bytes As Byte()) As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        File.WriteAllBytes(Path.Combine(folder, name), bytes)
        Return Path.Combine(folder, name)
    End Function
End Module
