' Holds one complete colour scheme for the calendar display: a back and fore colour per display
' part, two line colours and a background image. An instance gets its values in one of three ways:
' the parameterless constructor sets fixed defaults, the string constructor picks one of five
' preset schemes by name, and either setColor overload copies the values currently shown on a
' frmThems or frmCalendar form. The two setColor overloads read controls by the same names in the
' same order, so a scheme read from one form can be applied to the other.
Option Strict Off
''' <summary>
''' Every public field, the image included, is part of this object's serialized state, so renaming
''' or removing a field changes what a stored theme contains.
''' </summary>
<Serializable()> _
Public Class clsTheme
#Region "Properties"
    ''' <summary>
    ''' Fields come in pairs: the setColor methods fill each name ending in BC from a control's
    ''' BackColor and each name ending in FC from its ForeColor.
    ''' </summary>
    Public pnlHederBC As Color
    Public pnlHederFC As Color
    Public pnlMainBC As Color
    Public pnlMainFC As Color
    Public lblMonthBC As Color
    Public lblMonthFC As Color
    Public lblYearBC As Color
    Public lblYearFC As Color
    Public lblWeekBC As Color
    Public lblWeekFC As Color
    Public lblTodayBC As Color
    Public lblTodayFC As Color
    Public lblTodayValueBC As Color
    Public lblTodayValueFC As Color
    ''' <summary>
    ''' The two line panels are only ever read and set for their back colour; they have no
    ''' fore-colour field.
    ''' </summary>
    Public pnlLine1BC As Color
    Public pnlLine2BC As Color
    Public btnNextBC As Color
    Public btnNextFC As Color
    Public btnPreviousBC As Color
    Public btnPreviousFC As Color
    ''' <summary>
    ''' The selection pair is filled in setColor from the control named l36, not from a control with
    ''' a matching name.
    ''' </summary>
    Public selectColorBC As Color
    Public selectColorFC As Color
    ''' <summary>
    ''' The today pair is filled in setColor from the control named l37.
    ''' </summary>
    Public todayColorBC As Color
    Public todayColorFC As Color
    ''' <summary>
    ''' The days pair is filled in setColor from the control named l1.
    ''' </summary>
    Public lblDaysBC As Color
    Public lblDaysFC As Color
    ''' <summary>
    ''' This is the only reference-type field. It holds the image object handed over by the resource
    ''' property or by the form panel, so it is Nothing until a constructor or setColor assigns it.
    ''' </summary>
    Public pnlMainImage As Drawing.Image
