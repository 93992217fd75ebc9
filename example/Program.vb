' Signs a user in and checks the installation through cosuserwebdesktop, at the address App.config gives.
' Usage: example.exe UserId Password Uniqueid GPID GUID
Module Program
    Sub Main(args() As String)
        Dim service As New cosuserwebdesktop()
        Show("validatelogin", service.validatelogin(args(0), args(1), args(2), args(3)))
        Show("ValidateSystem", service.ValidateSystem(args(2), args(4)))
    End Sub

    Private Sub Show(operation As String, table As DataTable)
        If table.Rows.Count = 0 Then Console.WriteLine(operation & ": no row came back")
        For Each row As DataRow In table.Rows
            Console.WriteLine(operation & ": " & String.Join(", ", table.Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName & "=" & row(c).ToString())))
        Next
    End Sub
End Module
