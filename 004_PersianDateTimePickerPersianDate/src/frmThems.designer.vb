<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmThems
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.pnlLine2 = New System.Windows.Forms.Panel
        Me.lblTodayValue = New System.Windows.Forms.Label
        Me.lblToday = New System.Windows.Forms.Label
        Me.l42 = New System.Windows.Forms.Label
        Me.l41 = New System.Windows.Forms.Label
        Me.l40 = New System.Windows.Forms.Label
        Me.l39 = New System.Windows.Forms.Label
        Me.l38 = New System.Windows.Forms.Label
        Me.l37 = New System.Windows.Forms.Label
        Me.l36 = New System.Windows.Forms.Label
        Me.l35 = New System.Windows.Forms.Label
        Me.l34 = New System.Windows.Forms.Label
        Me.l33 = New System.Windows.Forms.Label
        Me.l32 = New System.Windows.Forms.Label
        Me.l31 = New System.Windows.Forms.Label
        Me.l30 = New System.Windows.Forms.Label
        Me.l29 = New System.Windows.Forms.Label
        Me.l28 = New System.Windows.Forms.Label
        Me.l27 = New System.Windows.Forms.Label
        Me.l26 = New System.Windows.Forms.Label
        Me.l25 = New System.Windows.Forms.Label
        Me.l24 = New System.Windows.Forms.Label
        Me.l23 = New System.Windows.Forms.Label
        Me.l22 = New System.Windows.Forms.Label
        Me.l21 = New System.Windows.Forms.Label
        Me.l20 = New System.Windows.Forms.Label
        Me.l19 = New System.Windows.Forms.Label
        Me.l18 = New System.Windows.Forms.Label
        Me.l17 = New System.Windows.Forms.Label
        Me.l16 = New System.Windows.Forms.Label
        Me.l15 = New System.Windows.Forms.Label
        Me.l14 = New System.Windows.Forms.Label
        Me.l13 = New System.Windows.Forms.Label
        Me.l12 = New System.Windows.Forms.Label
        Me.l11 = New System.Windows.Forms.Label
        Me.l10 = New System.Windows.Forms.Label
        Me.l9 = New System.Windows.Forms.Label
        Me.l8 = New System.Windows.Forms.Label
        Me.l7 = New System.Windows.Forms.Label
        Me.l6 = New System.Windows.Forms.Label
        Me.l5 = New System.Windows.Forms.Label
        Me.l4 = New System.Windows.Forms.Label
        Me.l3 = New System.Windows.Forms.Label
        Me.l2 = New System.Windows.Forms.Label
        Me.l1 = New System.Windows.Forms.Label
        Me.lblWeek = New System.Windows.Forms.Label
        Me.pnlHeder = New System.Windows.Forms.Panel
        Me.lblYear = New System.Windows.Forms.Label
        Me.btnPrevious = New System.Windows.Forms.Button
        Me.lblSeperator = New System.Windows.Forms.Label
        Me.btnNext = New System.Windows.Forms.Button
        Me.lblMonth = New System.Windows.Forms.Label
        Me.pnlLine1 = New System.Windows.Forms.Panel
        Me.btnBackColor = New System.Windows.Forms.Button
        Me.btnForeColor = New System.Windows.Forms.Button
        Me.BtnImage = New System.Windows.Forms.Button
        Me.btnOpen = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.pnlMain.SuspendLayout()
        Me.pnlHeder.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        Me.pnlMain.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlMain.BackgroundImage = My.Resources.Resources.Background
        Me.pnlMain.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pnlMain.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlMain.Controls.Add(Me.pnlLine2)
        Me.pnlMain.Controls.Add(Me.lblTodayValue)
        Me.pnlMain.Controls.Add(Me.lblToday)
        Me.pnlMain.Controls.Add(Me.l42)
        Me.pnlMain.Controls.Add(Me.l41)
        Me.pnlMain.Controls.Add(Me.l40)
        Me.pnlMain.Controls.Add(Me.l39)
        Me.pnlMain.Controls.Add(Me.l38)
        Me.pnlMain.Controls.Add(Me.l37)
        Me.pnlMain.Controls.Add(Me.l36)
        Me.pnlMain.Controls.Add(Me.l35)
        Me.pnlMain.Controls.Add(Me.l34)
        Me.pnlMain.Controls.Add(Me.l33)
        Me.pnlMain.Controls.Add(Me.l32)
        Me.pnlMain.Controls.Add(Me.l31)
        Me.pnlMain.Controls.Add(Me.l30)
        Me.pnlMain.Controls.Add(Me.l29)
        Me.pnlMain.Controls.Add(Me.l28)
        Me.pnlMain.Controls.Add(Me.l27)
        Me.pnlMain.Controls.Add(Me.l26)
        Me.pnlMain.Controls.Add(Me.l25)
        Me.pnlMain.Controls.Add(Me.l24)
        Me.pnlMain.Controls.Add(Me.l23)
        Me.pnlMain.Controls.Add(Me.l22)
        Me.pnlMain.Controls.Add(Me.l21)
        Me.pnlMain.Controls.Add(Me.l20)
        Me.pnlMain.Controls.Add(Me.l19)
        Me.pnlMain.Controls.Add(Me.l18)
        Me.pnlMain.Controls.Add(Me.l17)
        Me.pnlMain.Controls.Add(Me.l16)
        Me.pnlMain.Controls.Add(Me.l15)
        Me.pnlMain.Controls.Add(Me.l14)
        Me.pnlMain.Controls.Add(Me.l13)
        Me.pnlMain.Controls.Add(Me.l12)
        Me.pnlMain.Controls.Add(Me.l11)
        Me.pnlMain.Controls.Add(Me.l10)
        Me.pnlMain.Controls.Add(Me.l9)
        Me.pnlMain.Controls.Add(Me.l8)
        Me.pnlMain.Controls.Add(Me.l7)
        Me.pnlMain.Controls.Add(Me.l6)
        Me.pnlMain.Controls.Add(Me.l5)
        Me.pnlMain.Controls.Add(Me.l4)
        Me.pnlMain.Controls.Add(Me.l3)
        Me.pnlMain.Controls.Add(Me.l2)
        Me.pnlMain.Controls.Add(Me.l1)
        Me.pnlMain.Controls.Add(Me.lblWeek)
        Me.pnlMain.Controls.Add(Me.pnlHeder)
        Me.pnlMain.Controls.Add(Me.pnlLine1)
        Me.pnlMain.Location = New System.Drawing.Point(18, 22)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(242, 184)
        Me.pnlMain.TabIndex = 1
        '
        'pnlLine2
        '
        Me.pnlLine2.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlLine2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlLine2.Location = New System.Drawing.Point(3, 153)
        Me.pnlLine2.Name = "pnlLine2"
        Me.pnlLine2.Size = New System.Drawing.Size(235, 1)
        Me.pnlLine2.TabIndex = 1
        '
        'lblTodayValue
        '
        Me.lblTodayValue.AutoSize = True
        Me.lblTodayValue.BackColor = System.Drawing.Color.Transparent
        Me.lblTodayValue.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblTodayValue.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTodayValue.ForeColor = System.Drawing.Color.Blue
        Me.lblTodayValue.Location = New System.Drawing.Point(59, 160)
        Me.lblTodayValue.Name = "lblTodayValue"
        Me.lblTodayValue.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblTodayValue.Size = New System.Drawing.Size(76, 13)
        Me.lblTodayValue.TabIndex = 48
        Me.lblTodayValue.Text = "1389/05/30"
        '
        'lblToday
        '
        Me.lblToday.AutoSize = True
        Me.lblToday.BackColor = System.Drawing.Color.Transparent
        Me.lblToday.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblToday.ForeColor = System.Drawing.Color.Blue
        Me.lblToday.Location = New System.Drawing.Point(132, 160)
        Me.lblToday.Name = "lblToday"
        Me.lblToday.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblToday.Size = New System.Drawing.Size(41, 13)
        Me.lblToday.TabIndex = 47
        Me.lblToday.Text = "امروز :"
        '
        'l42
        '
        Me.l42.AutoSize = True
        Me.l42.BackColor = System.Drawing.Color.Transparent
        Me.l42.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l42.Location = New System.Drawing.Point(2, 136)
        Me.l42.Name = "l42"
        Me.l42.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l42.Size = New System.Drawing.Size(0, 13)
        Me.l42.TabIndex = 46
        '
        'l41
        '
        Me.l41.AutoSize = True
        Me.l41.BackColor = System.Drawing.Color.Transparent
        Me.l41.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l41.Location = New System.Drawing.Point(37, 136)
        Me.l41.Name = "l41"
        Me.l41.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l41.Size = New System.Drawing.Size(0, 13)
        Me.l41.TabIndex = 45
        '
        'l40
        '
        Me.l40.AutoSize = True
        Me.l40.BackColor = System.Drawing.Color.Transparent
        Me.l40.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l40.Location = New System.Drawing.Point(73, 136)
        Me.l40.Name = "l40"
        Me.l40.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l40.Size = New System.Drawing.Size(0, 13)
        Me.l40.TabIndex = 44
        '
        'l39
        '
        Me.l39.AutoSize = True
        Me.l39.BackColor = System.Drawing.Color.Transparent
        Me.l39.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l39.Location = New System.Drawing.Point(107, 136)
        Me.l39.Name = "l39"
        Me.l39.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l39.Size = New System.Drawing.Size(0, 13)
        Me.l39.TabIndex = 43
        '
        'l38
        '
        Me.l38.AutoSize = True
        Me.l38.BackColor = System.Drawing.Color.Transparent
        Me.l38.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l38.Location = New System.Drawing.Point(143, 136)
        Me.l38.Name = "l38"
        Me.l38.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l38.Size = New System.Drawing.Size(0, 13)
        Me.l38.TabIndex = 42
        '
        'l37
        '
        Me.l37.AutoSize = True
        Me.l37.BackColor = System.Drawing.Color.Transparent
        Me.l37.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l37.Location = New System.Drawing.Point(177, 136)
        Me.l37.Name = "l37"
        Me.l37.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l37.Size = New System.Drawing.Size(0, 13)
        Me.l37.TabIndex = 41
        '
        'l36
        '
        Me.l36.AutoSize = True
        Me.l36.BackColor = System.Drawing.Color.Transparent
        Me.l36.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l36.Location = New System.Drawing.Point(209, 136)
        Me.l36.Name = "l36"
        Me.l36.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l36.Size = New System.Drawing.Size(0, 13)
        Me.l36.TabIndex = 40
        '
        'l35
        '
        Me.l35.AutoSize = True
        Me.l35.BackColor = System.Drawing.Color.Transparent
        Me.l35.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l35.Location = New System.Drawing.Point(2, 117)
        Me.l35.Name = "l35"
        Me.l35.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l35.Size = New System.Drawing.Size(0, 13)
        Me.l35.TabIndex = 39
        '
        'l34
        '
        Me.l34.AutoSize = True
        Me.l34.BackColor = System.Drawing.Color.Transparent
        Me.l34.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l34.Location = New System.Drawing.Point(37, 117)
        Me.l34.Name = "l34"
        Me.l34.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l34.Size = New System.Drawing.Size(0, 13)
        Me.l34.TabIndex = 38
        '
        'l33
        '
        Me.l33.AutoSize = True
        Me.l33.BackColor = System.Drawing.Color.Transparent
        Me.l33.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l33.Location = New System.Drawing.Point(73, 117)
        Me.l33.Name = "l33"
        Me.l33.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l33.Size = New System.Drawing.Size(0, 13)
        Me.l33.TabIndex = 37
        '
        'l32
        '
        Me.l32.AutoSize = True
        Me.l32.BackColor = System.Drawing.Color.Transparent
        Me.l32.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l32.Location = New System.Drawing.Point(107, 117)
        Me.l32.Name = "l32"
        Me.l32.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l32.Size = New System.Drawing.Size(0, 13)
        Me.l32.TabIndex = 36
        '
        'l31
        '
        Me.l31.AutoSize = True
        Me.l31.BackColor = System.Drawing.Color.Transparent
        Me.l31.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l31.Location = New System.Drawing.Point(143, 117)
        Me.l31.Name = "l31"
        Me.l31.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l31.Size = New System.Drawing.Size(0, 13)
        Me.l31.TabIndex = 35
        '
        'l30
        '
        Me.l30.AutoSize = True
        Me.l30.BackColor = System.Drawing.Color.Transparent
        Me.l30.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l30.Location = New System.Drawing.Point(177, 117)
        Me.l30.Name = "l30"
        Me.l30.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l30.Size = New System.Drawing.Size(0, 13)
        Me.l30.TabIndex = 34
        '
        'l29
        '
        Me.l29.AutoSize = True
        Me.l29.BackColor = System.Drawing.Color.Transparent
        Me.l29.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l29.Location = New System.Drawing.Point(209, 117)
        Me.l29.Name = "l29"
        Me.l29.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l29.Size = New System.Drawing.Size(0, 13)
        Me.l29.TabIndex = 33
        '
        'l28
        '
        Me.l28.AutoSize = True
        Me.l28.BackColor = System.Drawing.Color.Transparent
        Me.l28.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l28.Location = New System.Drawing.Point(2, 98)
        Me.l28.Name = "l28"
        Me.l28.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l28.Size = New System.Drawing.Size(0, 13)
        Me.l28.TabIndex = 32
        '
        'l27
        '
        Me.l27.AutoSize = True
        Me.l27.BackColor = System.Drawing.Color.Transparent
        Me.l27.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l27.Location = New System.Drawing.Point(37, 98)
        Me.l27.Name = "l27"
        Me.l27.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l27.Size = New System.Drawing.Size(0, 13)
        Me.l27.TabIndex = 31
        '
        'l26
        '
        Me.l26.AutoSize = True
        Me.l26.BackColor = System.Drawing.Color.Transparent
        Me.l26.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l26.Location = New System.Drawing.Point(73, 98)
        Me.l26.Name = "l26"
        Me.l26.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l26.Size = New System.Drawing.Size(0, 13)
        Me.l26.TabIndex = 30
        '
        'l25
        '
        Me.l25.AutoSize = True
        Me.l25.BackColor = System.Drawing.Color.Transparent
        Me.l25.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l25.Location = New System.Drawing.Point(107, 98)
        Me.l25.Name = "l25"
        Me.l25.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l25.Size = New System.Drawing.Size(0, 13)
        Me.l25.TabIndex = 29
        '
        'l24
        '
        Me.l24.AutoSize = True
        Me.l24.BackColor = System.Drawing.Color.Transparent
        Me.l24.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l24.Location = New System.Drawing.Point(143, 98)
        Me.l24.Name = "l24"
        Me.l24.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l24.Size = New System.Drawing.Size(0, 13)
        Me.l24.TabIndex = 28
        '
        'l23
        '
        Me.l23.AutoSize = True
        Me.l23.BackColor = System.Drawing.Color.Transparent
        Me.l23.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l23.Location = New System.Drawing.Point(177, 98)
        Me.l23.Name = "l23"
        Me.l23.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l23.Size = New System.Drawing.Size(0, 13)
        Me.l23.TabIndex = 27
        '
        'l22
        '
        Me.l22.AutoSize = True
        Me.l22.BackColor = System.Drawing.Color.Transparent
        Me.l22.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l22.Location = New System.Drawing.Point(209, 98)
        Me.l22.Name = "l22"
        Me.l22.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l22.Size = New System.Drawing.Size(0, 13)
        Me.l22.TabIndex = 26
        '
        'l21
        '
        Me.l21.AutoSize = True
        Me.l21.BackColor = System.Drawing.Color.Transparent
        Me.l21.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l21.Location = New System.Drawing.Point(2, 79)
        Me.l21.Name = "l21"
        Me.l21.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l21.Size = New System.Drawing.Size(0, 13)
        Me.l21.TabIndex = 25
        '
        'l20
        '
        Me.l20.AutoSize = True
        Me.l20.BackColor = System.Drawing.Color.Transparent
        Me.l20.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l20.Location = New System.Drawing.Point(37, 79)
        Me.l20.Name = "l20"
        Me.l20.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l20.Size = New System.Drawing.Size(0, 13)
        Me.l20.TabIndex = 24
        '
        'l19
        '
        Me.l19.AutoSize = True
        Me.l19.BackColor = System.Drawing.Color.Transparent
        Me.l19.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l19.Location = New System.Drawing.Point(73, 79)
        Me.l19.Name = "l19"
        Me.l19.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l19.Size = New System.Drawing.Size(0, 13)
        Me.l19.TabIndex = 23
        '
        'l18
        '
        Me.l18.AutoSize = True
        Me.l18.BackColor = System.Drawing.Color.Transparent
        Me.l18.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l18.Location = New System.Drawing.Point(107, 79)
        Me.l18.Name = "l18"
        Me.l18.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l18.Size = New System.Drawing.Size(0, 13)
        Me.l18.TabIndex = 22
        '
        'l17
        '
        Me.l17.AutoSize = True
        Me.l17.BackColor = System.Drawing.Color.Transparent
        Me.l17.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l17.Location = New System.Drawing.Point(143, 79)
        Me.l17.Name = "l17"
        Me.l17.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l17.Size = New System.Drawing.Size(0, 13)
        Me.l17.TabIndex = 21
        '
        'l16
        '
        Me.l16.AutoSize = True
        Me.l16.BackColor = System.Drawing.Color.Transparent
        Me.l16.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l16.Location = New System.Drawing.Point(177, 79)
        Me.l16.Name = "l16"
        Me.l16.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l16.Size = New System.Drawing.Size(0, 13)
        Me.l16.TabIndex = 20
        '
        'l15
        '
        Me.l15.AutoSize = True
        Me.l15.BackColor = System.Drawing.Color.Transparent
        Me.l15.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l15.Location = New System.Drawing.Point(209, 79)
        Me.l15.Name = "l15"
        Me.l15.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l15.Size = New System.Drawing.Size(0, 13)
        Me.l15.TabIndex = 19
        '
        'l14
        '
        Me.l14.AutoSize = True
        Me.l14.BackColor = System.Drawing.Color.Transparent
        Me.l14.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l14.Location = New System.Drawing.Point(2, 60)
        Me.l14.Name = "l14"
        Me.l14.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l14.Size = New System.Drawing.Size(0, 13)
        Me.l14.TabIndex = 18
        '
        'l13
        '
        Me.l13.AutoSize = True
        Me.l13.BackColor = System.Drawing.Color.Transparent
        Me.l13.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l13.Location = New System.Drawing.Point(37, 60)
        Me.l13.Name = "l13"
        Me.l13.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l13.Size = New System.Drawing.Size(0, 13)
        Me.l13.TabIndex = 17
        '
        'l12
        '
        Me.l12.AutoSize = True
        Me.l12.BackColor = System.Drawing.Color.Transparent
        Me.l12.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l12.Location = New System.Drawing.Point(73, 60)
        Me.l12.Name = "l12"
        Me.l12.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l12.Size = New System.Drawing.Size(0, 13)
        Me.l12.TabIndex = 16
        '
        'l11
        '
        Me.l11.AutoSize = True
        Me.l11.BackColor = System.Drawing.Color.Transparent
        Me.l11.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l11.Location = New System.Drawing.Point(107, 60)
        Me.l11.Name = "l11"
        Me.l11.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l11.Size = New System.Drawing.Size(0, 13)
        Me.l11.TabIndex = 15
        '
        'l10
        '
        Me.l10.AutoSize = True
        Me.l10.BackColor = System.Drawing.Color.Transparent
        Me.l10.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l10.Location = New System.Drawing.Point(143, 60)
        Me.l10.Name = "l10"
        Me.l10.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l10.Size = New System.Drawing.Size(0, 13)
        Me.l10.TabIndex = 14
        '
        'l9
        '
        Me.l9.AutoSize = True
        Me.l9.BackColor = System.Drawing.Color.Transparent
        Me.l9.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l9.Location = New System.Drawing.Point(177, 60)
        Me.l9.Name = "l9"
        Me.l9.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l9.Size = New System.Drawing.Size(0, 13)
        Me.l9.TabIndex = 13
        '
        'l8
        '
        Me.l8.AutoSize = True
        Me.l8.BackColor = System.Drawing.Color.Transparent
        Me.l8.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l8.Location = New System.Drawing.Point(209, 60)
        Me.l8.Name = "l8"
        Me.l8.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l8.Size = New System.Drawing.Size(0, 13)
        Me.l8.TabIndex = 12
        '
        'l7
        '
        Me.l7.AutoSize = True
        Me.l7.BackColor = System.Drawing.Color.Transparent
        Me.l7.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l7.Location = New System.Drawing.Point(2, 41)
        Me.l7.Name = "l7"
        Me.l7.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l7.Size = New System.Drawing.Size(0, 13)
        Me.l7.TabIndex = 11
        '
        'l6
        '
        Me.l6.AutoSize = True
        Me.l6.BackColor = System.Drawing.Color.Transparent
        Me.l6.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l6.Location = New System.Drawing.Point(37, 41)
        Me.l6.Name = "l6"
        Me.l6.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l6.Size = New System.Drawing.Size(0, 13)
        Me.l6.TabIndex = 10
        '
        'l5
        '
        Me.l5.AutoSize = True
        Me.l5.BackColor = System.Drawing.Color.Transparent
        Me.l5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l5.Location = New System.Drawing.Point(73, 41)
        Me.l5.Name = "l5"
        Me.l5.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l5.Size = New System.Drawing.Size(0, 13)
        Me.l5.TabIndex = 9
        '
        'l4
        '
        Me.l4.AutoSize = True
        Me.l4.BackColor = System.Drawing.Color.Transparent
        Me.l4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l4.Location = New System.Drawing.Point(107, 41)
        Me.l4.Name = "l4"
        Me.l4.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l4.Size = New System.Drawing.Size(0, 13)
        Me.l4.TabIndex = 8
        '
        'l3
        '
        Me.l3.AutoSize = True
        Me.l3.BackColor = System.Drawing.Color.Transparent
        Me.l3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l3.Location = New System.Drawing.Point(143, 41)
        Me.l3.Name = "l3"
        Me.l3.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l3.Size = New System.Drawing.Size(0, 13)
        Me.l3.TabIndex = 7
        '
        'l2
        '
        Me.l2.AutoSize = True
        Me.l2.BackColor = System.Drawing.Color.Transparent
        Me.l2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l2.Location = New System.Drawing.Point(177, 41)
        Me.l2.Name = "l2"
        Me.l2.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l2.Size = New System.Drawing.Size(0, 13)
        Me.l2.TabIndex = 6
        '
        'l1
        '
        Me.l1.AutoSize = True
        Me.l1.BackColor = System.Drawing.Color.Transparent
        Me.l1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.l1.Location = New System.Drawing.Point(209, 41)
        Me.l1.Name = "l1"
        Me.l1.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.l1.Size = New System.Drawing.Size(0, 13)
        Me.l1.TabIndex = 5
        '
        'lblWeek
        '
        Me.lblWeek.AutoSize = True
        Me.lblWeek.BackColor = System.Drawing.Color.Gainsboro
        Me.lblWeek.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWeek.ForeColor = System.Drawing.Color.Black
        Me.lblWeek.Location = New System.Drawing.Point(0, 27)
        Me.lblWeek.Name = "lblWeek"
        Me.lblWeek.Size = New System.Drawing.Size(239, 12)
        Me.lblWeek.TabIndex = 4
        Me.lblWeek.Text = "شنبه  1شنبه  2شنبه  3شنبه  4شنبه  5شنبه  جمعه"
        '
        'pnlHeder
        '
        Me.pnlHeder.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlHeder.BackColor = System.Drawing.Color.Khaki
        Me.pnlHeder.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlHeder.Controls.Add(Me.lblYear)
        Me.pnlHeder.Controls.Add(Me.btnPrevious)
        Me.pnlHeder.Controls.Add(Me.lblSeperator)
        Me.pnlHeder.Controls.Add(Me.btnNext)
        Me.pnlHeder.Controls.Add(Me.lblMonth)
        Me.pnlHeder.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeder.Name = "pnlHeder"
        Me.pnlHeder.Size = New System.Drawing.Size(241, 26)
        Me.pnlHeder.TabIndex = 3
        '
        'lblYear
        '
        Me.lblYear.AutoSize = True
        Me.lblYear.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblYear.ForeColor = System.Drawing.Color.Blue
        Me.lblYear.Location = New System.Drawing.Point(75, 6)
        Me.lblYear.Name = "lblYear"
        Me.lblYear.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblYear.Size = New System.Drawing.Size(38, 14)
        Me.lblYear.TabIndex = 4
        Me.lblYear.Text = "1389"
        '
        'btnPrevious
        '
        Me.btnPrevious.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnPrevious.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnPrevious.ForeColor = System.Drawing.Color.Red
        Me.btnPrevious.Location = New System.Drawing.Point(3, 1)
        Me.btnPrevious.Name = "btnPrevious"
        Me.btnPrevious.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.btnPrevious.Size = New System.Drawing.Size(22, 22)
        Me.btnPrevious.TabIndex = 1
        Me.btnPrevious.Text = ">"
        Me.btnPrevious.UseVisualStyleBackColor = True
        '
        'lblSeperator
        '
        Me.lblSeperator.AutoSize = True
        Me.lblSeperator.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSeperator.ForeColor = System.Drawing.Color.White
        Me.lblSeperator.Location = New System.Drawing.Point(101, 6)
        Me.lblSeperator.Name = "lblSeperator"
        Me.lblSeperator.Size = New System.Drawing.Size(11, 13)
        Me.lblSeperator.TabIndex = 3
        Me.lblSeperator.Text = ","
        '
        'btnNext
        '
        Me.btnNext.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnNext.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnNext.ForeColor = System.Drawing.Color.Red
        Me.btnNext.Location = New System.Drawing.Point(214, 1)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.btnNext.Size = New System.Drawing.Size(22, 22)
        Me.btnNext.TabIndex = 0
        Me.btnNext.Text = "<"
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'lblMonth
        '
        Me.lblMonth.AutoSize = True
        Me.lblMonth.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMonth.ForeColor = System.Drawing.Color.Blue
        Me.lblMonth.Location = New System.Drawing.Point(112, 6)
        Me.lblMonth.Name = "lblMonth"
        Me.lblMonth.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblMonth.Size = New System.Drawing.Size(54, 14)
        Me.lblMonth.TabIndex = 2
        Me.lblMonth.Text = "فروردین"
        '
        'pnlLine1
        '
        Me.pnlLine1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlLine1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlLine1.Location = New System.Drawing.Point(0, 39)
        Me.pnlLine1.Name = "pnlLine1"
        Me.pnlLine1.Size = New System.Drawing.Size(240, 1)
        Me.pnlLine1.TabIndex = 1
        '
        'btnBackColor
        '
        Me.btnBackColor.Location = New System.Drawing.Point(284, 19)
        Me.btnBackColor.Name = "btnBackColor"
        Me.btnBackColor.Size = New System.Drawing.Size(75, 23)
        Me.btnBackColor.TabIndex = 2
        Me.btnBackColor.Text = "رنگ زمینه"
        Me.btnBackColor.UseVisualStyleBackColor = True
        '
        'btnForeColor
        '
        Me.btnForeColor.Location = New System.Drawing.Point(284, 47)
        Me.btnForeColor.Name = "btnForeColor"
        Me.btnForeColor.Size = New System.Drawing.Size(75, 23)
        Me.btnForeColor.TabIndex = 2
        Me.btnForeColor.Text = "رنگ قلم"
        Me.btnForeColor.UseVisualStyleBackColor = True
        '
        'BtnImage
        '
        Me.BtnImage.Location = New System.Drawing.Point(284, 75)
        Me.BtnImage.Name = "BtnImage"
        Me.BtnImage.Size = New System.Drawing.Size(75, 23)
        Me.BtnImage.TabIndex = 2
        Me.BtnImage.Text = "انتخاب عکس"
        Me.BtnImage.UseVisualStyleBackColor = True
        '
        'btnOpen
        '
        Me.btnOpen.Location = New System.Drawing.Point(284, 103)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(75, 23)
        Me.btnOpen.TabIndex = 2
        Me.btnOpen.Text = "باز کردن"
        Me.btnOpen.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(284, 131)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 2
        Me.btnSave.Text = "ذخیره"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(284, 187)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "خروج"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(284, 159)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "انصراف"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmThems
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(377, 231)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnOpen)
        Me.Controls.Add(Me.BtnImage)
        Me.Controls.Add(Me.btnForeColor)
        Me.Controls.Add(Me.btnBackColor)
        Me.Controls.Add(Me.pnlMain)
        Me.Name = "frmThems"
        Me.Text = "انتخاب پوسته"
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.pnlHeder.ResumeLayout(False)
        Me.pnlHeder.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents pnlMain As System.Windows.Forms.Panel
    Private WithEvents pnlLine2 As System.Windows.Forms.Panel
    Private WithEvents lblTodayValue As System.Windows.Forms.Label
    Private WithEvents lblToday As System.Windows.Forms.Label
    Private WithEvents l42 As System.Windows.Forms.Label
    Private WithEvents l41 As System.Windows.Forms.Label
    Private WithEvents l40 As System.Windows.Forms.Label
    Private WithEvents l39 As System.Windows.Forms.Label
    Private WithEvents l38 As System.Windows.Forms.Label
    Private WithEvents l37 As System.Windows.Forms.Label
    Private WithEvents l36 As System.Windows.Forms.Label
    Private WithEvents l35 As System.Windows.Forms.Label
    Private WithEvents l34 As System.Windows.Forms.Label
    Private WithEvents l33 As System.Windows.Forms.Label
    Private WithEvents l32 As System.Windows.Forms.Label
    Private WithEvents l31 As System.Windows.Forms.Label
    Private WithEvents l30 As System.Windows.Forms.Label
    Private WithEvents l29 As System.Windows.Forms.Label
    Private WithEvents l28 As System.Windows.Forms.Label
    Private WithEvents l27 As System.Windows.Forms.Label
    Private WithEvents l26 As System.Windows.Forms.Label
    Private WithEvents l25 As System.Windows.Forms.Label
    Private WithEvents l24 As System.Windows.Forms.Label
    Private WithEvents l23 As System.Windows.Forms.Label
    Private WithEvents l22 As System.Windows.Forms.Label
    Private WithEvents l21 As System.Windows.Forms.Label
    Private WithEvents l20 As System.Windows.Forms.Label
    Private WithEvents l19 As System.Windows.Forms.Label
    Private WithEvents l18 As System.Windows.Forms.Label
    Private WithEvents l17 As System.Windows.Forms.Label
    Private WithEvents l16 As System.Windows.Forms.Label
    Private WithEvents l15 As System.Windows.Forms.Label
    Private WithEvents l14 As System.Windows.Forms.Label
    Private WithEvents l13 As System.Windows.Forms.Label
    Private WithEvents l12 As System.Windows.Forms.Label
    Private WithEvents l11 As System.Windows.Forms.Label
    Private WithEvents l10 As System.Windows.Forms.Label
    Private WithEvents l9 As System.Windows.Forms.Label
    Private WithEvents l8 As System.Windows.Forms.Label
    Private WithEvents l7 As System.Windows.Forms.Label
    Private WithEvents l6 As System.Windows.Forms.Label
    Private WithEvents l5 As System.Windows.Forms.Label
    Private WithEvents l4 As System.Windows.Forms.Label
    Private WithEvents l3 As System.Windows.Forms.Label
    Private WithEvents l2 As System.Windows.Forms.Label
    Private WithEvents l1 As System.Windows.Forms.Label
    Private WithEvents lblWeek As System.Windows.Forms.Label
    Private WithEvents pnlHeder As System.Windows.Forms.Panel
    Private WithEvents lblYear As System.Windows.Forms.Label
    Private WithEvents btnPrevious As System.Windows.Forms.Button
    Private WithEvents lblSeperator As System.Windows.Forms.Label
    Private WithEvents btnNext As System.Windows.Forms.Button
    Private WithEvents lblMonth As System.Windows.Forms.Label
    Private WithEvents pnlLine1 As System.Windows.Forms.Panel
    Friend WithEvents btnBackColor As System.Windows.Forms.Button
    Friend WithEvents btnForeColor As System.Windows.Forms.Button
    Friend WithEvents BtnImage As System.Windows.Forms.Button
    Friend WithEvents btnOpen As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
