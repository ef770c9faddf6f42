''' <summary>
''' AttachFile's example: a form hosting the control on the table tblAttachFile of the database
''' whose connection string is given on the command line (by default the SQL Server stand-in).
''' </summary>
Module Program
    <STAThread>
    Sub Main(ByVal args() As String)
        Dim attach As New AttachFile.AttachFile With {.Dock = DockStyle.Fill}
        attach.ConnectionString = If(args.Length > 0, args(0), "Data Source=127.0.0.1,14330;Initial Catalog=Store;User ID=sa;Password=sa")
        attach.TableFiles = "tblAttachFile"
        attach.TableFilesCode = "Code"
        attach.ShowSaveButton = True
        Dim frm As New Form With {.Text = "AttachFile", .Size = New Size(400, 300)}
        frm.Controls.Add(attach)
        attach.FillList()
        Application.Run(frm)
    End Sub
End Module
