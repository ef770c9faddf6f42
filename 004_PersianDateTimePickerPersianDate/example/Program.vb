Imports PersianDateTimePicker.PersianDateTimePicker

''' <summary>
''' The theme dialog's example: frmThems shown as a dialog, then the theme it returns printed.
''' </summary>
Module Program
    <STAThread>
    Sub Main()
        Dim frm As New frmThems()
        frm.ShowDialog()
        For Each field As Reflection.FieldInfo In GetType(clsTheme).GetFields()
            Console.WriteLine(field.Name & " = " & Convert.ToString(field.GetValue(frm.Theme)))
        Next
    End Sub
End Module
