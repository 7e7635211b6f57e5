Namespace Global.Fennoren.Shopaid.Interfaces
    ''' <summary>
    ''' The host's contract for a purchase order print: it sets the PO's keys, then calls CreatePrint.
    ''' </summary>
    Public Interface IPOPrint
        Function CreatePrint() As Object
        Property FilePath() As String
        Property Mode() As String
        Property StoreCode() As Integer
        Property TerminalNumber() As Integer
        Property TransactionDate() As Date
        Property TransactionNumber() As Integer
        Property TransactionSeries() As String
        Property Type() As String
        Property IsPending() As Boolean
        Property ImagePath() As String
    End Interface
End Namespace