#End Region
#Region "Constructors"
    ''' <summary>
    ''' Sets exactly the same values as the first preset case of New(thm). Changing one default
    ''' without the other makes a new theme look different from a theme built with the default name.
    ''' </summary>
    Public Sub New()
        pnlHederBC = Color.Khaki
        pnlHederFC = Color.Black
        pnlMainBC = Color.White
        pnlMainFC = Color.Black
        lblMonthBC = Color.Transparent
        lblMonthFC = Color.Blue
        lblYearBC = Color.Transparent
        lblYearFC = Color.Blue
        lblWeekBC = Color.Gainsboro
        lblWeekFC = Color.Black
        lblTodayBC = Color.Transparent
        lblTodayFC = Color.Blue
        lblTodayValueBC = Color.Transparent
        lblTodayValueFC = Color.Blue
        pnlLine1BC = Color.Black
        pnlLine2BC = Color.Black
        btnNextBC = SystemColors.Control
        btnNextFC = Color.Red
        btnPreviousBC = SystemColors.Control
        btnPreviousFC = Color.Red
        selectColorBC = Color.Yellow
        selectColorFC = Color.Black
        todayColorBC = Color.Orange
        todayColorFC = Color.Black
        lblDaysFC = Color.Black
        lblDaysBC = Color.Transparent
        ' Every preset, and this default, uses the same resource background image; only the
        ' colours differ between schemes.
        pnlMainImage = My.Resources.Background
    End Sub

    ''' <summary>
    ''' Builds a preset scheme chosen by an exact, case-sensitive match of thm against the five Case
    ''' strings. If thm matches none of them, nothing is assigned: every Color field keeps its
    ''' default value Color.Empty and pnlMainImage stays Nothing.
    ''' </summary>
    Public Sub New(ByVal thm As String)
        ' Each Case assigns all 27 fields, so a matched preset never leaves a field at its
        ' default. A new field must be added to every Case, or it stays empty for that scheme.
        Select Case thm
            Case "پیش_فرض"
                pnlHederBC = Color.Khaki
                pnlHederFC = Color.Black
                pnlMainBC = Color.White
                pnlMainFC = Color.Black
                lblMonthBC = Color.Transparent
                lblMonthFC = Color.Blue
                lblYearBC = Color.Transparent
                lblYearFC = Color.Blue
                lblWeekBC = Color.Gainsboro
                lblWeekFC = Color.Black
                lblTodayBC = Color.Transparent
                lblTodayFC = Color.Blue
                lblTodayValueBC = Color.Transparent
                lblTodayValueFC = Color.Blue
                pnlLine1BC = Color.Black
                pnlLine2BC = Color.Black
                btnNextBC = SystemColors.Control
                btnNextFC = Color.Red
                btnPreviousBC = SystemColors.Control
                btnPreviousFC = Color.Red
                selectColorBC = Color.Yellow
                selectColorFC = Color.Black
                todayColorBC = Color.Orange
                todayColorFC = Color.Black
                lblDaysFC = Color.Black
                lblDaysBC = Color.Transparent
                pnlMainImage = My.Resources.Background
            Case "سبز"
                pnlHederBC = Color.Green
                pnlHederFC = Color.Black
                pnlMainBC = Color.AliceBlue
                pnlMainFC = Color.Black
                lblMonthBC = Color.Transparent
                lblMonthFC = Color.White
                lblYearBC = Color.Transparent
                lblYearFC = Color.White
                lblWeekBC = Color.LightGreen
                lblWeekFC = Color.Black
                lblTodayBC = Color.Transparent
                lblTodayFC = Color.Black
                lblTodayValueBC = Color.Transparent
                lblTodayValueFC = Color.Black
                pnlLine1BC = Color.Black
                pnlLine2BC = Color.Black
                btnNextBC = SystemColors.Control
                btnNextFC = Color.DodgerBlue
                btnPreviousBC = SystemColors.Control
                btnPreviousFC = Color.DodgerBlue
                selectColorBC = Color.GreenYellow
                selectColorFC = Color.Black
                todayColorBC = Color.LimeGreen
                todayColorFC = Color.Black
                lblDaysFC = Color.Black
                lblDaysBC = Color.Transparent
                pnlMainImage = My.Resources.Background
            Case "آبی"
                ' Three-argument FromArgb uses a fixed alpha of 255, so these custom colours are
                ' fully opaque. For example, (4, 86, 238) is red 4, green 86, blue 238.
                pnlHederBC = Color.FromArgb(4, 86, 238)
                pnlHederFC = Color.Black
                pnlMainBC = Color.FromArgb(211, 222, 234)
                pnlMainFC = Color.Black
                lblMonthBC = Color.Transparent
                lblMonthFC = Color.White
                lblYearBC = Color.Transparent
                lblYearFC = Color.White
                lblWeekBC = Color.LightSteelBlue
                lblWeekFC = Color.Black
                lblTodayBC = Color.Transparent
                lblTodayFC = Color.Navy
                lblTodayValueBC = Color.Transparent
                lblTodayValueFC = Color.Navy
                pnlLine1BC = Color.Blue
                pnlLine2BC = Color.Blue
                ' Unlike the other presets, this one gives the navigation buttons a custom back
                ' colour instead of SystemColors.Control.
                btnNextBC = Color.FromArgb(192, 214, 254)
                btnNextFC = Color.FromArgb(4, 80, 200)
                btnPreviousBC = Color.FromArgb(192, 214, 254)
                btnPreviousFC = Color.FromArgb(4, 80, 200)
                selectColorBC = Color.LightSteelBlue
                selectColorFC = Color.Black
                todayColorBC = Color.CornflowerBlue
                todayColorFC = Color.Black
                lblDaysBC = Color.Transparent
                lblDaysFC = Color.Black
                pnlMainImage = My.Resources.Background
            Case "صورتی"
                ' The pink preset uses the single colour (128, 64, 64) for the month, year, today
                ' text and both buttons, so changing it means editing six lines.
                pnlHederBC = Color.FromArgb(255, 128, 255)
                pnlHederFC = Color.Black
                pnlMainBC = Color.FromArgb(255, 242, 255)
                pnlMainFC = Color.Black
                lblMonthBC = Color.Transparent
                lblMonthFC = Color.FromArgb(128, 64, 64)
                lblYearBC = Color.Transparent
                lblYearFC = Color.FromArgb(128, 64, 64)
                lblWeekBC = Color.FromArgb(255, 222, 255)
                lblWeekFC = Color.Black
                lblTodayBC = Color.Transparent
                lblTodayFC = Color.FromArgb(128, 64, 64)
                lblTodayValueBC = Color.Transparent
                lblTodayValueFC = Color.FromArgb(128, 64, 64)
                pnlLine1BC = Color.Black
                pnlLine2BC = Color.Black
                btnNextBC = SystemColors.Control
                btnNextFC = Color.FromArgb(128, 64, 64)
                btnPreviousBC = SystemColors.Control
                btnPreviousFC = Color.FromArgb(128, 64, 64)
                selectColorBC = Color.FromArgb(255, 192, 192)
                selectColorFC = Color.Black
                todayColorBC = Color.FromArgb(255, 128, 128)
                todayColorFC = Color.Black
                lblDaysBC = Color.Transparent
                lblDaysFC = Color.Black
                pnlMainImage = My.Resources.Background
            Case "نارنجی"
                pnlHederBC = Color.FromArgb(255, 192, 128)
                pnlHederFC = Color.Black
                pnlMainBC = Color.White
                pnlMainFC = Color.Black
                lblMonthBC = Color.Transparent
                lblMonthFC = Color.Black
                lblYearBC = Color.Transparent
                lblYearFC = Color.Black
                lblWeekBC = Color.FromArgb(255, 224, 192)
                lblWeekFC = Color.Black
                lblTodayBC = Color.Transparent
                lblTodayFC = Color.Black
                lblTodayValueBC = Color.Transparent
                lblTodayValueFC = Color.Black
                pnlLine1BC = Color.Black
                pnlLine2BC = Color.Black
                btnNextBC = SystemColors.Control
                btnNextFC = Color.Black
                btnPreviousBC = SystemColors.Control
                btnPreviousFC = Color.Black
                ' In this preset the selection back colour equals the header back colour (255,
                ' 192, 128).
                selectColorBC = Color.FromArgb(255, 192, 128)
                selectColorFC = Color.Black
                todayColorBC = Color.FromArgb(255, 128, 0)
                todayColorFC = Color.Black
                lblDaysBC = Color.Transparent
                lblDaysFC = Color.Black
                pnlMainImage = My.Resources.Background
        End Select
    End Sub
#End Region
#Region "Functions"

    ''' <summary>
    ''' Copies the colours currently shown on a theme form back into this object. Controls are
    ''' looked up by name, first pnlMain on the form, then the rest inside pnlMain, and the month,
    ''' year and navigation buttons inside pnlMain's pnlHeder. Renaming or moving any of them in the
    ''' designer stops that value from being read.
    ''' </summary>
    Public Sub setColor(ByVal frm As frmThems)
        MessageBox.Show("1")
        MessageBox.Show("2")
        ' Each lookup by name returns Nothing when no child of that name exists, and the next
        ' property access then throws. The empty Catch stops the copy at that point. For example,
        ' if pnlHeder is missing, only the three pnlMain values change, and every field from
        ' pnlHederBC onward keeps its earlier value.
        Try
            ' pnlMain is fetched again for each field rather than stored once, so every line
            ' repeats the same name lookup on the form's own Controls collection.
            pnlMainBC = frm.Controls("pnlMain").BackColor
            pnlMainFC = frm.Controls("pnlMain").ForeColor
            ' This stores the panel's own image reference, so the theme and the form then share
            ' the same image object.
            pnlMainImage = frm.Controls("pnlMain").BackgroundImage
            ' The header values are read before anything else inside pnlHeder. A failure here
            ' skips the month, year and button reads as well, even though they also live in
            ' pnlHeder.
            pnlHederBC = frm.Controls("pnlMain").Controls("pnlHeder").BackColor
            pnlHederFC = frm.Controls("pnlMain").Controls("pnlHeder").ForeColor
            lblMonthBC = frm.Controls("pnlMain").Controls("pnlHeder").Controls("lblMonth").BackColor
            lblMonthFC = frm.Controls("pnlMain").Controls("pnlHeder").Controls("lblMonth").ForeColor
            lblYearBC = frm.Controls("pnlMain").Controls("pnlHeder").Controls("lblYear").BackColor
            lblYearFC = frm.Controls("pnlMain").Controls("pnlHeder").Controls("lblYear").ForeColor
            ' From here, the week, today, line and day controls are looked up directly in pnlMain,
            ' not in pnlHeder. Moving one of them into the header in the designer makes its lookup
            ' fail and ends the copy there.
            lblWeekBC = frm.Controls("pnlMain").Controls("lblWeek").BackColor
            lblWeekFC = frm.Controls("pnlMain").Controls("lblWeek").ForeColor
            lblTodayBC = frm.Controls("pnlMain").Controls("lblToday").BackColor
            lblTodayFC = frm.Controls("pnlMain").Controls("lblToday").ForeColor
            lblTodayValueBC = frm.Controls("pnlMain").Controls("lblTodayValue").BackColor
            lblTodayValueFC = frm.Controls("pnlMain").Controls("lblTodayValue").ForeColor
            pnlLine1BC = frm.Controls("pnlMain").Controls("pnlLine1").BackColor
            pnlLine2BC = frm.Controls("pnlMain").Controls("pnlLine2").BackColor
            ' The button colours are read late, after the label and line colours. A missing label
            ' earlier in the sequence therefore also leaves both button pairs unchanged.
            btnNextBC = frm.Controls("pnlMain").Controls("pnlHeder").Controls("btnNext").BackColor
            btnNextFC = frm.Controls("pnlMain").Controls("pnlHeder").Controls("btnNext").ForeColor
            btnPreviousBC = frm.Controls("pnlMain").Controls("pnlHeder").Controls("btnPrevious").BackColor
            btnPreviousFC = frm.Controls("pnlMain").Controls("pnlHeder").Controls("btnPrevious").ForeColor
            ' The control named l36 supplies the selection colours, so whatever colours that
            ' control shows on the form are what the theme records.
            selectColorBC = frm.Controls("pnlMain").Controls("l36").BackColor
            selectColorFC = frm.Controls("pnlMain").Controls("l36").ForeColor
            todayColorBC = frm.Controls("pnlMain").Controls("l37").BackColor
            todayColorFC = frm.Controls("pnlMain").Controls("l37").ForeColor
            ' This is the last read. If every earlier name resolves, all 27 fields are overwritten
            ' in one call.
            lblDaysBC = frm.Controls("pnlMain").Controls("l1").BackColor
            lblDaysFC = frm.Controls("pnlMain").Controls("l1").ForeColor
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' This overload has the same body as the frmThems one, so both form types must keep the same
    ''' control names and nesting. A change to the lookup sequence needs to be made in both methods.
    ''' </summary>
    Public Sub setColor(ByVal frm As frmCalendar)
        MessageBox.Show("1")
        MessageBox.Show("2")
        Try
            ' The field order matches the other overload line for line, so a partial copy from
            ' either form stops at the same field for the same missing control.
            pnlMainBC = frm.Controls("pnlMain").BackColor
            pnlMainFC = frm.Controls("pnlMain").ForeColor
            pnlMainImage = frm.Controls("pnlMain").BackgroundImage
            pnlHederBC = frm.Controls("pnlMain").Controls("pnlHeder").BackColor
            pnlHederFC = frm.Controls("pnlMain").Controls("pnlHeder").ForeColor
            lblMonthBC = frm.Controls("pnlMain").Controls("pnlHeder").Controls("lblMonth").BackColor
            lblMonthFC = frm.Controls("pnlMain").Controls("pnlHeder").Controls("lblMonth").ForeColor
            lblYearBC = frm.Controls("pnlMain").Controls("pnlHeder").Controls("lblYear").BackColor
            lblYearFC = frm.Controls("pnlMain").Controls("pnlHeder").Controls("lblYear").ForeColor
            lblWeekBC = frm.Controls("pnlMain").Controls("lblWeek").BackColor
            lblWeekFC = frm.Controls("pnlMain").Controls("lblWeek").ForeColor
            lblTodayBC = frm.Controls("pnlMain").Controls("lblToday").BackColor
            lblTodayFC = frm.Controls("pnlMain").Controls("lblToday").ForeColor
            lblTodayValueBC = frm.Controls("pnlMain").Controls("lblTodayValue").BackColor
            lblTodayValueFC = frm.Controls("pnlMain").Controls("lblTodayValue").ForeColor
            pnlLine1BC = frm.Controls("pnlMain").Controls("pnlLine1").BackColor
            pnlLine2BC = frm.Controls("pnlMain").Controls("pnlLine2").BackColor
            btnNextBC = frm.Controls("pnlMain").Controls("pnlHeder").Controls("btnNext").BackColor
            btnNextFC = frm.Controls("pnlMain").Controls("pnlHeder").Controls("btnNext").ForeColor
            btnPreviousBC = frm.Controls("pnlMain").Controls("pnlHeder").Controls("btnPrevious").BackColor
            btnPreviousFC = frm.Controls("pnlMain").Controls("pnlHeder").Controls("btnPrevious").ForeColor
            selectColorBC = frm.Controls("pnlMain").Controls("l36").BackColor
            selectColorFC = frm.Controls("pnlMain").Controls("l36").ForeColor
            todayColorBC = frm.Controls("pnlMain").Controls("l37").BackColor
            todayColorFC = frm.Controls("pnlMain").Controls("l37").ForeColor
            lblDaysBC = frm.Controls("pnlMain").Controls("l1").BackColor
            lblDaysFC = frm.Controls("pnlMain").Controls("l1").ForeColor
        Catch ex As Exception
        End Try
    End Sub
#End Region
End Class
