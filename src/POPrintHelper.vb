Namespace Global.Fennoren.Web.Util4POPrint
    ''' <summary>
    ''' Reads a purchase order and the store and supplier details that its print shows.
    ''' </summary>
    Public Class POPrintHelper
        ''' <summary>
        ''' The PO header as DataSet XML, or "No Record Found".
        ''' </summary>
        Public Shared Function GetPOCopyHeader4Print(ByVal Con As DbConnection, ByVal ListOfParameter As Hashtable, ByVal PrecisionString As String) As String
            Return GetPOXml(Con, "ssp_GetPOCopyHeader4Print", ListOfParameter, Nothing)
        End Function

        ''' <summary>
        ''' The PO lines as DataSet XML, or "No Record Found". The amounts take the precision string
        ''' when one is given.
        ''' </summary>
        Public Shared Function GetPOCopyDetail4Print(ByVal Con As DbConnection, ByVal ListOfParameter As Hashtable, ByVal PrecisionString As String) As String
            Return GetPOXml(Con, "ssp_GetPOCopyDetail4Print", ListOfParameter, PrecisionString, "LandingRate", "PurchasePrice", "NetAmount")
        End Function

        ''' <summary>
        ''' The text that the named database function returns for one value.
        ''' </summary>
        Public Shared Function GetResult4StoredProcedure(ByVal ProcName As String, ByVal Value As String) As String
            Using Con As DbConnection = Helper.GetConnection()
                Con.Open()
                Dim Cmd As DbCommand = Con.CreateCommand()
                Cmd.CommandText = "SELECT " & ProcName & "(@Value)"
                Cmd.Parameters.Add(New NpgsqlParameter("Value", Value))
                Return CStr(Cmd.ExecuteScalar())
            End Using
        End Function

        Private Shared Function GetPOXml(ByVal Con As DbConnection, ByVal FunctionName As String, ByVal ListOfParameter As Hashtable, ByVal PrecisionString As String, ByVal ParamArray AmountColumns As String()) As String
            Dim Cmd As DbCommand = Con.CreateCommand()
            Cmd.CommandText = "SELECT * FROM " & FunctionName & "(@PODate, @PONumber, @SCode, @Status, @POSeries)"
            For Each Entry As DictionaryEntry In ListOfParameter
                Cmd.Parameters.Add(New NpgsqlParameter(CStr(Entry.Key), Entry.Value))
            Next
            Dim Ds As New DataSet
            Dim Adp As New NpgsqlDataAdapter(CType(Cmd, NpgsqlCommand))
            Adp.Fill(Ds)
            If Ds.Tables(0).Rows.Count = 0 Then Return "No Record Found"
            If PrecisionString IsNot Nothing Then
                For Each Row As DataRow In Ds.Tables(0).Rows
                    For Each Column As String In AmountColumns
                        Row(Column) = Format(Val(Row(Column)), PrecisionString)
                    Next
                Next
            End If
            Return Ds.GetXml()
        End Function
    End Class
End Namespace
