' Builds a purchase order printout for the IPOPrint interface. Callers set the store, transaction
' date, number, series and pending flag through the properties, then call CreatePrint. CreatePrint
' opens a connection from Helper and gets the PO header and detail as XML strings from
' POPrintHelper, loading them into DataSets. It then gets the store and supplier details as XML
' through stored procedures and turns their attributes into address blocks. Finally it fills the
' RPO4LorvoLin cells, binds the detail rows to the report's detail band and returns the report
' object. The shared Con field is closed in a Finally block however the call ends.
Imports System.IO
Imports System.Text

Imports System.Xml

Imports System.Web
Imports Fennoren.Web.Help
Imports Fennoren.Shopaid.Interfaces
Imports Fennoren.Web.Util4POPrint

Imports DevExpress.Utils
Imports DevExpress.XtraPrinting.Drawing
Imports DevExpress.XtraReports.UI

Imports System.Data
Imports System.Data.Common
Imports Fennoren.Shopaid.Data4Sql
Imports System.Drawing

Public Class LorvoLin
    Implements IPOPrint

    ''' <summary>
    ''' These fields back the IPOPrint properties. CreatePrint reads the store code, date, number,
    ''' series and pending flag, and it overwrites Print_StoreCode and Print_TransactionDate while
    ''' it runs, so the properties read differently afterwards.
    ''' </summary>
    Private Print_StoreCode As Integer
    Private Print_TerminalNumber As Integer
    Private Print_TransactionDate As Date
    Private Print_TransactionNumber As Integer
    Private Print_TransactionSeries As String
    Private Print_Type As String
    Private Print_FilePath As String
    Private Print_Mode As String
    Private Print_ImagePath As String
    Private Print_IsPending As Boolean

    ''' <summary>
    ''' Con is replaced through Helper.GetConnection on each CreatePrint call, opened there if
    ''' needed, and closed in that call's Finally block.
    ''' </summary>
    Private Con As DbConnection
    Private Cmd As DbCommand
    Private ParentFolderName As String
    Private ParamTable As Hashtable
    Private Adp As DbDataAdapter
    ''' <summary>
    ''' Result is what CreatePrint hands back: either the filled RPO4LorvoLin report or the string
    ''' "No Records".
    ''' </summary>
    Private Result As Object

    ''' <summary>
    ''' This returns the filled RPO4LorvoLin report. It throws an ApplicationException when the
    ''' header or detail is empty, or when the store or supplier details are not returned as the
    ''' expected XML.
    ''' </summary>
    Public Function CreatePrint() As Object Implements Shopaid.Interfaces.IPOPrint.CreatePrint
        Dim PrecisionString As String = Nothing
        Dim SBrandName As String = ""
        Dim SupplierName, PODetails As String

        Dim StoreDetails, SupplierDetails, POHeader As String

        Dim dsPOInfo, dsPODetails As DataSet

        ' sbStoreAddress builds the multi-line store address for CellStoreAdd.
        ' sbStoreAddressLine builds the same parts on one line for lblStoreAddress.
        Dim sbStoreAddress As StringBuilder = New StringBuilder
        Dim sbStoreAddressLine As StringBuilder = New StringBuilder
        Dim sbToSupp As StringBuilder = New StringBuilder
        Dim ListOfParameter As Hashtable
        ' RowCount is the number of detail rows, and RemainingRows is that count modulo 28; for
        ' example, 30 rows give 2.
        Dim RowCount, RemainingRows As Integer
        Dim PODate, PONoSeriesNo As String
        Try

            Dim RPO4LorvoLin As RPO4LorvoLin
            Dim xmlStoreDoc, xmlSupDoc As XmlDocument
            Dim xmlStoreNode, xmlSupplierNode As XmlNode

            Dim PODateParts As String()
            Dim rdr As StringReader
            Con = Helper.GetConnection()
            ' The connection is opened only when it is not already open, so a connection handed
            ' back open by Helper is used as is.
            If Con.State <> ConnectionState.Open Then Con.Open()

            RPO4LorvoLin = New RPO4LorvoLin
            ListOfParameter = New Hashtable


            PODate = Format(Print_TransactionDate, "yyyy-MM-dd")
            Print_TransactionDate = CDate(Format(Print_TransactionDate, "yyyy-MM-dd"))


            ' The same parameter table, with the keys PODate, PONumber, SCode, Status and
            ' POSeries, is passed to both the header and the detail fetch.
            ListOfParameter.Add("PODate", Print_TransactionDate)

            ListOfParameter.Add("PONumber", Print_TransactionNumber)

            ListOfParameter.Add("SCode", Print_StoreCode)

            ' Status carries the IsPending property, so the caller's flag decides which set of
            ' orders the helper reads.
            ListOfParameter.Add("Status", IsPending) '' False - To check in PendingPO 
            ListOfParameter.Add("POSeries", Print_TransactionSeries)

            ' The series and number are joined with no separator; series "A" and number 123 give
            ' "A123", which is later shown after the store name.
            PONoSeriesNo = Print_TransactionSeries & Print_TransactionNumber


            POHeader = POPrintHelper.GetPOCopyHeader4Print(Con, ListOfParameter, PrecisionString)

            ' A header that is Nothing, empty or the literal "No Record Found" raises an
            ' ApplicationException whose message carries that header text.
            If POHeader Is Nothing Or POHeader = "No Record Found" Or POHeader = "" Then
                Throw New ApplicationException("Invalid Header: " & POHeader)
            End If


            ' The precision comes from the store's settings and shapes how the detail XML is
            ' produced.
            PrecisionString = Helper.GetPrecision4XtraReports(Con, False, Print_StoreCode, False, Nothing, False, Nothing)
            PODetails = POPrintHelper.GetPOCopyDetail4Print(Con, ListOfParameter, PrecisionString)
            ' The detail result is held to the same three checks as the header before any parsing
            ' starts.
            If PODetails Is Nothing Or PODetails = "No Record Found" Or PODetails = "" Then
                Throw New ApplicationException("Invalid Detail: " & PODetails)
            End If


            If POHeader <> "No Record Found" Then
                rdr = New StringReader(POHeader)
                dsPOInfo = New DataSet
                ' ReadXml infers the tables from the XML, and only the first table of each DataSet
                ' is used afterwards.
                dsPOInfo.ReadXml(rdr)
                rdr = New StringReader(PODetails)
                dsPODetails = New DataSet
                dsPODetails.ReadXml(rdr)
                ' The rename to "Products" is what the DataMember and every "Products.Column"
                ' binding below depend on; without it those bindings would not resolve.
                dsPODetails.Tables(0).TableName = "Products"
                Print_StoreCode = CInt(dsPOInfo.Tables(0).Rows(0).Item("SCode"))

                If Print_StoreCode <> 0 Then
                    ' The store code is passed as text. The reply is parsed only if it contains a
                    ' StoreDetails element; otherwise the exception message joins the header text
                    ' with the procedure name.
                    StoreDetails = POPrintHelper.GetResult4StoredProcedure("ssp_GetStoreDetails4PrintOut", CStr(Print_StoreCode))
                    If StoreDetails.Contains("<StoreDetails>") Then
                        xmlStoreDoc = New XmlDocument
                        xmlStoreDoc.LoadXml(StoreDetails)
                    Else
                        Throw New ApplicationException(POHeader & " - ssp_GetStoreDetails4PrintOut")
                    End If
                End If


                ' The XPath takes the first Store under StoreDetails. Every attribute below is
                ' read through .Value, so the procedure's reply must supply each of these
                ' attributes.
                xmlStoreNode = xmlStoreDoc.DocumentElement.SelectSingleNode("//StoreDetails/Store")
                ' An empty StoreBrandName falls back to the client name from Setup, and that name
                ' also appears on the invoice line at the end.
                If xmlStoreNode.Attributes("StoreBrandName").Value <> "" Then
                    SBrandName = xmlStoreNode.Attributes("StoreBrandName").Value
                Else
                    SBrandName = Setup.GetClientName(Con)
                End If

                ' The brand name gets a trailing comma only when Address1 follows it.
                If SBrandName <> "" And xmlStoreNode.Attributes("Address1").Value <> "" Then
                    sbStoreAddress.Append(SBrandName & "," & vbNewLine)
                    sbStoreAddressLine.Append(SBrandName & ",")
                Else
                    sbStoreAddress.Append(SBrandName & vbNewLine)
                    sbStoreAddressLine.Append(SBrandName)
                End If

                ' Whenever Address1 is non-empty it is written with a trailing comma, whatever
                ' Address2 holds. When Address1 is empty and Address2 is not, an empty string is
                ' appended, which in the multi-line text is just a newline.
                If xmlStoreNode.Attributes("Address1").Value <> "" And xmlStoreNode.Attributes("Address2").Value <> "" Then
                    sbStoreAddress.Append(xmlStoreNode.Attributes("Address1").Value & "," & vbNewLine)
                    sbStoreAddressLine.Append(xmlStoreNode.Attributes("Address1").Value & ",")
                Else
                    If xmlStoreNode.Attributes("Address1").Value <> "" And xmlStoreNode.Attributes("Address2").Value = "" Then
                        sbStoreAddress.Append(xmlStoreNode.Attributes("Address1").Value & "," & vbNewLine)
                        sbStoreAddressLine.Append(xmlStoreNode.Attributes("Address1").Value & ",")
                    End If
                    If xmlStoreNode.Attributes("Address1").Value = "" And xmlStoreNode.Attributes("Address2").Value <> "" Then
                        sbStoreAddress.Append(xmlStoreNode.Attributes("Address1").Value & vbNewLine)
                        sbStoreAddressLine.Append(xmlStoreNode.Attributes("Address1").Value)
                    End If
                End If

                ' Address2 follows the same pattern against Address3: written with a comma when
                ' non-empty, and only a bare newline in the multi-line text when Address2 is empty
                ' but Address3 is not.
                If xmlStoreNode.Attributes("Address2").Value <> "" And xmlStoreNode.Attributes("Address3").Value <> "" Then
                    sbStoreAddress.Append(xmlStoreNode.Attributes("Address2").Value & "," & vbNewLine)
                    sbStoreAddressLine.Append(xmlStoreNode.Attributes("Address2").Value & ",")
                Else
                    If xmlStoreNode.Attributes("Address2").Value <> "" And xmlStoreNode.Attributes("Address3").Value = "" Then
                        sbStoreAddress.Append(xmlStoreNode.Attributes("Address2").Value & "," & vbNewLine)
                        sbStoreAddressLine.Append(xmlStoreNode.Attributes("Address2").Value & ",")
                    End If
                    If xmlStoreNode.Attributes("Address2").Value = "" And xmlStoreNode.Attributes("Address3").Value <> "" Then
                        sbStoreAddress.Append(xmlStoreNode.Attributes("Address2").Value & vbNewLine)
                        sbStoreAddressLine.Append(xmlStoreNode.Attributes("Address2").Value)
                    End If
                End If

                ' Address3 ends with a comma and newline in the multi-line text but with nothing
                ' in the single-line text, so it runs straight into the city part there.
                If xmlStoreNode.Attributes("Address3").Value <> "" Then
                    sbStoreAddress.Append(xmlStoreNode.Attributes("Address3").Value & "," & vbNewLine)
                    sbStoreAddressLine.Append(xmlStoreNode.Attributes("Address3").Value)
                End If

                ' A Pincode of "0" counts as missing. CityName "C" with Pincode "500" gives "C -
                ' 500", while CityName "C" with Pincode "0" gives "C,".
                If xmlStoreNode.Attributes("CityName").Value <> "" And (xmlStoreNode.Attributes("Pincode").Value <> "" And xmlStoreNode.Attributes("Pincode").Value <> "0") Then
                    sbStoreAddress.Append(xmlStoreNode.Attributes("CityName").Value & " - " & xmlStoreNode.Attributes("Pincode").Value & vbNewLine)
                    sbStoreAddressLine.Append(xmlStoreNode.Attributes("CityName").Value & " - " & xmlStoreNode.Attributes("Pincode").Value & ",")
                Else
                    If xmlStoreNode.Attributes("CityName").Value <> "" And (xmlStoreNode.Attributes("Pincode").Value = "" Or xmlStoreNode.Attributes("Pincode").Value = "0") Then
                        sbStoreAddress.Append(xmlStoreNode.Attributes("CityName").Value & "," & vbNewLine)
                        sbStoreAddressLine.Append(xmlStoreNode.Attributes("CityName").Value & ",")
                    End If
                    If xmlStoreNode.Attributes("CityName").Value = "" And (xmlStoreNode.Attributes("Pincode").Value <> "" And xmlStoreNode.Attributes("Pincode").Value <> "0") Then
                        sbStoreAddress.Append(xmlStoreNode.Attributes("Pincode").Value & "," & vbNewLine)
                        sbStoreAddressLine.Append(xmlStoreNode.Attributes("Pincode").Value & ",")
                    End If
                End If

                ' The landline number is preferred, and the mobile number is used only when the
                ' landline is empty. The single-line text ends here without a trailing comma.
                If xmlStoreNode.Attributes("LandLine").Value <> "" Then
                    sbStoreAddress.Append("Phone No : " & xmlStoreNode.Attributes("LandLine").Value & vbNewLine)
                    sbStoreAddressLine.Append("Phone No : " & xmlStoreNode.Attributes("LandLine").Value)
                Else
                    If xmlStoreNode.Attributes("Mobile").Value <> "" Then
                        sbStoreAddress.Append("Phone No : " & xmlStoreNode.Attributes("Mobile").Value & vbNewLine)
                        sbStoreAddressLine.Append("Phone No : " & xmlStoreNode.Attributes("Mobile").Value)
                    End If
                End If

                ' The one-line form goes to lblStoreAddress and the multi-line form goes to
                ' CellStoreAdd.
                RPO4LorvoLin.lblStoreAddress.Text = sbStoreAddressLine.ToString
                RPO4LorvoLin.CellStoreAdd.Text = sbStoreAddress.ToString

                ' The TIN and CST cells are set only when the values are non-empty, so empty
                ' values leave the report's designed text in place.
                If xmlStoreNode.Attributes("TINNumber").Value <> "" Then
                    RPO4LorvoLin.CellstoreVatAndLST.Text = xmlStoreNode.Attributes("TINNumber").Value
                End If

                If xmlStoreNode.Attributes("CSTNumber").Value <> "" Then
                    RPO4LorvoLin.CellStoreCST.Text = xmlStoreNode.Attributes("CSTNumber").Value
                End If


                ' The PO day from the header row is wrapped as "( value )".
                RPO4LorvoLin.CellPODay.Text = CStr("( " & dsPOInfo.Tables(0).Rows(0).Item("PoDay") & " )")
                RPO4LorvoLin.CellPoStatus.Text = CStr(dsPOInfo.Tables(0).Rows(0).Item("PoStatusDesc"))
                ' The supplier code comes from the header row and keys the supplier lookup below.
                Dim SupplierCode As String = CStr(dsPOInfo.Tables(0).Rows(0).Item("SupplierCode"))

                If SupplierCode <> "" And SupplierCode IsNot Nothing Then
                    ' The supplier reply must contain a SupplierDetails element, and it is checked
                    ' in the same way as the store reply.
                    SupplierDetails = POPrintHelper.GetResult4StoredProcedure("ssp_GetSupplierDetails4PrintOut", SupplierCode)
                    If SupplierDetails.Contains("<SupplierDetails>") Then
                        xmlSupDoc = New XmlDocument
                        xmlSupDoc.LoadXml(SupplierDetails)
                    Else
                        Throw New ApplicationException(POHeader & " - ssp_GetSupplierDetails4PrintOut")
                    End If
                End If

                xmlSupplierNode = xmlSupDoc.DocumentElement.SelectSingleNode("//SupplierDetails/Supplier")
                If xmlSupplierNode.Attributes("SupplierName").Value <> "" Or xmlSupplierNode.Attributes("SupplierName").Value IsNot Nothing Then
                    SupplierName = xmlSupplierNode.Attributes("SupplierName").Value
                End If

                RPO4LorvoLin.CellSupplierID.Text = xmlSupplierNode.Attributes("SupplierCode").Value

                If xmlSupplierNode.Attributes("SupplierName").Value <> "" Then
                    ' The supplier name ends with ", " and a newline, unlike the store brand,
                    ' which ends with a bare comma.
                    sbToSupp.Append(xmlSupplierNode.Attributes("SupplierName").Value & ", " & vbNewLine)
                End If

                ' In the supplier block each address part that is present is written on its own
                ' line ending with a comma, and an empty part adds nothing.
                If xmlSupplierNode.Attributes("SPAddress1").Value <> "" And xmlSupplierNode.Attributes("SPAddress2").Value <> "" Then
                    sbToSupp.Append(xmlSupplierNode.Attributes("SPAddress1").Value & "," & vbNewLine)
                    sbToSupp.Append(xmlSupplierNode.Attributes("SPAddress2").Value & "," & vbNewLine)
                Else
                    If xmlSupplierNode.Attributes("SPAddress1").Value <> "" And xmlSupplierNode.Attributes("SPAddress2").Value = "" Then
                        sbToSupp.Append(xmlSupplierNode.Attributes("SPAddress1").Value & "," & vbNewLine)
                    End If
                    If xmlSupplierNode.Attributes("SPAddress1").Value = "" And xmlSupplierNode.Attributes("SPAddress2").Value <> "" Then
                        sbToSupp.Append(xmlSupplierNode.Attributes("SPAddress2").Value & "," & vbNewLine)
                    End If
                End If

                If xmlSupplierNode.Attributes("SPAddress3").Value <> "" Then
                    sbToSupp.Append(xmlSupplierNode.Attributes("SPAddress3").Value & "," & vbNewLine)
                End If

                ' City and pin are joined with "- " here. Unlike the store block, a pin of "0" is
                ' not treated as missing.
                If xmlSupplierNode.Attributes("SPCityName").Value <> "" And xmlSupplierNode.Attributes("SPPinCode").Value <> "" Then
                    sbToSupp.Append(xmlSupplierNode.Attributes("SPCityName").Value & "- " & xmlSupplierNode.Attributes("SPPinCode").Value & vbNewLine)
                Else
                    If xmlSupplierNode.Attributes("SPCityName").Value <> "" And xmlSupplierNode.Attributes("SPPinCode").Value = "" Then
                        sbToSupp.Append(xmlSupplierNode.Attributes("SPCityName").Value & "," & vbNewLine)
                    End If
                    If xmlSupplierNode.Attributes("SPCityName").Value = "" And xmlSupplierNode.Attributes("SPPinCode").Value <> "" Then
                        sbToSupp.Append(xmlSupplierNode.Attributes("SPPinCode").Value & "," & vbNewLine)
                    End If
                End If

                ' The supplier phone line starts with a space, and the landline again takes
                ' precedence over the mobile number.
                If xmlSupplierNode.Attributes("SPLandLine").Value <> "" Then
                    sbToSupp.Append(" Phone No : " & xmlSupplierNode.Attributes("SPLandLine").Value & vbNewLine)
                Else
                    If xmlSupplierNode.Attributes("SPMobile").Value <> "" Then
                        sbToSupp.Append(" Phone No : " & xmlSupplierNode.Attributes("SPMobile").Value & vbNewLine)
                    End If
                End If

                Dim HeaderPODate As DateTime
                ' When POValidityDays is non-zero, the cell shows the header PODate plus that many
                ' days as dd/MM/yyyy; for example, 15 days after the 1st of a month shows the
                ' 16th.
                If CDbl(xmlSupplierNode.Attributes("POValidityDays").Value) <> 0 Then
                    HeaderPODate = CDate(Helper.DateFormat(CStr(dsPOInfo.Tables(0).Rows(0).Item("PODate"))))
                    RPO4LorvoLin.CellPOValid.Text = Format(HeaderPODate.AddDays(CDbl(xmlSupplierNode.Attributes("POValidityDays").Value)), "dd/MM/yyyy")
                End If

                'Displaying TIN and SLST numbers for suppliers

                If xmlSupplierNode.Attributes("TDCSTNumber").Value <> "" Then
                    RPO4LorvoLin.CellsuppCST.Text = xmlSupplierNode.Attributes("TDCSTNumber").Value
                End If
                If xmlSupplierNode.Attributes("TDTINNumber").Value <> "" Then
                    RPO4LorvoLin.CellSupplVATANDLST.Text = xmlSupplierNode.Attributes("TDTINNumber").Value
                End If

                RPO4LorvoLin.XrCellToSuppAddress.Text = sbToSupp.ToString

                ' The watermark is applied only when the header marks the transaction as
                ' validity-checked and store option 118 returns 1. Option 119 then supplies the
                ' text, which is upper-cased.
                If CBool(dsPOInfo.Tables(0).Rows(0).Item("TransactionValidity")) Then
                    If Helper.GetOptionValue(1, 118, Print_StoreCode, Con, Nothing) = 1 Then
                        Dim ValidityString As String = CStr(Helper.GetOptionValue(1, 119, Print_StoreCode, Con, Nothing))
                        If ValidityString <> "" Then

                            RPO4LorvoLin.Watermark.Text = ValidityString.ToUpper()
                            RPO4LorvoLin.Watermark.TextDirection = DirectionMode.ForwardDiagonal
                            RPO4LorvoLin.Watermark.ShowBehind = True
                            ' On the 0 to 255 transparency scale of DevExpress watermarks, 2 keeps
                            ' the red diagonal text almost opaque behind the content.
                            RPO4LorvoLin.Watermark.TextTransparency = 2
                            RPO4LorvoLin.Watermark.ForeColor = Drawing.Color.Red

                        End If
                    End If

                End If


                RowCount = dsPODetails.Tables(0).Rows.Count
                RemainingRows = RowCount Mod 28
                ' Splitting the yyyy-MM-dd text on "-" gives year, month and day, so the rebuilt
                ' PODate reads dd/MM/yyyy.
                PODateParts = PODate.Split("-"c)
                PODate = PODateParts(2) & "/" & PODateParts(1) & "/" & PODateParts(0)

                ' The PO number reads store name, slash, series and number; store "S1" with "A123"
                ' shows "S1/A123".
                RPO4LorvoLin.CellPONumber.Text = xmlStoreNode.Attributes("StoreName").Value & "/" & PONoSeriesNo
                RPO4LorvoLin.CellPoDate.Text = CStr(dsPOInfo.Tables(0).Rows(0).Item("PoDateNew"))
                RPO4LorvoLin.CellDeliveryDate.Text = CStr(dsPOInfo.Tables(0).Rows(0).Item("PODateANDLeadTime"))
                ' The payment terms cell shows the supplier's PODLeadTime followed by " (Credit
                ' Days)".
                RPO4LorvoLin.CellPaymentTerms.Text = xmlSupplierNode.Attributes("PODLeadTime").Value & " (Credit Days)"
                RPO4LorvoLin.CellPOValid.Text = CStr(dsPOInfo.Tables(0).Rows(0).Item("POValidityANDLeadTime"))
                RPO4LorvoLin.CellDeliveryDay.Text = CStr("( " & dsPOInfo.Tables(0).Rows(0).Item("PODateANDLeadDay") & " )")
                ' The detail band repeats once per row of the Products table, and each cell
                ' binding below reads one column of the current row.
                RPO4LorvoLin.DetailReport.DataSource = dsPODetails
                RPO4LorvoLin.DetailReport.DataMember = "Products"

                ' DataBindings.Add adds a new binding to each cell, which holds because every call
                ' builds a new RPO4LorvoLin.
                RPO4LorvoLin.CellSNo.DataBindings.Add("Text", dsPODetails, "Products.SNo")
                RPO4LorvoLin.CellEAN.DataBindings.Add("Text", dsPODetails, "Products.EANCode")
                RPO4LorvoLin.CellProductNo.DataBindings.Add("Text", dsPODetails, "Products.ProductCode")
                RPO4LorvoLin.CellProductname.DataBindings.Add("Text", dsPODetails, "Products.ProductName")
                RPO4LorvoLin.CellQty.DataBindings.Add("Text", dsPODetails, "Products.StockOrdered")
                RPO4LorvoLin.CellUm.DataBindings.Add("Text", dsPODetails, "Products.UnitDescription")
                RPO4LorvoLin.CellRate.DataBindings.Add("Text", dsPODetails, "Products.LandingRate")
                RPO4LorvoLin.CellCostPrice.DataBindings.Add("Text", dsPODetails, "Products.PurchasePrice")
                RPO4LorvoLin.CellVat.DataBindings.Add("Text", dsPODetails, "Products.ToonLabel")
                RPO4LorvoLin.cellSize.DataBindings.Add("Text", dsPODetails, "Products.Size")
                RPO4LorvoLin.CellColor.DataBindings.Add("Text", dsPODetails, "Products.Color")

                RPO4LorvoLin.CellAmount.DataBindings.Add("Text", dsPODetails, "Products.NetAmount")
                RPO4LorvoLin.XrTotQty.Text = CStr(dsPOInfo.Tables(0).Rows(0).Item("TotalQty"))
                RPO4LorvoLin.CellNoofItems.Text = CStr(dsPOInfo.Tables(0).Rows(0).Item("TotalItems"))
                ' The named format "Fixed" gives at least one digit before and two after the
                ' decimal point, so 1234.5 shows as "1234.50".
                RPO4LorvoLin.XrTotAmount.Text = Format(dsPOInfo.Tables(0).Rows(0).Item("SubTotal"), "FIXED")

                RPO4LorvoLin.CellRemarks.Text = CStr(dsPOInfo.Tables(0).Rows(0).Item("Remarks"))


                RPO4LorvoLin.CelllPONumberAnddate.Text = xmlStoreNode.Attributes("StoreName").Value & "/" & PONoSeriesNo
                RPO4LorvoLin.CellpoDateNew.Text = CStr(dsPOInfo.Tables(0).Rows(0).Item("PoDateNew"))

                ' The invoice line uses SBrandName, which is either the store's brand or the
                ' client-name fallback.
                RPO4LorvoLin.cellSBrandName.Text = "Invoice to be raised on " & SBrandName
                ' The report is returned as Object, so callers of IPOPrint must cast it before
                ' printing or exporting.
                Result = RPO4LorvoLin
            Else
                Result = "No Records"
            End If
            Return Result

        Catch ex As Exception
            Throw ex
        Finally
            ' The Finally block closes the connection whether the report was built or an exception
            ' was rethrown.
            If Con.State <> ConnectionState.Closed Then Con.Close()
        End Try

    End Function

    Public Property FilePath() As String Implements Shopaid.Interfaces.IPOPrint.FilePath
        Get
            Return Print_FilePath
        End Get
        Set(ByVal value As String)
            Print_FilePath = value
        End Set
    End Property

    Public Property Mode() As String Implements Shopaid.Interfaces.IPOPrint.Mode
        Get
            Return Print_Mode
        End Get
        Set(ByVal value As String)
            Print_Mode = value
        End Set
    End Property
    ''' <summary>
    ''' After CreatePrint, this returns the SCode read from the PO header rather than the value the
    ''' caller set.
    ''' </summary>
    Public Property StoreCode() As Integer Implements Shopaid.Interfaces.IPOPrint.StoreCode
        Get
            Return Print_StoreCode
        End Get
        Set(ByVal value As Integer)
            Print_StoreCode = value
        End Set
    End Property
    Public Property TerminalNumber() As Integer Implements Shopaid.Interfaces.IPOPrint.TerminalNumber
        Get
            Return Print_TerminalNumber
        End Get
        Set(ByVal value As Integer)
            Print_TerminalNumber = value
        End Set
    End Property
    ''' <summary>
    ''' After CreatePrint, this returns the date with its time part set to midnight.
    ''' </summary>
    Public Property TransactionDate() As Date Implements Shopaid.Interfaces.IPOPrint.TransactionDate
        Get
            Return Print_TransactionDate
        End Get
        Set(ByVal value As Date)
            Print_TransactionDate = value
        End Set
    End Property
    Public Property TransactionNumber() As Integer Implements Shopaid.Interfaces.IPOPrint.TransactionNumber
        Get
            Return Print_TransactionNumber
        End Get
        Set(ByVal value As Integer)
            Print_TransactionNumber = value
        End Set
    End Property
    Public Property TransactionSeries() As String Implements Shopaid.Interfaces.IPOPrint.TransactionSeries
        Get
            Return Print_TransactionSeries
        End Get
        Set(ByVal value As String)
            Print_TransactionSeries = value
        End Set
    End Property

    Public Property Type() As String Implements Shopaid.Interfaces.IPOPrint.Type
        Get
            Return Print_Type
        End Get
        Set(ByVal value As String)
            Print_Type = value
        End Set
    End Property

    ''' <summary>
    ''' CreatePrint passes this flag to the PO helpers as the "Status" parameter.
    ''' </summary>
    Public Property IsPending() As Boolean Implements Shopaid.Interfaces.IPOPrint.IsPending
        Get
            Return Print_IsPending
        End Get
        Set(ByVal value As Boolean)
            Print_IsPending = value
        End Set
    End Property

    Public Property ImagePath() As String Implements Shopaid.Interfaces.IPOPrint.ImagePath
        Get
            Return Print_ImagePath
        End Get
        Set(ByVal value As String)
            Print_ImagePath = value
        End Set
    End Property

End Class
