''' <summary>
''' The purchase order report that LorvoLin fills: store, supplier and PO details in the header,
''' one row of DetailReport per product line, and the totals in the footer.
''' </summary>
Public Class RPO4LorvoLin
    Inherits XtraReport

    ''' <summary>
    ''' These are public so that the filling code and the tests can set and read each control's Text
    ''' directly.
    ''' </summary>
    Public lblStoreAddress As New XRLabel
    Public CellStoreAdd, CellstoreVatAndLST, CellStoreCST, cellSBrandName As New XRTableCell
    Public CellPONumber, CellPoDate, CellPODay, CellPoStatus, CellPOValid, CelllPONumberAnddate, CellpoDateNew As New XRTableCell
    Public CellDeliveryDate, CellDeliveryDay, CellPaymentTerms As New XRTableCell
    Public CellSupplierID, XrCellToSuppAddress, CellSupplVATANDLST, CellsuppCST As New XRTableCell

    ''' <summary>
    ''' ExportToText writes one tab-separated line for each row of the DataSet table that DataMember
    ''' names. It casts DataSource to DataSet, so that table must be set before export.
    ''' </summary>
    Public DetailReport As New DetailReportBand
    Public CellSNo, CellEAN, CellProductNo, CellProductname, CellQty, CellUm As New XRTableCell
    Public CellRate, CellCostPrice, CellVat, cellSize, CellColor, CellAmount As New XRTableCell

    Public XrTotQty, CellNoofItems, XrTotAmount, CellRemarks As New XRTableCell

    Public Sub New()
        Dim ReportHeader As New ReportHeaderBand
        ' ExportToText prints the header controls one per line in exactly this order.
        ReportHeader.Controls.AddRange({lblStoreAddress, CellStoreAdd, CellstoreVatAndLST, CellStoreCST,
            CellPONumber, CellPoDate, CellPODay, CellPoStatus, CellPOValid, CelllPONumberAnddate, CellpoDateNew,
            CellDeliveryDate, CellDeliveryDay, CellPaymentTerms,
            CellSupplierID, XrCellToSuppAddress, CellSupplVATANDLST, CellsuppCST, cellSBrandName})
        ' The order of these cells sets the column order of each exported detail line.
        DetailReport.Controls.AddRange({CellSNo, CellEAN, CellProductNo, CellProductname, CellQty, CellUm,
            CellRate, CellCostPrice, CellVat, cellSize, CellColor, CellAmount})
        Dim ReportFooter As New ReportFooterBand
        ReportFooter.Controls.AddRange({XrTotQty, CellNoofItems, XrTotAmount, CellRemarks})
        ' The bands are exported in the order they are added: header, then lines, then totals.
        Bands.AddRange({ReportHeader, DetailReport, ReportFooter})
    End Sub
End Class
