''' <summary>
''' The date picker's calendar form, holding the controls that clsTheme.setColor reads, named and
''' nested as in frmThems' calendar panel and coloured as the default theme.
''' </summary>
Public Class frmCalendar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The outer panel matches the ClientSize set in the constructor, 242 by 184, so at its default
    ''' location it covers the whole form, and every other control sits inside it.
    ''' </summary>
    Friend WithEvents pnlMain As New Panel With {.Name = "pnlMain", .Size = New Size(242, 184), .BackColor = Color.White, .ForeColor = Color.Black, .BackgroundImage = My.Resources.Background}
    ''' <summary>
    ''' Names are set explicitly and kept as spelled, because lookups such as Controls.Find go by a
    ''' control's Name and not by its field name.
    ''' </summary>
    Friend WithEvents pnlHeder As New Panel With {.Name = "pnlHeder", .Size = New Size(241, 26), .BackColor = Color.Khaki, .ForeColor = Color.Black}
    Friend WithEvents lblMonth As New Label With {.Name = "lblMonth", .Location = New Point(112, 6), .AutoSize = True, .BackColor = Color.Transparent, .ForeColor = Color.Blue}
    Friend WithEvents lblYear As New Label With {.Name = "lblYear", .Location = New Point(60, 6), .AutoSize = True, .BackColor = Color.Transparent, .ForeColor = Color.Blue}
    Friend WithEvents btnNext As New Button With {.Name = "btnNext", .Text = "<", .Location = New Point(214, 1), .Size = New Size(22, 22), .BackColor = SystemColors.Control, .ForeColor = Color.Red}
    Friend WithEvents btnPrevious As New Button With {.Name = "btnPrevious", .Text = ">", .Location = New Point(3, 1), .Size = New Size(22, 22), .BackColor = SystemColors.Control, .ForeColor = Color.Red}
    Friend WithEvents lblWeek As New Label With {.Name = "lblWeek", .Location = New Point(0, 27), .Size = New Size(239, 12), .BackColor = Color.Gainsboro, .ForeColor = Color.Black}
    Friend WithEvents lblToday As New Label With {.Name = "lblToday", .Location = New Point(132, 160), .AutoSize = True, .BackColor = Color.Transparent, .ForeColor = Color.Blue}
    Friend WithEvents lblTodayValue As New Label With {.Name = "lblTodayValue", .Location = New Point(60, 160), .AutoSize = True, .BackColor = Color.Transparent, .ForeColor = Color.Blue}
    Friend WithEvents pnlLine1 As New Panel With {.Name = "pnlLine1", .Location = New Point(0, 40), .Size = New Size(241, 1), .BackColor = Color.Black}
    Friend WithEvents pnlLine2 As New Panel With {.Name = "pnlLine2", .Location = New Point(0, 156), .Size = New Size(241, 1), .BackColor = Color.Black}
    ''' <summary>
    ''' Only three day labels exist here. l36 and l37 carry their own back colours, unlike l1's
    ''' transparent one. SetColorReadsTheCalendarForm expects setColor on this form to give exactly
    ''' the default theme's colours, so these values must stay in step with that theme.
    ''' </summary>
    Friend WithEvents l1 As New Label With {.Name = "l1", .Location = New Point(209, 41), .AutoSize = True, .BackColor = Color.Transparent, .ForeColor = Color.Black}
    Friend WithEvents l36 As New Label With {.Name = "l36", .Location = New Point(209, 136), .AutoSize = True, .BackColor = Color.Yellow, .ForeColor = Color.Black}
    Friend WithEvents l37 As New Label With {.Name = "l37", .Location = New Point(175, 136), .AutoSize = True, .BackColor = Color.Orange, .ForeColor = Color.Black}

    Public Sub New()
        ' The header controls go inside pnlHeder, which then goes inside pnlMain. A name search
        ' over all children still reaches them at any depth.
        pnlHeder.Controls.AddRange(New Control() {lblYear, btnPrevious, btnNext, lblMonth})
        ' The order of AddRange sets the z-order: pnlLine2, added first, is in front, and
        ' pnlLine1, added last, is behind the rest.
        pnlMain.Controls.AddRange(New Control() {pnlLine2, lblTodayValue, lblToday, l37, l36, l1, lblWeek, pnlHeder, pnlLine1})
        Controls.Add(pnlMain)
        ClientSize = New Size(242, 184)
        Name = "frmCalendar"
    End Sub
End Class
