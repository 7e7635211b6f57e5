''' <summary>
''' Runs LorvoLin through IPOPrint against the database that Helper.GetConnection opens, as the host
''' in example/Program.vb does. Each test first calls AddPurchaseOrder to rebuild one store's rows.
''' It then calls Print to build the report and checks the controls' Text, the detail DataSet, the
''' bindings, the watermark or the exception message. Each test uses its own store code from 901 to
''' 904, but every call also clears and refills the single shared Setup table.
''' </summary>
Public Class LorvoLinTests
    Private Shared ReadOnly PODate As New Date(2026, 12, 1)

    ''' <summary>
    ''' The parameters get no names, so Npgsql binds them by position: the first value fills $1, the
    ''' next $2, and so on.
    ''' </summary>
    Private Shared Sub Exec(ByVal Sql As String, ByVal ParamArray Values As Object())
        Using Con As DbConnection = Helper.GetConnection()
            Con.Open()
            Dim Cmd As DbCommand = Con.CreateCommand()
            Cmd.CommandText = Sql
            For Each Value As Object In Values
                Dim Param As DbParameter = Cmd.CreateParameter()
                Param.Value = Value
                Cmd.Parameters.Add(Param)
            Next
            Cmd.ExecuteNonQuery()
        End Using
    End Sub

    ' Store StoreCode with supplier "S" & StoreCode and PO A15 of 01/12/2026, pending, with two lines.
    Private Shared Sub AddPurchaseOrder(ByVal StoreCode As Integer, ByVal TransactionValidity As Boolean)
        ' Clears this store's rows so that a rerun, or a test that deleted some of them, starts
        ' from the same state.
        For Each Table As String In {"POLines", "POHeaders", "Options", "Stores"}
            Exec("DELETE FROM " & Table & " WHERE StoreCode = $1", StoreCode)
        Next
        Exec("DELETE FROM Suppliers WHERE SupplierCode = $1", "S" & StoreCode)
        ' Setup holds one client name, and GetClientName reads it with ExecuteScalar, so it is
        ' wiped rather than added to.
        Exec("DELETE FROM Setup")
        Exec("INSERT INTO Setup VALUES ($1)", "Lorvo Retail")
        Exec("INSERT INTO Stores (StoreCode, StoreName, Address1, CityName, Pincode, LandLine, Mobile, TINNumber) VALUES ($1, $2, $3, $4, $5, $6, $7, $8)",
             StoreCode, "T. Nagar", "12 Main Road", "Chennai", "600017", "044", "98400", "TIN1")
        Exec("INSERT INTO Suppliers (SupplierCode, SupplierName, Address1, CityName, PinCode, LandLine, POValidityDays, PODLeadTime) VALUES ($1, $2, $3, $4, $5, $6, $7, $8)",
             "S" & StoreCode, "Ravi Traders", "4 Mill Street", "Madurai", "625001", "0452", 30, 7)
        ' Products are shared by every store and never deleted, so a second run must skip the
        ' existing codes instead of failing.
        Exec("INSERT INTO Products (ProductCode, EANCode, ProductName, UnitDescription) VALUES ($1, $2, $3, $4), ($5, $6, $7, $8) ON CONFLICT DO NOTHING",
             "P1", "8901", "Rice 5kg", "Bag", "P2", "8902", "Dal 1kg", "Pkt")
        ' Status False is what a pending PO stores, so Print must pass IsPending False to find it;
        ' TransactionValidity decides the watermark.
        Exec("INSERT INTO POHeaders (StoreCode, PODate, POSeries, PONumber, Status, PoStatusDesc, SupplierCode, TransactionValidity, Remarks) VALUES ($1, $2, $3, $4, $5, $6, $7, $8, $9)",
             StoreCode, PODate, "A", 15, False, "Pending", "S" & StoreCode, TransactionValidity, "Urgent")
        ' Both lines reuse $1 to $4 as their key. Quantities 10 and 4 total 14, and amounts 110
        ' and 11 total 121.
        Exec("INSERT INTO POLines VALUES ($1, $2, $3, $4, $5, $6, $7, $8, $9, $10), ($1, $2, $3, $4, $11, $12, $13, $14, $15, $16)",
             StoreCode, PODate, "A", 15, 1, "P1", 10D, 12.5D, 11D, 110D, 2, "P2", 4D, 3D, 2.75D, 11D)
    End Sub

    ''' <summary>
    ''' FilePath is left unset because the report is returned and inspected, not exported.
    ''' </summary>
    Private Shared Function Print(ByVal StoreCode As Integer, ByVal Number As Integer, ByVal IsPending As Boolean) As RPO4LorvoLin
        Dim POPrint As IPOPrint = New LorvoLin()
        POPrint.StoreCode = StoreCode
        POPrint.TransactionDate = PODate
        POPrint.TransactionSeries = "A"
        POPrint.TransactionNumber = Number
        POPrint.IsPending = IsPending
        Return CType(POPrint.CreatePrint(), RPO4LorvoLin)
    End Function

    <Fact>
    Public Sub PrintsThePurchaseOrder()
        AddPurchaseOrder(901, False)
        Dim Report As RPO4LorvoLin = Print(901, 15, False)

        ' The client name from Setup heads the store address, while the store's own name appears
        ' in the PO number as "T. Nagar/A15".
        Assert.Equal("Lorvo Retail," & vbCrLf & "12 Main Road," & vbCrLf & "Chennai - 600017" & vbCrLf & "Phone No : 044" & vbCrLf, Report.CellStoreAdd.Text)
        Assert.Equal("Ravi Traders, " & vbCrLf & "4 Mill Street," & vbCrLf & "Madurai- 625001" & vbCrLf & " Phone No : 0452" & vbCrLf, Report.XrCellToSuppAddress.Text)
        Assert.Equal("T. Nagar/A15", Report.CellPONumber.Text)
        Assert.Equal("01/12/2026", Report.CellPoDate.Text)
        ' The delivery date adds the supplier's lead time of 7 days to the PO date: 01/12 becomes
        ' 08/12/2026.
        Assert.Equal("08/12/2026", Report.CellDeliveryDate.Text)
        ' Validity counts from the delivery date: 08/12/2026 plus 30 days is 07/01/2027.
        Assert.Equal("07/01/2027", Report.CellPOValid.Text)
        Assert.Equal("Invoice to be raised on Lorvo Retail", Report.cellSBrandName.Text)
        Assert.Equal("14", Report.XrTotQty.Text)
        Assert.Equal("2", Report.CellNoofItems.Text)
        Assert.Equal("121.00", Report.XrTotAmount.Text)
        Assert.Equal("", Report.Watermark.Text)

        Dim Lines As DataTable = CType(Report.DetailReport.DataSource, DataSet).Tables(Report.DetailReport.DataMember)
        ' The cells come back as strings, with the amounts formatted to two places, so 12.5 reads
        ' "12.50".
        Assert.Equal({"1", "8901", "P1", "Rice 5kg", "10", "Bag", "12.50", "11.00", "", "", "", "110.00"}, Lines.Rows(0).ItemArray)
        Assert.Equal("Dal 1kg", CStr(Lines.Rows(1)("ProductName")))
        Assert.Equal("Products.NetAmount", Report.CellAmount.DataBindings(0).DataMember)
    End Sub

    <Fact>
    Public Sub PrintsTheWatermarkOnlyWhenTheStoreAsksForIt()
        AddPurchaseOrder(902, True)
        ' Option 119 alone does not show a watermark, even though this PO has TransactionValidity
        ' True.
        Exec("INSERT INTO Options VALUES (1, 119, $1, $2)", 902, "Not valid")
        Assert.Equal("", Print(902, 15, False).Watermark.Text)

        ' Once option 118 is "1", the text of option 119 appears in upper case.
        Exec("INSERT INTO Options VALUES (1, 118, $1, $2)", 902, "1")
        Assert.Equal("NOT VALID", Print(902, 15, False).Watermark.Text)
    End Sub

    <Fact>
    Public Sub AnUnknownPurchaseOrderThrows()
        AddPurchaseOrder(903, False)
        ' PO number 99 has no header row.
        Assert.Equal("Invalid Header: No Record Found", Assert.Throws(Of ApplicationException)(Function() Print(903, 99, False)).Message)
        ' Status holds False for a pending PO, so the pending flag must match it too.
        Assert.Equal("Invalid Header: No Record Found", Assert.Throws(Of ApplicationException)(Function() Print(903, 15, True)).Message)
    End Sub

    <Fact>
    Public Sub AMissingPartOfThePurchaseOrderThrows()
        AddPurchaseOrder(904, False)
        Exec("DELETE FROM Suppliers WHERE SupplierCode = $1", "S904")
        ' The message ends with the name of the lookup that failed. Each delete below shows the
        ' order of the checks: with the lines still present, the store is reported before the
        ' supplier, and once the lines are gone the detail error comes first.
        Assert.EndsWith(" - ssp_GetSupplierDetails4PrintOut", Assert.Throws(Of ApplicationException)(Function() Print(904, 15, False)).Message)

        Exec("DELETE FROM Stores WHERE StoreCode = $1", 904)
        Assert.EndsWith(" - ssp_GetStoreDetails4PrintOut", Assert.Throws(Of ApplicationException)(Function() Print(904, 15, False)).Message)

        Exec("DELETE FROM POLines WHERE StoreCode = $1", 904)
        Assert.Equal("Invalid Detail: No Record Found", Assert.Throws(Of ApplicationException)(Function() Print(904, 15, False)).Message)
    End Sub
End Class
