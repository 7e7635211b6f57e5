Namespace Global.Fennoren.Web.Help
    ''' <summary>
    ''' Database helpers shared by the prints: the connection, the store's options and its precision.
    ''' </summary>
    Public Class Helper
        ''' <summary>
        ''' A new connection to the database named by FENNOREN_DB, or to the local one that db/start.sh makes.
        ''' </summary>
        Public Shared Function GetConnection() As DbConnection
            Return New NpgsqlConnection(If(Environment.GetEnvironmentVariable("FENNOREN_DB"), "Host=localhost;Username=fennoren;Password=fennoren;Database=fennoren"))
        End Function

        ''' <summary>
        ''' The format string for the store's decimal places: 2 gives "0.00". Only Con and StoreCode
        ''' are read; the other arguments are taken as the callers pass them.
        ''' </summary>
        Public Shared Function GetPrecision4XtraReports(ByVal Con As DbConnection, ByVal Flag1 As Boolean, ByVal StoreCode As Integer, ByVal Flag2 As Boolean, ByVal Value1 As Object, ByVal Flag3 As Boolean, ByVal Value2 As Object) As String
            Dim Cmd As DbCommand = Con.CreateCommand()
            Cmd.CommandText = "SELECT DecimalPlaces FROM Stores WHERE StoreCode = @StoreCode"
            Cmd.Parameters.Add(New NpgsqlParameter("StoreCode", StoreCode))
            Dim Places As Integer = CInt(Cmd.ExecuteScalar())
            If Places = 0 Then Return "0"
            Return "0." & New String("0"c, Places)
        End Function

        ''' <summary>
        ''' Turns a dd/MM/yyyy date into yyyy-MM-dd.
        ''' </summary>
        Public Shared Function DateFormat(ByVal Value As String) As String
            Dim Parts As String() = Value.Split("/"c)
            Return Parts(2) & "-" & Parts(1) & "-" & Parts(0)
        End Function

        ''' <summary>
        ''' The store's value of an option, or Nothing when it has none.
        ''' </summary>
        Public Shared Function GetOptionValue(ByVal OptionGroup As Integer, ByVal OptionId As Integer, ByVal StoreCode As Integer, ByVal Con As DbConnection, ByVal Transaction As DbTransaction) As Object
            Dim Cmd As DbCommand = Con.CreateCommand()
            Cmd.Transaction = Transaction
            Cmd.CommandText = "SELECT OptionValue FROM Options WHERE OptionGroup = @OptionGroup AND OptionId = @OptionId AND StoreCode = @StoreCode"
            Cmd.Parameters.Add(New NpgsqlParameter("OptionGroup", OptionGroup))
            Cmd.Parameters.Add(New NpgsqlParameter("OptionId", OptionId))
            Cmd.Parameters.Add(New NpgsqlParameter("StoreCode", StoreCode))
            Return Cmd.ExecuteScalar()
        End Function
    End Class
End Namespace
