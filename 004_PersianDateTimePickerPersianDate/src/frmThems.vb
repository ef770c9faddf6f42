Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO

Public Class frmThems
    ''' <summary>
    ''' Holds the control clicked most recently inside pnlMain. The colour buttons change this
    ''' control, so until the first click they act on the bare Control created here.
    ''' </summary>
    Dim SelectedControl As New Control
    ''' <summary>
    ''' Working copy of the theme. Open replaces it, and both Save and Close hand it this form
    ''' through setColor first. Theme stays as it was until Close copies this into it.
    ''' </summary>
    Dim newTheme As New clsTheme
    ''' <summary>
    ''' ChangeThemes reads this when the form is built and again on Load. Only btnClose_Click sets
    ''' it, from newTheme, so a caller reads it after the form closes to get the chosen theme.
    ''' </summary>
    Public Theme As New clsTheme
    Public Sub New()


        InitializeComponent()
        ' Hooks pnlMain and every control nested in it, at any depth, so clicking any of them
        ' makes that control the SelectedControl.
        AddClickHandler(Me.pnlMain)
        ' Numbers the cells from 31 downwards. Starting at index 8 of pnlMain.Controls, each
        ' control whose name is under four characters gets the next number. The first such control
        ' reads 31 and the thirty-first reads 1; any later match keeps its text because count has
        ' reached 0.
        Dim count As Integer = 31

        For index As Integer = 8 To Me.pnlMain.Controls.Count - 1
            If (Me.pnlMain.Controls(index).Name.Length < 4) And count > 0 Then
                Me.pnlMain.Controls(index).Text = count.ToString
                count -= 1
            End If
        Next
        ' Applies the default Theme as soon as the controls exist.
        ChangeThemes(Theme)

    End Sub
    Private Sub AddClickHandler(ByVal ctrl As Control)
        AddHandler ctrl.Click, AddressOf mainPanel_Click
        For i As Integer = 0 To ctrl.Controls.Count - 1
            AddClickHandler(ctrl.Controls(i))
        Next
    End Sub
    Private Sub mainPanel_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' sender is the control whose own Click fired, because each control got its own handler; a
        ' click on a child is not passed on to its parent here.
        SelectedControl = CType(sender, Control)

    End Sub


    Private Sub btnBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackColor.Click
        Dim objColor As New ColorDialog()
        If (objColor.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            SelectedControl.BackColor = objColor.Color
            ' A name under four characters picks out cells such as l5 or l12, not lblYear or
            ' pnlLine1. l36 and l37 are left out so they keep their own colours; any other such
            ' cell passes the new colour to all cells through lblDays_BackColorChanged.
            If (SelectedControl.Name.Length < 4) And (Not (SelectedControl.Name = "l36")) And (Not (SelectedControl.Name = "l37")) Then
                lblDays_BackColorChanged(SelectedControl, Nothing)
            End If
        End If
    End Sub

    Private Sub btnForeColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnForeColor.Click
        Dim objColor As New ColorDialog()
        If (objColor.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            SelectedControl.ForeColor = objColor.Color
            ' Same rule as the back colour: a short-named cell other than l36 and l37 passes its
            ' new fore colour to every such cell.
            If (SelectedControl.Name.Length < 4) And (Not (SelectedControl.Name = "l36")) And (Not (SelectedControl.Name = "l37")) Then
                lblDays_ForeColorChanged(SelectedControl, Nothing)
            End If
        End If
    End Sub

    Private Sub BtnImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnImage.Click
        Dim objImage As New OpenFileDialog()
        objImage.Filter = "Images(*.bmp;*.jpg;*.jpeg;*.gif;*.png)|*.bmp;*.jpg;*.jpeg;*.gif;*.png"
        If (objImage.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            ' The picture goes straight onto pnlMain; cancelling the dialog leaves the current
            ' picture in place.
            Me.pnlMain.BackgroundImage = Image.FromFile(objImage.FileName)
        End If
    End Sub

    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        ' Open returns Nothing on cancel or on any read error, and in that case the working theme
        ' and the form stay as they were.
        Dim openedTheme As clsTheme = Open()
        If openedTheme IsNot Nothing Then
            newTheme = openedTheme
            ChangeThemes(newTheme)
        End If
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' setColor gets this form before the theme is written, in the same way btnClose_Click
        ' calls it before publishing the theme.
        newTheme.setColor(Me)
        Save(newTheme)
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        newTheme.setColor(Me)
        ' Only this path publishes the edited theme; btnCancel_Click closes without touching
        ' Theme.
        Theme = newTheme
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Copies each colour in the theme onto its control. Setting colours on the day cells also
    ''' raises their ColorChanged handlers, which copy the same lblDays colour over every
    ''' short-named cell except l36 and l37. So the result does not depend on the order of these
    ''' lines.
    ''' </summary>
    Public Sub ChangeThemes(ByVal themes As clsTheme)
        Me.pnlHeder.BackColor = themes.pnlHederBC
        Me.pnlHeder.ForeColor = themes.pnlHederFC
        Me.pnlMain.BackColor = themes.pnlMainBC
        Me.pnlMain.ForeColor = themes.pnlMainFC
        Me.lblMonth.BackColor = themes.lblMonthBC
        Me.lblMonth.ForeColor = themes.lblMonthFC
        Me.lblYear.BackColor = themes.lblYearBC
        Me.lblYear.ForeColor = themes.lblYearFC
        Me.lblWeek.BackColor = themes.lblWeekBC
        Me.lblWeek.ForeColor = themes.lblWeekFC
        Me.lblToday.BackColor = themes.lblTodayBC
        Me.lblToday.ForeColor = themes.lblTodayFC
        Me.lblTodayValue.BackColor = themes.lblTodayValueBC
        Me.lblTodayValue.ForeColor = themes.lblTodayValueFC
        Me.pnlLine1.BackColor = themes.pnlLine1BC
        Me.pnlLine2.BackColor = themes.pnlLine2BC
        Me.btnNext.BackColor = themes.btnNextBC
        Me.btnNext.ForeColor = themes.btnNextFC
        Me.btnPrevious.BackColor = themes.btnPreviousBC
        Me.btnPrevious.ForeColor = themes.btnPreviousFC

        ' l36 takes the select colours and l37 the today colours. Both are set again further down
        ' with the same values.
        Me.l36.BackColor = themes.selectColorBC
        Me.l36.ForeColor = themes.selectColorFC
        Me.l37.BackColor = themes.todayColorBC
        Me.l37.ForeColor = themes.todayColorFC

        Me.l1.BackColor = themes.lblDaysBC
        Me.l2.BackColor = themes.lblDaysBC
        Me.l3.BackColor = themes.lblDaysBC
        Me.l4.BackColor = themes.lblDaysBC
        Me.l5.BackColor = themes.lblDaysBC
        Me.l6.BackColor = themes.lblDaysBC
        Me.l7.BackColor = themes.lblDaysBC
        Me.l8.BackColor = themes.lblDaysBC
        Me.l9.BackColor = themes.lblDaysBC
        Me.l10.BackColor = themes.lblDaysBC
        Me.l11.BackColor = themes.lblDaysBC
        Me.l12.BackColor = themes.lblDaysBC
        Me.l13.BackColor = themes.lblDaysBC

        Me.l14.BackColor = themes.lblDaysBC
        Me.l15.BackColor = themes.lblDaysBC
        Me.l16.BackColor = themes.lblDaysBC
        Me.l17.BackColor = themes.lblDaysBC
        Me.l18.BackColor = themes.lblDaysBC
        Me.l19.BackColor = themes.lblDaysBC
        Me.l20.BackColor = themes.lblDaysBC
        Me.l21.BackColor = themes.lblDaysBC
        Me.l22.BackColor = themes.lblDaysBC
        Me.l23.BackColor = themes.lblDaysBC
        Me.l24.BackColor = themes.lblDaysBC
        Me.l25.BackColor = themes.lblDaysBC
        Me.l26.BackColor = themes.lblDaysBC
        Me.l27.BackColor = themes.lblDaysBC
        Me.l28.BackColor = themes.lblDaysBC
        Me.l29.BackColor = themes.lblDaysBC
        Me.l30.BackColor = themes.lblDaysBC
        Me.l31.BackColor = themes.lblDaysBC
        Me.l32.BackColor = themes.lblDaysBC
        Me.l33.BackColor = themes.lblDaysBC
        Me.l34.BackColor = themes.lblDaysBC
        Me.l35.BackColor = themes.lblDaysBC

        Me.l36.BackColor = themes.selectColorBC
        Me.l37.BackColor = themes.todayColorBC
        Me.l38.BackColor = themes.lblDaysBC
        Me.l39.BackColor = themes.lblDaysBC
        Me.l40.BackColor = themes.lblDaysBC
        Me.l41.BackColor = themes.lblDaysBC
        Me.l42.BackColor = themes.lblDaysBC
        '---------------------------------------------------------------------------------------
        Me.l1.ForeColor = themes.lblDaysFC
        Me.l2.ForeColor = themes.lblDaysFC
        Me.l3.ForeColor = themes.lblDaysFC
        Me.l4.ForeColor = themes.lblDaysFC
        Me.l5.ForeColor = themes.lblDaysFC
        Me.l6.ForeColor = themes.lblDaysFC
        Me.l7.ForeColor = themes.lblDaysFC
        Me.l8.ForeColor = themes.lblDaysFC
        Me.l9.ForeColor = themes.lblDaysFC
        Me.l10.ForeColor = themes.lblDaysFC
        Me.l11.ForeColor = themes.lblDaysFC
        Me.l12.ForeColor = themes.lblDaysFC
        Me.l13.ForeColor = themes.lblDaysFC

        Me.l14.ForeColor = themes.lblDaysFC
        Me.l15.ForeColor = themes.lblDaysFC
        Me.l16.ForeColor = themes.lblDaysFC
        Me.l17.ForeColor = themes.lblDaysFC
        Me.l18.ForeColor = themes.lblDaysFC
        Me.l19.ForeColor = themes.lblDaysFC
        Me.l20.ForeColor = themes.lblDaysFC
        Me.l21.ForeColor = themes.lblDaysFC
        Me.l22.ForeColor = themes.lblDaysFC
        Me.l23.ForeColor = themes.lblDaysFC
        Me.l24.ForeColor = themes.lblDaysFC
        Me.l25.ForeColor = themes.lblDaysFC
        Me.l26.ForeColor = themes.lblDaysFC
        Me.l27.ForeColor = themes.lblDaysFC
        Me.l28.ForeColor = themes.lblDaysFC
        Me.l29.ForeColor = themes.lblDaysFC
        Me.l30.ForeColor = themes.lblDaysFC
        Me.l31.ForeColor = themes.lblDaysFC
        Me.l32.ForeColor = themes.lblDaysFC
        Me.l33.ForeColor = themes.lblDaysFC
        Me.l34.ForeColor = themes.lblDaysFC
        Me.l35.ForeColor = themes.lblDaysFC

        Me.l36.ForeColor = themes.selectColorFC
        Me.l37.ForeColor = themes.todayColorFC
        Me.l38.ForeColor = themes.lblDaysFC
        Me.l39.ForeColor = themes.lblDaysFC
        Me.l40.ForeColor = themes.lblDaysFC
        Me.l41.ForeColor = themes.lblDaysFC
        Me.l42.ForeColor = themes.lblDaysFC
        ' The picture comes from the theme as well, so a theme without one clears any picture
        ' chosen with BtnImage.
        Me.pnlMain.BackgroundImage = themes.pnlMainImage

    End Sub

    Private Sub frmThems_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Repeats the constructor's ChangeThemes, so a Theme assigned by the caller after New is
        ' applied before the form appears.
        ChangeThemes(Theme)
    End Sub
    Public Sub Save(ByVal thm As clsTheme)
        ' Writes the theme with BinaryFormatter only when the user confirms a .thm path;
        ' cancelling writes nothing.
        Dim formatter As New BinaryFormatter
        Dim sfd As New SaveFileDialog
        sfd.Filter = "Themes Persian Calender(*.thm)|*.thm"
        If (sfd.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            Dim themeFile As New System.IO.FileStream(sfd.FileName, System.IO.FileMode.OpenOrCreate, IO.FileAccess.Write)
            formatter.Serialize(themeFile, thm)
            themeFile.Close()
        End If

    End Sub
    Public Function Open() As clsTheme
        Dim formatter As New BinaryFormatter
        Dim ofd As New OpenFileDialog
        ' The binder must be set before Deserialize so that each type named in the file passes
        ' through ThemeBinder.BindToType. That method throws on anything other than clsTheme,
        ' Color or Bitmap.
        formatter.Binder = New ThemeBinder()

        ofd.Filter = "Themes Persian Calender(*.thm)|*.thm"
        If (ofd.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            Try
                ' Using closes the stream even when Deserialize or the cast throws.
                Using themeFile As New System.IO.FileStream(ofd.FileName, FileMode.Open, FileAccess.Read)
                    Open = CType(formatter.Deserialize(themeFile), clsTheme)
                End Using
            Catch ex As Exception
                ' Any failure, including a type rejected by ThemeBinder or an object that is not a
                ' clsTheme, is shown to the user and turned into Nothing rather than passed up.
                MessageBox.Show(ex.Message)
                Open = Nothing
            End Try
        Else
            ' Cancelling the dialog also yields Nothing, which btnOpen_Click treats as no change.
            Open = Nothing
        End If
    End Function

    ''' <summary>Lets a theme file hold only what Save writes: a clsTheme, its colours and its picture.</summary>
    Private Class ThemeBinder
        Inherits System.Runtime.Serialization.SerializationBinder

        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            ' Matches on the type's full name alone and ignores assemblyName. For example, a
            ' stream naming System.Drawing.Bitmap resolves to GetType(Bitmap), while any name
            ' outside these three reaches the Throw.
            For Each allowed As Type In {GetType(clsTheme), GetType(Color), GetType(Bitmap)}
                If allowed.FullName = typeName Then Return allowed
            Next
            Throw New System.Runtime.Serialization.SerializationException("A theme file cannot hold " & typeName & ".")
        End Function
    End Class

    ''' <summary>
    ''' Copies the sender's fore colour to every pnlMain control whose name is under four
    ''' characters, except l36 and l37. sender must be a Label, because it is cast to one.
    ''' </summary>
    Private Sub lblDays_ForeColorChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles l41.ForeColorChanged, l40.ForeColorChanged, l39.ForeColorChanged, l31.ForeColorChanged, l32.ForeColorChanged, l33.ForeColorChanged, l34.ForeColorChanged, l35.ForeColorChanged, l38.ForeColorChanged, l42.ForeColorChanged, l1.ForeColorChanged, l2.ForeColorChanged, l3.ForeColorChanged, l4.ForeColorChanged, l5.ForeColorChanged, l6.ForeColorChanged, l7.ForeColorChanged, l8.ForeColorChanged, l9.ForeColorChanged, l10.ForeColorChanged, l11.ForeColorChanged, l12.ForeColorChanged, l13.ForeColorChanged, l14.ForeColorChanged, l15.ForeColorChanged, l16.ForeColorChanged, l17.ForeColorChanged, l18.ForeColorChanged, l19.ForeColorChanged, l20.ForeColorChanged, l21.ForeColorChanged, l22.ForeColorChanged, l23.ForeColorChanged, l24.ForeColorChanged, l25.ForeColorChanged, l26.ForeColorChanged, l27.ForeColorChanged, l28.ForeColorChanged, l29.ForeColorChanged, l30.ForeColorChanged
        ' Walks only the direct children of pnlMain, so a short-named control nested deeper is not
        ' coloured.
        For index As Integer = 0 To Me.pnlMain.Controls.Count - 1
            If (Me.pnlMain.Controls(index).Name.Length < 4) And (Not (Me.pnlMain.Controls(index).Name = "l36")) And (Not (Me.pnlMain.Controls(index).Name = "l37")) Then
                Me.pnlMain.Controls(index).ForeColor = CType(sender, Label).ForeColor
            End If
        Next

    End Sub
    ''' <summary>
    ''' Same spread as the fore colour handler, but for BackColor. l36 and l37 are absent from the
    ''' Handles list and skipped in the loop, so their select and today colours survive.
    ''' </summary>
    Private Sub lblDays_BackColorChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles l41.BackColorChanged, l40.BackColorChanged, l39.BackColorChanged, l35.BackColorChanged, l34.BackColorChanged, l42.BackColorChanged, l23.BackColorChanged, l24.BackColorChanged, l25.BackColorChanged, l26.BackColorChanged, l38.BackColorChanged, l30.BackColorChanged, l31.BackColorChanged, l32.BackColorChanged, l33.BackColorChanged, l5.BackColorChanged, l6.BackColorChanged, l7.BackColorChanged, l8.BackColorChanged, l9.BackColorChanged, l10.BackColorChanged, l11.BackColorChanged, l12.BackColorChanged, l13.BackColorChanged, l14.BackColorChanged, l15.BackColorChanged, l16.BackColorChanged, l17.BackColorChanged, l18.BackColorChanged, l19.BackColorChanged, l20.BackColorChanged, l21.BackColorChanged, l22.BackColorChanged, l29.BackColorChanged, l28.BackColorChanged, l27.BackColorChanged, l1.BackColorChanged, l2.BackColorChanged, l3.BackColorChanged, l4.BackColorChanged
        For index As Integer = 0 To Me.pnlMain.Controls.Count - 1
            If (Me.pnlMain.Controls(index).Name.Length < 4) And (Not (Me.pnlMain.Controls(index).Name = "l36")) And (Not (Me.pnlMain.Controls(index).Name = "l37")) Then
                Me.pnlMain.Controls(index).BackColor = CType(sender, Label).BackColor
            End If
        Next

    End Sub
End Class
