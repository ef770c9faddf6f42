<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AttachFile
    Inherits System.Windows.Forms.UserControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AttachFile))
        Me.LstFile = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ImageListLarge = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageListSmal = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tsbAdd = New System.Windows.Forms.ToolStripButton()
        Me.tsbDel = New System.Windows.Forms.ToolStripButton()
        Me.tsbSave = New System.Windows.Forms.ToolStripButton()
        Me.tssbView = New System.Windows.Forms.ToolStripSplitButton()
        Me.tsmiLargeIcon = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiDetail = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiSmallIcon = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiList = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiTitle = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'LstFile
        '
        Me.LstFile.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.LstFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LstFile.LargeImageList = Me.ImageListLarge
        Me.LstFile.Location = New System.Drawing.Point(0, 43)
        Me.LstFile.Name = "LstFile"
        Me.LstFile.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.LstFile.RightToLeftLayout = True
        Me.LstFile.Size = New System.Drawing.Size(255, 149)
        Me.LstFile.SmallImageList = Me.ImageListSmal
        Me.LstFile.TabIndex = 0
        Me.LstFile.UseCompatibleStateImageBehavior = False
        Me.LstFile.View = System.Windows.Forms.View.List
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "نام فایل"
        Me.ColumnHeader1.Width = 150
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Width = 0
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Width = 0
        '
        'ImageListLarge
        '
        Me.ImageListLarge.ImageStream = CType(resources.GetObject("ImageListLarge.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListLarge.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListLarge.Images.SetKeyName(0, ".accdb")
        Me.ImageListLarge.Images.SetKeyName(1, ".pdf")
        Me.ImageListLarge.Images.SetKeyName(2, ".xls")
        Me.ImageListLarge.Images.SetKeyName(3, ".xlsx")
        Me.ImageListLarge.Images.SetKeyName(4, ".bmp")
        Me.ImageListLarge.Images.SetKeyName(5, ".zip")
        Me.ImageListLarge.Images.SetKeyName(6, ".dwg")
        Me.ImageListLarge.Images.SetKeyName(7, ".docx")
        Me.ImageListLarge.Images.SetKeyName(8, ".doc")
        Me.ImageListLarge.Images.SetKeyName(9, ".jpeg")
        Me.ImageListLarge.Images.SetKeyName(10, ".gif")
        Me.ImageListLarge.Images.SetKeyName(11, ".jpg")
        Me.ImageListLarge.Images.SetKeyName(12, ".oth")
        Me.ImageListLarge.Images.SetKeyName(13, ".exe")
        Me.ImageListLarge.Images.SetKeyName(14, ".dll")
        Me.ImageListLarge.Images.SetKeyName(15, ".mdb")
        Me.ImageListLarge.Images.SetKeyName(16, ".txt")
        Me.ImageListLarge.Images.SetKeyName(17, ".dwf")
        Me.ImageListLarge.Images.SetKeyName(18, ".dwfx")
        Me.ImageListLarge.Images.SetKeyName(19, ".pptx")
        Me.ImageListLarge.Images.SetKeyName(20, ".ppt")
        Me.ImageListLarge.Images.SetKeyName(21, ".png")
        '
        'ImageListSmal
        '
        Me.ImageListSmal.ImageStream = CType(resources.GetObject("ImageListSmal.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListSmal.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListSmal.Images.SetKeyName(0, ".accdb")
        Me.ImageListSmal.Images.SetKeyName(1, ".pdf")
        Me.ImageListSmal.Images.SetKeyName(2, ".xls")
        Me.ImageListSmal.Images.SetKeyName(3, ".xlsx")
        Me.ImageListSmal.Images.SetKeyName(4, ".bmp")
        Me.ImageListSmal.Images.SetKeyName(5, ".zip")
        Me.ImageListSmal.Images.SetKeyName(6, ".dwg")
        Me.ImageListSmal.Images.SetKeyName(7, ".docx")
        Me.ImageListSmal.Images.SetKeyName(8, ".doc")
        Me.ImageListSmal.Images.SetKeyName(9, ".jpeg")
        Me.ImageListSmal.Images.SetKeyName(10, ".gif")
        Me.ImageListSmal.Images.SetKeyName(11, ".jpg")
        Me.ImageListSmal.Images.SetKeyName(12, ".oth")
        Me.ImageListSmal.Images.SetKeyName(13, ".exe")
        Me.ImageListSmal.Images.SetKeyName(14, ".dll")
        Me.ImageListSmal.Images.SetKeyName(15, ".mdb")
        Me.ImageListSmal.Images.SetKeyName(16, ".txt")
        Me.ImageListSmal.Images.SetKeyName(17, ".dwf")
        Me.ImageListSmal.Images.SetKeyName(18, ".dwfx")
        Me.ImageListSmal.Images.SetKeyName(19, ".pptx")
        Me.ImageListSmal.Images.SetKeyName(20, ".ppt")
        Me.ImageListSmal.Images.SetKeyName(21, ".png")
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Font = New System.Drawing.Font("B Nazanin", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbAdd, Me.tsbDel, Me.tsbSave, Me.tssbView})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.ToolStrip1.Size = New System.Drawing.Size(255, 43)
        Me.ToolStrip1.TabIndex = 2
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tsbAdd
        '
        Me.tsbAdd.Image = Global.AttachFile.My.Resources.Resources.Add
        Me.tsbAdd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAdd.Name = "tsbAdd"
        Me.tsbAdd.Size = New System.Drawing.Size(68, 40)
        Me.tsbAdd.Text = "افزودن فایل"
        Me.tsbAdd.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'tsbDel
        '
        Me.tsbDel.Image = Global.AttachFile.My.Resources.Resources.Delete
        Me.tsbDel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbDel.Name = "tsbDel"
        Me.tsbDel.Size = New System.Drawing.Size(60, 40)
        Me.tsbDel.Text = "حذف فایل"
        Me.tsbDel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'tsbSave
        '
        Me.tsbSave.Image = CType(resources.GetObject("tsbSave.Image"), System.Drawing.Image)
        Me.tsbSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSave.Name = "tsbSave"
        Me.tsbSave.Size = New System.Drawing.Size(42, 40)
        Me.tsbSave.Text = "ذخیره"
        Me.tsbSave.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tsbSave.Visible = False
        '
        'tssbView
        '
        Me.tssbView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiLargeIcon, Me.tsmiDetail, Me.tsmiSmallIcon, Me.tsmiList, Me.tsmiTitle})
        Me.tssbView.Image = Global.AttachFile.My.Resources.Resources.View
        Me.tssbView.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tssbView.Name = "tssbView"
        Me.tssbView.Size = New System.Drawing.Size(53, 40)
        Me.tssbView.Text = "نمایش"
        Me.tssbView.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'tsmiLargeIcon
        '
        Me.tsmiLargeIcon.Name = "tsmiLargeIcon"
        Me.tsmiLargeIcon.Size = New System.Drawing.Size(152, 24)
        Me.tsmiLargeIcon.Text = "آیکون بزرگ"
        '
        'tsmiDetail
        '
        Me.tsmiDetail.Name = "tsmiDetail"
        Me.tsmiDetail.Size = New System.Drawing.Size(152, 24)
        Me.tsmiDetail.Text = "جزئیات"
        Me.tsmiDetail.Visible = False
        '
        'tsmiSmallIcon
        '
        Me.tsmiSmallIcon.Name = "tsmiSmallIcon"
        Me.tsmiSmallIcon.Size = New System.Drawing.Size(152, 24)
        Me.tsmiSmallIcon.Text = "آیکون کوچک"
        '
        'tsmiList
        '
        Me.tsmiList.Checked = True
        Me.tsmiList.CheckState = System.Windows.Forms.CheckState.Checked
        Me.tsmiList.Name = "tsmiList"
        Me.tsmiList.Size = New System.Drawing.Size(152, 24)
        Me.tsmiList.Text = "لیست"
        '
        'tsmiTitle
        '
        Me.tsmiTitle.CheckOnClick = True
        Me.tsmiTitle.Name = "tsmiTitle"
        Me.tsmiTitle.Size = New System.Drawing.Size(152, 24)
        Me.tsmiTitle.Text = "عنوان"
        '
        'AttachFile
        '
        Me.Controls.Add(Me.LstFile)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "AttachFile"
        Me.Size = New System.Drawing.Size(255, 192)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LstFile As System.Windows.Forms.ListView
    Friend WithEvents ImageListLarge As System.Windows.Forms.ImageList
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbDel As System.Windows.Forms.ToolStripButton
    Friend WithEvents tssbView As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents tsmiTitle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiLargeIcon As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiSmallIcon As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiDetail As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents tsbSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImageListSmal As System.Windows.Forms.ImageList

End Class
