Imports PersianDateTimePicker.PersianDateTimePicker

''' <summary>The theme dialog frmThems and clsTheme, as the date picker uses them.</summary>
Public Class ThemeTests
    Private Shared Function Colours(ByVal theme As clsTheme) As Object()
        ' Only Color fields are taken. Both sides of a comparison come from the same reflection
        ' over clsTheme, so the arrays line up field by field.
        Return GetType(clsTheme).GetFields().Where(Function(f) f.FieldType Is GetType(Color)).Select(Function(f) f.GetValue(theme)).ToArray()
    End Function

    ''' <summary>Picks a part of the preview and gives it the colour that the colour dialog returns.</summary>
    Private Shared Function SetColour(ByVal frm As frmThems, ByVal part As String, ByVal button As String) As Control
        ' Clicking the part selects it in the preview. The button then opens a colour dialog that
        ' Answer accepts with Enter, and the control is returned so its new colour can be read.
        Dim c As Control = Find(Of Control)(frm, part)
        Click(c)
        Answer(Sub() Find(Of Button)(frm, button).PerformClick())
        Return c
    End Function

    <Fact>
    Public Sub TheDefaultThemeAndEachPresetAreBuilt()
        ' The parameterless constructor must give the same colours as the first named preset.
        Assert.Equal(Colours(New clsTheme("پیش_فرض")), Colours(New clsTheme()))
        Assert.NotNull(New clsTheme().pnlMainImage)
        Dim headers = {"پیش_فرض", "سبز", "آبی", "صورتی", "نارنجی"}.Select(Function(name) New clsTheme(name).pnlHederBC.ToArgb())
        ' The colours are compared as ARGB values because Color equality also compares names, so
        ' Color.Khaki would not equal the same colour built by FromArgb.
        Assert.Equal({Color.Khaki, Color.Green, Color.FromArgb(4, 86, 238), Color.FromArgb(255, 128, 255), Color.FromArgb(255, 192, 128)}.Select(Function(c) c.ToArgb()), headers)
        Dim unknown As New clsTheme("unknown")
        ' A name that matches no preset leaves every colour as Color.Empty and gives no background
        ' image.
        Assert.All(Colours(unknown), Sub(c) Assert.Equal(Color.Empty, c))
        Assert.Null(unknown.pnlMainImage)
    End Sub

    <Fact>
    Public Sub ColoursSetOnPickedPartsComeBackInThemeOnClose()
        Using frm As New frmThems()
            frm.Show()
            Dim month As Control = SetColour(frm, "lblMonth", "btnForeColor")
            Dim week As Control = SetColour(frm, "lblWeek", "btnBackColor")
            ' This proves the dialog changed the month colour away from its default Blue.
            Assert.NotEqual(Color.Blue, month.ForeColor)
            Answer(Sub() Find(Of Button)(frm, "btnClose").PerformClick())
            ' Answer clears Shown first, so closing must show exactly two modal forms.
            Assert.Equal(2, Shown.Count)
            Assert.Equal(month.ForeColor, frm.Theme.lblMonthFC)
            Assert.Equal(week.BackColor, frm.Theme.lblWeekBC)
            ' An untouched part keeps its default colour in the returned theme.
            Assert.Equal(Color.Black, frm.Theme.lblDaysFC)
        End Using
    End Sub

    <Fact>
    Public Sub CancelLeavesTheTheme()
        Using frm As New frmThems()
            frm.Show()
            SetColour(frm, "lblMonth", "btnForeColor")
            Find(Of Button)(frm, "btnCancel").PerformClick()
            ' Cancel discards the preview change, and the theme keeps Blue.
            Assert.Equal(Color.Blue, frm.Theme.lblMonthFC)
        End Using
    End Sub

    <Fact>
    Public Sub AThemeIsSavedToAThmFileAndOpenedAgain()
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".thm")
        Dim colour As Color
        Using frm As New frmThems()
            frm.Show()
            colour = SetColour(frm, "pnlHeder", "btnBackColor").BackColor
            Answer(Sub() Find(Of Button)(frm, "btnSave").PerformClick(), FileName(file))
        End Using
        Assert.True(IO.File.Exists(file))
        Using frm As New frmThems()
            frm.Show()
            ' The header is reset to Khaki so that only the file can bring the saved colour back.
            ' The later assert checks that the saved colour differs from Khaki.
            Find(Of Control)(frm, "pnlHeder").BackColor = Color.Khaki
            Answer(Sub() Find(Of Button)(frm, "btnOpen").PerformClick(), FileName(file))
            Assert.Equal(colour, Find(Of Control)(frm, "pnlHeder").BackColor)
            Assert.NotEqual(Color.Khaki, colour)
        End Using
    End Sub

    ''' <summary>Something else saved with a .thm name; it counts the times it is built from a file.</summary>
    <Serializable>
    Public Class NotATheme
        Public Shared Built As Integer

        <Runtime.Serialization.OnDeserialized>
        Private Sub Deserialized(ByVal context As Runtime.Serialization.StreamingContext)
            ' Counts the objects built from a stream. The test expects 0, showing the file is
            ' refused without creating a NotATheme.
            Built += 1
        End Sub
    End Class

    <Fact>
    Public Sub AFileThatHoldsNoThemeIsRefusedWithAMessage()
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".thm")
        Using stream As New FileStream(file, FileMode.Create)
            ' Call is needed in Visual Basic to invoke a method directly on a New expression.
            Call New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Serialize(stream, New NotATheme())
        End Using
        Using frm As New frmThems()
            frm.Show()
            Answer(Sub() Find(Of Button)(frm, "btnOpen").PerformClick(), FileName(file))
            ' The two forms are the file dialog and then the refusal message, and the header keeps
            ' Khaki.
            Assert.Equal(2, Shown.Count)
            Assert.Equal(0, NotATheme.Built)
            Assert.Equal(Color.Khaki, Find(Of Control)(frm, "pnlHeder").BackColor)
        End Using
    End Sub

    <Fact>
    Public Sub SetColorReadsTheCalendarForm()
        Dim theme As New clsTheme("unknown")
        Using calendar As New frmCalendar()
            ' setColor fills the empty theme from the calendar form's controls, which must yield
            ' exactly the default theme's colours. Answer accepts any modal form that appears.
            Answer(Sub() theme.setColor(calendar))
        End Using
        Assert.Equal(Colours(New clsTheme()), Colours(theme))
    End Sub

    <Fact>
    Public Sub ChangeThemesShowsTheDayBackColour()
        Dim theme As New clsTheme("سبز") With {.lblDaysBC = Color.Pink}
        Using frm As New frmThems()
            frm.ChangeThemes(theme)
            ' l1 and l42 take lblDaysBC, while l36 and l37 keep the green preset's own colours.
            Assert.Equal(Color.Pink, Find(Of Control)(frm, "l1").BackColor)
            Assert.Equal(Color.Pink, Find(Of Control)(frm, "l42").BackColor)
            Assert.Equal(Color.GreenYellow, Find(Of Control)(frm, "l36").BackColor)
            Assert.Equal(Color.LimeGreen, Find(Of Control)(frm, "l37").BackColor)
            Assert.Equal(Color.Black, Find(Of Control)(frm, "l1").ForeColor)
        End Using
    End Sub

    <Fact>
    Public Sub TheBackgroundPictureIsChosenFromAFile()
        Dim picture As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".png")
        Using bmp As New Bitmap(3, 2)
            bmp.Save(picture, Imaging.ImageFormat.Png)
        End Using
        Using frm As New frmThems()
            frm.Show()
            ' A 3 by 2 PNG is chosen through the file dialog. After closing, the theme's
            ' background image has the same size.
            Answer(Sub() Find(Of Button)(frm, "BtnImage").PerformClick(), FileName(picture))
            Answer(Sub() Find(Of Button)(frm, "btnClose").PerformClick())
            Assert.Equal(New Size(3, 2), frm.Theme.pnlMainImage.Size)
        End Using
    End Sub
End Class
