''' <summary>
''' Does the host's part: prints one purchase order through IPOPrint and exports the report as text.
''' Arguments: store code, PO date (yyyy-MM-dd), series, number, pending flag, output file.
''' </summary>
Module Program
    Function Main(ByVal Args As String()) As Integer
        Dim POPrint As IPOPrint = New LorvoLin()
        POPrint.StoreCode = CInt(Args(0))
        POPrint.TransactionDate = CDate(Args(1))
        POPrint.TransactionSeries = Args(2)
        POPrint.TransactionNumber = CInt(Args(3))
        POPrint.IsPending = CBool(Args(4))
        POPrint.FilePath = Args(5)
        Try
            CType(POPrint.CreatePrint(), XtraReport).ExportToText(POPrint.FilePath)
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Return 1
        End Try
        Console.WriteLine("Printed to " & POPrint.FilePath)
        Return 0
    End Function
End Module
