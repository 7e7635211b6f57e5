Namespace Global.Fennoren.Shopaid.Data4Sql
    ''' <summary>
    ''' Reads the client's setup.
    ''' </summary>
    Public Class Setup
        ''' <summary>
        ''' The client name kept in the setup table, or "" when there is none.
        ''' </summary>
        Public Shared Function GetClientName(ByVal Con As DbConnection) As String
            Dim Cmd As DbCommand = Con.CreateCommand()
            Cmd.CommandText = "SELECT ClientName FROM Setup"
            Return CStr(Cmd.ExecuteScalar())
        End Function
    End Class
End Namespace
