' Builds a DevExpress transfer-out printout for one transaction. The caller sets the sending
' store, receiving store, date, number and series through the ITOPrint properties, then calls
' CreatePrint, which returns the filled report as Object. CreatePrint opens the shared connection
' field and fetches header and detail XML through ToPrintHelper. It also fetches address XML for
' both stores through a stored procedure. Header attributes fill labels, totals and an optional
' watermark, while detail rows are folded into a DataTable of paired quantity and price rows
' spread over six size columns.
Imports System.Data.Common
Imports System.Web
Imports System.Xml
Imports System.IO
Imports System.Text
Imports DevExpress.XtraReports
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraPrinting.Drawing

Imports System.Drawing

Imports Fennoren.Shopaid.Data4Sql
Imports Fennoren.Shopaid.Interfaces
Imports Fennoren.Web.Help
Imports Fennoren.Web.Util4TOPrint
Imports DevExpress.XtraReports.UI

''' <summary>
''' ITOPrint implementation whose only real work is CreatePrint. Every property is a plain
''' pass-through to a private field and none checks its value, so a zero store code or an empty
''' series reaches the helpers unchanged.
''' </summary>
Public Class ObtaLix
    Implements Fennoren.Shopaid.Interfaces.ITOPrint

    ''' <summary>
    ''' Backing fields for the ITOPrint properties. CreatePrint reads the two store codes, date,
    ''' number, series and mode from them, so these must be set before it is called.
    ''' </summary>
    Private Print_FilePath As String
    Private Print_ImagePath As String
    Private Print_Mode As String
    Private Print_StoreCode As Integer
    Private Print_TerminalNumber As Integer
    Private Print_TransactionDate As DateTime
    Private Print_TransactionNumber As Integer
    Private Print_TransactionSeries As String
    Private Print_Type As String
    Private Print_ToStoreCode As Integer

    ''' <summary>
    ''' Connection used by the Helper and ToPrintHelper calls in CreatePrint. It is taken fresh from
    ''' Helper.GetConnection on each call and closed in the Finally block, so it is not held open
    ''' between prints.
    ''' </summary>
    Private Con As DbConnection
    Private ParamTable As Hashtable
    ''' <summary>
    ''' Returns the built report typed as Object. Any failure while fetching XML, reading an
    ''' attribute or converting a value propagates to the caller, and the connection is still
    ''' closed.
    ''' </summary>
    Public Function CreatePrint() As Object Implements ITOPrint.CreatePrint

        Dim itemCode As String = "1"
        Dim variationarray As String()
        Dim priceArray As String()

        Dim strFromDetailsXML, strCustomerDetailXML As String

        Dim xmlReader4Line As StringReader
        Dim custAddStringBuilder As New System.Text.StringBuilder
        Dim stCustAddStringBuilder As New System.Text.StringBuilder
        ' subTotal1 receives the MRP-less-discount subtotal and ttlTotalAmount the TNGST tax
        ' amount. Their sum becomes CellSubTotal3.
        Dim TtlAmount As Double = 0
        Dim subTotal1 As Double = 0
        Dim ttlTaxAmount As Double = 0
        Dim ttlTotalAmount As Double = 0
        Dim cityName As String
        ' initial_Size and P_Size2 hold the current quantity text and price text of one size cell,
        ' which may be a plain number or a left/right pair such as "3/2". P_Size1 and P_Size3 hold
        ' the right halves of those pairs.
        Dim initial_Size, Size, P_Size1, P_Size2, P_Size3 As String
        Dim Qty, Price As Double
        Try
            ' The state test lets an already open connection be reused, since calling Open on an
            ' open DbConnection raises an error.
            Con = Helper.GetConnection()
            If Con.State <> ConnectionState.Open Then
                Con.Open()
            End If

            ' The PricePrecision option is looked up for the sending store and turned into a
            ' format string. Every Format call on the money totals below uses it.
            Dim Precision As String = Helper.GetOptionValue4ParamKey("PricePrecision", Print_StoreCode, Con, Nothing)
            Dim PrecisionFormat As String = Fennoren.Web.Help.Helper.GetPrecision4FormatFnc(Precision)

            Dim rptDocument As RTOPrint4MirevioGALVONEX = New RTOPrint4MirevioGALVONEX
            ' One Hashtable is passed to both ToPrintHelper calls. The header call gets the date
            ' under fDate. The detail call also gets it under gDate, and the other four keys are
            ' reassigned to the values they already hold.
            Dim printParams As Hashtable = New Hashtable
            printParams.Add("fDate", Print_TransactionDate)
            printParams.Add("gNumber", Print_TransactionNumber)
            printParams.Add("SCode", Print_ToStoreCode)
            printParams.Add("FSCode", Print_StoreCode)
            printParams.Add("BSeries", Print_TransactionSeries)
            strCustomerDetailXML = ToPrintHelper.GetGarmentTransferOutCopyHeader4Print(Con, printParams, "", "")

            itemCode = "2"
            printParams.Add("gDate", Print_TransactionDate)
            printParams("gNumber") = Print_TransactionNumber
            printParams("SCode") = Print_ToStoreCode
            printParams("FSCode") = Print_StoreCode
            printParams("BSeries") = Print_TransactionSeries
            strFromDetailsXML = ToPrintHelper.GetGarmentTransferOutCopyDetail4Print(Con, printParams, 0, "0.00", "0.00")

            itemCode = "3"
            'transfer the product details XML into the DataSet
            xmlReader4Line = New StringReader(strFromDetailsXML)
            ' ReadXml infers the schema from the XML, so the product table's columns come from the
            ' detail XML's names. The merge loop below needs SizeDesc, Quantity, MRP,
            ' AlternateProductCodes, GarmentTypeDesc, ChapterNumber and ProductDescription there.
            ' Tables(0) raises an index error if the XML yields no table.
            Dim dataSetProductDetails As New DataSet
            dataSetProductDetails.ReadXml(xmlReader4Line)
            dataSetProductDetails.Tables(0).TableName = "Products"

            itemCode = "4"
            'transfer the Header XML into the DataSet
            Dim xmlReader4Header As StringReader = New StringReader(strCustomerDetailXML)
            ' The header table's rows are read later for their AccessableValue and TtlCenVAT
            ' columns.
            Dim dataSetHeaderDetails As New DataSet
            dataSetHeaderDetails.ReadXml(xmlReader4Header)
            dataSetHeaderDetails.Tables(0).TableName = "Header"

            'XMLDocumentObj
            Dim transOutCopyHeaderXMLDoc As New XmlDocument
            ' Both XML strings are parsed a second time as XmlDocument so that single attributes
            ' can be read by name.
            transOutCopyHeaderXMLDoc.LoadXml(strCustomerDetailXML)
            Dim productDetailsXMLDoc As New XmlDocument
            productDetailsXMLDoc.LoadXml(strFromDetailsXML)

            ' The header XML must contain a TransferOutCopy/TransferOut element. SelectSingleNode
            ' takes the first match, and that node's attributes feed the validity test, invoice
            ' number, dates, totals and optional cells below.
            Dim transOutCopyTransOutNode As XmlNode = transOutCopyHeaderXMLDoc.DocumentElement.SelectSingleNode("//TransferOutCopy/TransferOut")
            Dim detailNodes As XmlNodeList = productDetailsXMLDoc.DocumentElement.SelectNodes("//TransferOutDetails/TransferOutDetail")
            itemCode = "5"


            'CustomerFromStoreDetail Header
            Dim xmlResult As String = Helper.GetResult4StoredProcedure("ssp_GetStoreDetails4PrintOut", Print_StoreCode)
            Dim storeXMLDoc As XmlDocument

            If xmlResult.Contains("<StoreDetails>") Then
                storeXMLDoc = New XmlDocument()
                storeXMLDoc.LoadXml(xmlResult)
            Else
                Throw New ApplicationException(xmlResult & "-ssp_GetStoreDetails4PrintOut")
            End If

            ' Each field here is read straight through Attributes(name), so the Store element is
            ' expected to carry every attribute named. The checks against Nothing test the
            ' attribute's Value, and an empty string leaves the field out.
            Dim storeDetailNode As XmlNode = storeXMLDoc.SelectSingleNode("//StoreDetails/Store")
            cityName = storeDetailNode.Attributes("CityName").Value

            ' When the brand name equals Address1, only the brand label is set and Address1 is not
            ' added, so the same text is not printed twice. Otherwise the brand goes to its own
            ' label and Address1 starts the address block.
            If storeDetailNode.Attributes("StoreBrandName").Value IsNot Nothing AndAlso storeDetailNode.Attributes("Address1").Value IsNot Nothing Then
                If storeDetailNode.Attributes("StoreBrandName").Value = storeDetailNode.Attributes("Address1").Value Then
                    If storeDetailNode.Attributes("StoreBrandName").Value <> "" Then
                        rptDocument.storebrandname.Text = storeDetailNode.Attributes("StoreBrandName").Value
                    End If
                Else
                    If storeDetailNode.Attributes("StoreBrandName").Value <> "" Then
                        rptDocument.storebrandname.Text = storeDetailNode.Attributes("StoreBrandName").Value
                    End If
                    If storeDetailNode.Attributes("Address1").Value <> "" Then
                        custAddStringBuilder.Append(storeDetailNode.Attributes("Address1").Value)
                        custAddStringBuilder.Append(vbNewLine)
                    End If
                End If
            End If
            If storeDetailNode.Attributes("Address2").Value IsNot Nothing Then
                If storeDetailNode.Attributes("Address2").Value <> "" Then
                    custAddStringBuilder.Append(storeDetailNode.Attributes("Address2").Value)
                    custAddStringBuilder.Append(vbNewLine)
                End If

            End If

            ' Address3 and Pincode share one line as "Address3 - Pincode" when a pincode exists.
            ' For the sending store, a pincode is printed only together with a non-empty Address3.
            If storeDetailNode.Attributes("Address3").Value IsNot Nothing Then
                If storeDetailNode.Attributes("Address3").Value <> "" Then
                    If Not storeDetailNode.Attributes("Pincode").Value Is Nothing And storeDetailNode.Attributes("Pincode").Value <> "" Then
                        custAddStringBuilder.Append(storeDetailNode.Attributes("Address3").Value & " - " & storeDetailNode.Attributes("Pincode").Value)
                        custAddStringBuilder.Append(vbNewLine)
                    Else
                        custAddStringBuilder.Append(storeDetailNode.Attributes("Address3").Value)
                        custAddStringBuilder.Append(vbNewLine)
                    End If
                End If
            End If
            ' Landline, mobile and fax go on one line. For example, "Ph.no : 111 Mobile : 222 Fax
            ' : 333" is followed by a line break.
            If storeDetailNode.Attributes("LandLine").Value IsNot Nothing Then
                If storeDetailNode.Attributes("LandLine").Value <> "" Then
                    custAddStringBuilder.Append("Ph.no : " & storeDetailNode.Attributes("LandLine").Value)
                End If

            End If

            If storeDetailNode.Attributes("Mobile").Value IsNot Nothing Then
                If storeDetailNode.Attributes("Mobile").Value <> "" Then
                    custAddStringBuilder.Append(" Mobile : " & storeDetailNode.Attributes("Mobile").Value)
                End If

            End If
            ' The break after the contact line comes from the fax branch. Without a fax, it is
            ' added only when both landline and mobile are present. With just one of them, the
            ' email text continues on the same line.
            If storeDetailNode.Attributes("Fax").Value IsNot Nothing AndAlso storeDetailNode.Attributes("Fax").Value <> "" Then
                custAddStringBuilder.Append(" Fax : " & storeDetailNode.Attributes("Fax").Value & vbNewLine)
            ElseIf storeDetailNode.Attributes("LandLine").Value IsNot Nothing AndAlso storeDetailNode.Attributes("LandLine").Value <> "" AndAlso storeDetailNode.Attributes("Mobile").Value IsNot Nothing AndAlso storeDetailNode.Attributes("Mobile").Value <> "" Then
                custAddStringBuilder.Append(vbNewLine)
            End If

            ' The email text has no trailing break. The TIN branches below add one before the TIN
            ' only when an email was printed.
            If storeDetailNode.Attributes("Email").Value IsNot Nothing Then
                If storeDetailNode.Attributes("Email").Value <> "" Then
                    custAddStringBuilder.Append("Email : " & storeDetailNode.Attributes("Email").Value)
                End If

            End If

            ' The TIN gets a trailing comma when a CST number exists, so the CST appended next
            ' reads as "TIN No-T1,CST-C1". A CST without a TIN is appended right after whatever
            ' text came before it.
            If storeDetailNode.Attributes("TINNumber").Value IsNot Nothing Then
                If storeDetailNode.Attributes("TINNumber").Value <> "" Then
                    If storeDetailNode.Attributes("CSTNumber").Value <> "" Then

                        If storeDetailNode.Attributes("Email").Value IsNot Nothing Then
                            If storeDetailNode.Attributes("Email").Value <> "" Then
                                custAddStringBuilder.Append(vbNewLine)
                            End If
                        End If

                        custAddStringBuilder.Append("TIN No-" & storeDetailNode.Attributes("TINNumber").Value & ",")
                    Else

                        If storeDetailNode.Attributes("Email").Value IsNot Nothing Then
                            If storeDetailNode.Attributes("Email").Value <> "" Then
                                custAddStringBuilder.Append(vbNewLine)
                            End If
                        End If

                        custAddStringBuilder.Append("TIN No-" & storeDetailNode.Attributes("TINNumber").Value)
                    End If


                End If

            End If

            If storeDetailNode.Attributes("CSTNumber").Value IsNot Nothing Then
                If storeDetailNode.Attributes("CSTNumber").Value <> "" Then
                    custAddStringBuilder.Append("CST-" & storeDetailNode.Attributes("CSTNumber").Value)
                End If
            End If

            ' The whole sending-store block goes into one label. Its line breaks come only from
            ' the vbNewLine appends above.
            rptDocument.lblCurrentCustDetails1.Text = custAddStringBuilder.ToString

            itemCode = "CustomerStoreDetail"
            'CustomerToStoreDetail Header
            xmlResult = Helper.GetResult4StoredProcedure("ssp_GetStoreDetails4PrintOut", Print_ToStoreCode)

            If xmlResult.Contains("<StoreDetails>") Then
                storeXMLDoc = New XmlDocument()
                storeXMLDoc.LoadXml(xmlResult)
            Else
                Throw New ApplicationException(xmlResult & "-ssp_GetStoreDetails4PrintOut")
            End If

            storeDetailNode = storeXMLDoc.SelectSingleNode("//StoreDetails/Store")

            ' In the receiving-store block, each field gets its own line ending in vbNewLine, and
            ' the brand is prefixed with "M/s. ". The brand-equals-Address1 test again keeps
            ' shared text from appearing twice.
            If storeDetailNode.Attributes("StoreBrandName").Value IsNot Nothing AndAlso storeDetailNode.Attributes("Address1").Value IsNot Nothing Then
                If storeDetailNode.Attributes("StoreBrandName").Value = storeDetailNode.Attributes("Address1").Value Then
                    If storeDetailNode.Attributes("StoreBrandName").Value <> "" Then
                        stCustAddStringBuilder.Append("M/s. " & storeDetailNode.Attributes("StoreBrandName").Value + vbNewLine)
                    End If
                Else
                    If storeDetailNode.Attributes("StoreBrandName").Value <> "" Then
                        stCustAddStringBuilder.Append("M/s. " & storeDetailNode.Attributes("StoreBrandName").Value + vbNewLine)
                    End If
                    If storeDetailNode.Attributes("Address1").Value <> "" Then
                        stCustAddStringBuilder.Append(storeDetailNode.Attributes("Address1").Value + vbNewLine)
                    End If
                End If
            End If

            If storeDetailNode.Attributes("Address2").Value IsNot Nothing Then
                If storeDetailNode.Attributes("Address2").Value <> "" Then
                    stCustAddStringBuilder.Append(storeDetailNode.Attributes("Address2").Value + vbNewLine)
                End If
            End If
            If storeDetailNode.Attributes("Address3").Value IsNot Nothing Then
                If storeDetailNode.Attributes("Address3").Value <> "" Then
                    stCustAddStringBuilder.Append(storeDetailNode.Attributes("Address3").Value + vbNewLine)
                End If
            End If
            ' Unlike the sending store, the pincode is joined to CityName rather than Address3,
            ' for example "CityA - 12345".
            If Not IsDBNull(storeDetailNode.Attributes("Pincode").Value) AndAlso storeDetailNode.Attributes("Pincode").Value <> "" Then
                stCustAddStringBuilder.Append(storeDetailNode.Attributes("CityName").Value + " - " + storeDetailNode.Attributes("Pincode").Value + vbNewLine)
            End If
            If storeDetailNode.Attributes("LandLine").Value IsNot Nothing Then
                If storeDetailNode.Attributes("LandLine").Value <> "" Then
                    stCustAddStringBuilder.Append("Phone : " + storeDetailNode.Attributes("LandLine").Value + vbNewLine)
                End If
            End If
            If storeDetailNode.Attributes("Mobile").Value IsNot Nothing Then
                If storeDetailNode.Attributes("Mobile").Value <> "" Then
                    stCustAddStringBuilder.Append("Mobile : " + storeDetailNode.Attributes("Mobile").Value + vbNewLine)
                End If
            End If
            If storeDetailNode.Attributes("TINNumber").Value IsNot Nothing Then
                If storeDetailNode.Attributes("TINNumber").Value <> "" Then
                    stCustAddStringBuilder.Append("Tin : " + storeDetailNode.Attributes("TINNumber").Value + vbNewLine)
                End If
            End If
            If storeDetailNode.Attributes("CSTNumber").Value IsNot Nothing Then
                If storeDetailNode.Attributes("CSTNumber").Value <> "" Then
                    stCustAddStringBuilder.Append("CST : " + storeDetailNode.Attributes("CSTNumber").Value + vbNewLine)
                End If
            End If

            rptDocument.lblCustomerAddress.Text = stCustAddStringBuilder.ToString
            ' The label height is fixed at 130 report units whatever the number of lines in the
            ' block.
            rptDocument.lblCustomerAddress.Height = 130

            itemCode = "TransactionValidity"
            ' TransactionValidity is converted with CDbl, so it must be numeric. Only the value 1
            ' turns the report text red and may add a watermark.
            If CDbl(transOutCopyTransOutNode.Attributes("TransactionValidity").Value) = 1 Then
                'TransactionValidity

                rptDocument.ForeColor = Color.Red

                ' The watermark needs two store options. The one read with keys 1 and 118 must
                ' equal 1, and the text from keys 1 and 119 must be non-empty. That text is
                ' printed in upper case, diagonally and behind the content.
                If Helper.GetOptionValue(1, 118, Print_StoreCode, Con, Nothing) = 1 Then
                    Dim strCancelItemsValue As Object = Helper.GetOptionValue(1, 119, Print_StoreCode, Con, Nothing)
                    If strCancelItemsValue <> "" Then
                        rptDocument.Watermark.Text = strCancelItemsValue.ToString.ToUpper
                        rptDocument.Watermark.TextDirection = DirectionMode.ForwardDiagonal
                        rptDocument.Watermark.ShowBehind = True
                        rptDocument.Watermark.TextTransparency = 2
                        rptDocument.Watermark.ForeColor = Color.Red

                    End If
                End If

            End If


            ' In VB, an unset string compares equal to "", so with Mode empty or never set the
            ' bill-type cell keeps its design text.
            If Not (Print_Mode = "") Then
                rptDocument.CellBillType.Text = Print_Mode
            End If

            itemCode = "BillSeries"
            ' The invoice number is the header's BillSeries joined to the transaction number. For
            ' example, series "A" and number 57 give "A/57". The same text goes to both the label
            ' and the table cell.
            rptDocument.lblInvoiceNo.Text = transOutCopyTransOutNode.Attributes("BillSeries").Value & "/" & Print_TransactionNumber.ToString
            rptDocument.CellInvoiceNumber.Text = transOutCopyTransOutNode.Attributes("BillSeries").Value & "/" & Print_TransactionNumber.ToString
            rptDocument.CellInvoiceDate.Text = transOutCopyTransOutNode.Attributes("TransferOutDate").Value


            ' Optional header attributes are checked with GetNamedItem first. A missing attribute
            ' and an empty one both leave the report cell unchanged.
            If Not (transOutCopyTransOutNode.Attributes.GetNamedItem("TransportName") Is Nothing) Then
                If (transOutCopyTransOutNode.Attributes("TransportName").Value <> "") Then
                    rptDocument.CellTransport.Text = transOutCopyTransOutNode.Attributes("TransportName").Value
                End If
            End If

            If Not (transOutCopyTransOutNode.Attributes.GetNamedItem("LRNumber") Is Nothing) Then
                If (transOutCopyTransOutNode.Attributes("LRNumber").Value <> "") Then
                    rptDocument.CellLRNo.Text = transOutCopyTransOutNode.Attributes("LRNumber").Value
                End If
            End If

            If Not (transOutCopyTransOutNode.Attributes.GetNamedItem("LRDate") Is Nothing) Then
                If (transOutCopyTransOutNode.Attributes("LRDate").Value <> "") Then
                    rptDocument.CellDate.Text = transOutCopyTransOutNode.Attributes("LRDate").Value
                End If
            End If

            If Not (transOutCopyTransOutNode.Attributes.GetNamedItem("AreaName") Is Nothing) Then
                If (transOutCopyTransOutNode.Attributes("AreaName").Value <> "") Then
                    rptDocument.CellDestination.Text = transOutCopyTransOutNode.Attributes("AreaName").Value
                End If
            End If

            If Not (transOutCopyTransOutNode.Attributes.GetNamedItem("DocBy") Is Nothing) Then
                If (transOutCopyTransOutNode.Attributes("DocBy").Value <> "") Then
                    rptDocument.CellDoc.Text = transOutCopyTransOutNode.Attributes("DocBy").Value
                End If
            End If

            If Not (transOutCopyTransOutNode.Attributes.GetNamedItem("BankName") Is Nothing) Then
                If (transOutCopyTransOutNode.Attributes("BankName").Value <> "") Then
                    rptDocument.CellBankPlace.Text = transOutCopyTransOutNode.Attributes("BankName").Value
                End If
            End If
            If Not (transOutCopyTransOutNode.Attributes.GetNamedItem("AgentName") Is Nothing) Then
                If (transOutCopyTransOutNode.Attributes("AgentName").Value <> "") Then
                    rptDocument.CellAgent.Text = transOutCopyTransOutNode.Attributes("AgentName").Value
                End If
            End If
            rptDocument.CellInvoiceDate.Text = transOutCopyTransOutNode.Attributes("TransferOutDate").Value


            'Mrp Total
            If Not (transOutCopyTransOutNode.Attributes.GetNamedItem("TtlMRPValue") Is Nothing) Then
                If (transOutCopyTransOutNode.Attributes("TtlMRPValue").Value <> "") Then
                    ' The MRP total is copied as text, without applying PrecisionFormat.
                    rptDocument.CellMRPValue.Text = transOutCopyTransOutNode.Attributes("TtlMRPValue").Value
                End If
            End If

            'DiscountPercent
            If Not (transOutCopyTransOutNode.Attributes.GetNamedItem("DiscountPercentage") Is Nothing) Then
                If (transOutCopyTransOutNode.Attributes("DiscountPercentage").Value <> "") Then
                    ' The label reads, for example, "Less Disc(10)" for a DiscountPercentage of
                    ' "10". The percentage text is used exactly as given.
                    rptDocument.lblDiscountAmt.Text = "Less Disc(" + transOutCopyTransOutNode.Attributes("DiscountPercentage").Value + ")"
                End If
            End If

            'Discount Total
            If Not (transOutCopyTransOutNode.Attributes.GetNamedItem("DiscountAmount") Is Nothing) Then
                If (transOutCopyTransOutNode.Attributes("DiscountAmount").Value <> "") Then
                    rptDocument.CellDiscountAmt.Text = transOutCopyTransOutNode.Attributes("DiscountAmount").Value
                End If
            End If

            ' The subtotal is the MRP total less the discount when both are present and non-empty,
            ' so 1000 and 100 give 900 in PrecisionFormat. With only one usable value, that value
            ' alone is used. With neither, subTotal1 stays 0 and the cell keeps its design text.
            If Not (transOutCopyTransOutNode.Attributes.GetNamedItem("TtlMRPValue") Is Nothing) And Not (transOutCopyTransOutNode.Attributes.GetNamedItem("DiscountAmount") Is Nothing) Then
                If (transOutCopyTransOutNode.Attributes.GetNamedItem("TtlMRPValue").Value <> "") And (transOutCopyTransOutNode.Attributes("DiscountAmount").Value <> "") Then
                    rptDocument.CellSubTotal1.Text = Format(CDbl(transOutCopyTransOutNode.Attributes("TtlMRPValue").Value) - CDbl(transOutCopyTransOutNode.Attributes("DiscountAmount").Value), PrecisionFormat)
                    ' The formatted string is converted back into the Double subTotal1, so any
                    ' rounding done by the format carries into CellSubTotal3.
                    subTotal1 = Format(CDbl(transOutCopyTransOutNode.Attributes("TtlMRPValue").Value) - CDbl(transOutCopyTransOutNode.Attributes("DiscountAmount").Value), PrecisionFormat)
                ElseIf (transOutCopyTransOutNode.Attributes.GetNamedItem("TtlMRPValue").Value <> "") Then
                    rptDocument.CellSubTotal1.Text = Format(CDbl(transOutCopyTransOutNode.Attributes("TtlMRPValue").Value), PrecisionFormat)
                    subTotal1 = Format(CDbl(transOutCopyTransOutNode.Attributes("TtlMRPValue").Value), PrecisionFormat)
                ElseIf (transOutCopyTransOutNode.Attributes.GetNamedItem("DiscountAmount").Value <> "") Then
                    rptDocument.CellSubTotal1.Text = Format(CDbl(transOutCopyTransOutNode.Attributes("DiscountAmount").Value), PrecisionFormat)
                    subTotal1 = Format(CDbl(transOutCopyTransOutNode.Attributes("DiscountAmount").Value), PrecisionFormat)
                End If
            ElseIf Not (transOutCopyTransOutNode.Attributes.GetNamedItem("TtlMRPValue") Is Nothing) Then
                If (transOutCopyTransOutNode.Attributes.GetNamedItem("TtlMRPValue").Value <> "") Then
                    rptDocument.CellSubTotal1.Text = Format(CDbl(transOutCopyTransOutNode.Attributes("TtlMRPValue").Value), PrecisionFormat)
                    subTotal1 = Format(CDbl(transOutCopyTransOutNode.Attributes("TtlMRPValue").Value), PrecisionFormat)
                End If
            ElseIf Not (transOutCopyTransOutNode.Attributes.GetNamedItem("DiscountAmount") Is Nothing) Then
                If (transOutCopyTransOutNode.Attributes.GetNamedItem("DiscountAmount").Value <> "") Then
                    rptDocument.CellSubTotal1.Text = Format(CDbl(transOutCopyTransOutNode.Attributes("DiscountAmount").Value), PrecisionFormat)
                    subTotal1 = Format(CDbl(transOutCopyTransOutNode.Attributes("DiscountAmount").Value), PrecisionFormat)
                End If
            End If


            ' These loops sum AccessableValue and TtlCenVAT over every header row. TtlAmount is
            ' later replaced by subTotal1 before it reaches any cell.
            For Each dRow In dataSetHeaderDetails.Tables(0).Rows
                TtlAmount = TtlAmount + dRow("AccessableValue")
            Next
            For Each dRow In dataSetHeaderDetails.Tables(0).Rows
                ttlTaxAmount = ttlTaxAmount + dRow("TtlCenVAT")
            Next

            If Not (transOutCopyTransOutNode.Attributes.GetNamedItem("TaxDescription") Is Nothing) Then
                If (transOutCopyTransOutNode.Attributes("TaxDescription").Value <> "") Then
                    ' The tax label reads "Add TNVAT/CST (" plus the TaxDescription text plus ")".
                    rptDocument.lblTNCSTAmt.Text = "Add TNVAT/CST (" + transOutCopyTransOutNode.Attributes("TaxDescription").Value + ")"
                End If
            End If

            If Not (transOutCopyTransOutNode.Attributes.GetNamedItem("TtlTNGSTAmount") Is Nothing) Then
                If (transOutCopyTransOutNode.Attributes("TtlTNGSTAmount").Value <> "") Then
                    rptDocument.CellTNCSTAmt.Text = transOutCopyTransOutNode.Attributes("TtlTNGSTAmount").Value
                    ' The tax amount is shown in the cell as given. Its PrecisionFormat-rounded
                    ' value is kept in ttlTotalAmount for the combined subtotal.
                    ttlTotalAmount = Format(CDbl(transOutCopyTransOutNode.Attributes("TtlTNGSTAmount").Value), PrecisionFormat)
                End If
            End If

            TtlAmount = subTotal1
            ' CellSubTotal3 is the subtotal plus the tax, so 900 + 45 gives 945 in
            ' PrecisionFormat. Without a TtlTNGSTAmount, the tax part is 0.
            rptDocument.CellSubTotal3.Text = Format((TtlAmount + ttlTotalAmount), PrecisionFormat)
            ' The round-off is the whole-number total minus GrandTotal. CInt rounds to the nearest
            ' integer, so 1234.60 gives 1235 and a shown 0.40, while 1234.30 gives 1234 and -0.30.
            ' At exactly .5, CInt rounds to the even integer, so 1234.50 becomes 1234.
            rptDocument.CellRoundOff.Text = Format(((CDbl(transOutCopyTransOutNode.Attributes("GrandTotal").Value) - CInt(transOutCopyTransOutNode.Attributes("GrandTotal").Value)) * -1), PrecisionFormat)

            rptDocument.cellTotalQty.Text = transOutCopyTransOutNode.Attributes("NetQuantity").Value

            ' The amount in words and the printed total both use the rounded GrandTotal, so they
            ' match the round-off shown above.
            rptDocument.lblAmtInWords.Text = Helper.AmountInWords(CInt(transOutCopyTransOutNode.Attributes("GrandTotal").Value))

            rptDocument.cellTotalAmount.Text = Format(CInt(transOutCopyTransOutNode.Attributes("GrandTotal").Value), PrecisionFormat)

            ' Remarks fill the additional-info box only when present and non-empty.
            If Not (transOutCopyTransOutNode.Attributes.GetNamedItem("Remarks") Is Nothing) Then
                If (transOutCopyTransOutNode.Attributes("Remarks").Value <> "") Then
                    rptDocument.XrAdditionalInfo.Text = transOutCopyTransOutNode.Attributes("Remarks").Value
                End If
            End If


            itemCode = "Products"
            'Temp table
            Dim dt As DataTable = New DataTable()
            dt.Columns.Add(New DataColumn("SlNo", GetType(System.String)))
            dt.Columns.Add(New DataColumn("ChapterNumber", GetType(System.String)))
            dt.Columns.Add(New DataColumn("ProductDescription", GetType(System.String)))
            dt.Columns.Add(New DataColumn("AlternateProductCodes", GetType(System.String)))
            dt.Columns.Add(New DataColumn("Style", GetType(System.String)))
            ' The size columns are strings because a cell can hold either one figure or a
            ' left/right pair such as "2/3".
            dt.Columns.Add(New DataColumn("Size1", System.Type.GetType("System.String")))
            dt.Columns.Add(New DataColumn("Size2", System.Type.GetType("System.String")))
            dt.Columns.Add(New DataColumn("Size3", System.Type.GetType("System.String")))
            dt.Columns.Add(New DataColumn("Size4", System.Type.GetType("System.String")))
            dt.Columns.Add(New DataColumn("Size5", System.Type.GetType("System.String")))
            dt.Columns.Add(New DataColumn("Size6", System.Type.GetType("System.String")))
            dt.Columns.Add(New DataColumn("TotalQuantity", System.Type.GetType("System.Decimal")))
            dt.Columns.Add(New DataColumn("TotalAmount", System.Type.GetType("System.Decimal")))
            Dim dr As DataRow
            Dim dr1 As DataRow
            Dim blankRow As DataRow
            ' sNo numbers products and rises only when a new pair is added, so repeated detail
            ' lines for the same product and style share one serial number.
            Dim sNo As Integer = 1
            Dim index As Integer

            Dim rows As DataRow()

            ' Each detail line is merged into the pair whose codes and style match, so the sizes
            ' of one product spread across the size columns of a single pair.
            For Each drow As DataRow In dataSetProductDetails.Tables(0).Rows

                Size = drow("SizeDesc")
                Qty = drow("Quantity")
                Price = drow("MRP")
                initial_Size = ""
                P_Size1 = ""
                P_Size2 = ""
                P_Size3 = ""

                ' Single quotes are doubled so that a quote inside the code or style does not end
                ' the string literal in the Select filter. Only quantity rows have
                ' AlternateProductCodes set, so a match is always a quantity row, never a price
                ' row.
                rows = dt.Select("AlternateProductCodes='" & drow("AlternateProductCodes").ToString.Replace("'", "''") & "' AND Style='" & drow("GarmentTypeDesc").ToString.Replace("'", "''") & "'")

                If rows.Length > 0 Then
                    index = dt.Rows.IndexOf(rows(0))
                    ' Sizes map to columns like this: 40, 30, 80, M and 110 go to Size2; 42, 32,
                    ' 85 and L to Size3; 44, 34, 90 and XL to Size4; 46, 36, 95 and XXL to Size5;
                    ' 38 and 100 to Size6; anything else to Size1. Within a column, some sizes
                    ' fill the left half of a pair, some the right half, and some a plain number.
                    If Size = "40" Or Size = "30" Or Size = "80" Or Size = "M" Or Size = "110" Then

                        ' An empty cell reads as 0, so a first hit on a column splits into one
                        ' part and the right half is taken as 0. For an existing pair,
                        ' variationarray holds the quantity halves and priceArray holds the price
                        ' halves from the row below.
                        initial_Size = IIf(Not dt.Rows(index)("Size2") Is System.DBNull.Value, dt.Rows(index)("Size2"), 0)
                        variationarray = initial_Size.Split("/"c)
                        P_Size2 = IIf(Not dt.Rows(index + 1)("Size2") Is System.DBNull.Value, dt.Rows(index + 1)("Size2"), 0)
                        priceArray = P_Size2.Split("/"c)

                        If variationarray.Count = 1 Then
                            P_Size1 = 0
                        Else
                            P_Size1 = variationarray(1)
                        End If
                        If priceArray.Count = 1 Then
                            P_Size3 = 0
                        Else
                            P_Size3 = priceArray(1)
                        End If
                        ' Left-half sizes add Qty to the left quantity and keep the right one, so
                        ' "3/2" plus Qty 2 gives "5/2". On the price row, the left half becomes
                        ' the current Price and the right half is kept, so "500/450" with Price
                        ' 520 gives "520/450".
                        If Size = "80" Or Size = "40" Then
                            If CDbl(P_Size1) = 0 Then
                                P_Size1 = "/0"
                            Else
                                P_Size1 = "/" & P_Size1
                            End If
                            dt.Rows(index)("Size2") = CStr(CDbl(variationarray(0)) + Qty) & P_Size1
                            If CDbl(P_Size3) = 0 Then
                                P_Size3 = "/0"
                            Else
                                P_Size3 = "/" & P_Size3
                            End If
                            dt.Rows(index + 1)("Size2") = CStr(Price) & P_Size3
                        ElseIf Size = "110" Or Size = "30" Then
                            If variationarray(0) = "" Then
                                variationarray(0) = "0/"
                            Else
                                variationarray(0) = variationarray(0) + "/"
                            End If
                            dt.Rows(index)("Size2") = variationarray(0) & CStr(CDbl(P_Size1) + Qty)
                            If priceArray(0) = "" Then
                                priceArray(0) = "0/"
                            Else
                                priceArray(0) = priceArray(0) + "/"
                            End If
                            dt.Rows(index + 1)("Size2") = priceArray(0) & CStr(Price)
                        Else
                            dt.Rows(index)("Size2") = CDbl(variationarray(0)) + Qty
                            dt.Rows(index + 1)("Size2") = Price
                        End If

                    ElseIf Size = "42" Or Size = "32" Or Size = "85" Or Size = "L" Then

                        initial_Size = IIf(Not dt.Rows(index)("Size3") Is System.DBNull.Value, dt.Rows(index)("Size3"), 0)
                        variationarray = initial_Size.Split("/"c)
                        P_Size2 = IIf(Not dt.Rows(index + 1)("Size3") Is System.DBNull.Value, dt.Rows(index + 1)("Size3"), 0)
                        priceArray = P_Size2.Split("/"c)

                        If variationarray.Count = 1 Then
                            P_Size1 = 0
                        Else
                            P_Size1 = variationarray(1)
                        End If
                        If priceArray.Count = 1 Then
                            P_Size3 = 0
                        Else
                            P_Size3 = priceArray(1)
                        End If
                        ' These are the same left/right rules as for Size2: 42 and 85 fill the
                        ' left half, and 32 and L fall to the right-half branch.
                        If Size = "42" Or Size = "85" Then
                            If CDbl(P_Size1) = 0 Then
                                P_Size1 = "/0"
                            Else
                                P_Size1 = "/" & P_Size1
                            End If
                            dt.Rows(index)("Size3") = CStr(CDbl(variationarray(0)) + Qty) & P_Size1
                            If CDbl(P_Size3) = 0 Then
                                P_Size3 = "/0"
                            Else
                                P_Size3 = "/" & P_Size3
                            End If
                            dt.Rows(index + 1)("Size3") = CStr(Price) & P_Size3
                        Else
                            If variationarray(0) = "" Then
                                variationarray(0) = "0/"
                            Else
                                variationarray(0) = variationarray(0) + "/"
                            End If
                            dt.Rows(index)("Size3") = variationarray(0) & CStr(CDbl(P_Size1) + Qty)
                            If priceArray(0) = "" Then
                                priceArray(0) = "0/"
                            Else
                                priceArray(0) = priceArray(0) + "/"
                            End If
                            dt.Rows(index + 1)("Size3") = priceArray(0) & CStr(Price)
                        End If

                    ElseIf Size = "44" Or Size = "34" Or Size = "90" Or Size = "XL" Then

                        initial_Size = IIf(Not dt.Rows(index)("Size4") Is System.DBNull.Value, dt.Rows(index)("Size4"), 0)
                        variationarray = initial_Size.Split("/"c)
                        P_Size2 = IIf(Not dt.Rows(index + 1)("Size4") Is System.DBNull.Value, dt.Rows(index + 1)("Size4"), 0)
                        priceArray = P_Size2.Split("/"c)

                        If variationarray.Count = 1 Then
                            P_Size1 = 0
                        Else
                            P_Size1 = variationarray(1)
                        End If
                        If priceArray.Count = 1 Then
                            P_Size3 = 0
                        Else
                            P_Size3 = priceArray(1)
                        End If
                        ' In Size4, 44 and 90 fill the left half, and 34 and XL fill the right
                        ' half.
                        If Size = "44" Or Size = "90" Then
                            If CDbl(P_Size1) = 0 Then
                                P_Size1 = "/0"
                            Else
                                P_Size1 = "/" & P_Size1
                            End If
                            dt.Rows(index)("Size4") = CStr(CDbl(variationarray(0)) + Qty) & P_Size1
                            If CDbl(P_Size3) = 0 Then
                                P_Size3 = "/0"
                            Else
                                P_Size3 = "/" & P_Size3
                            End If
                            dt.Rows(index + 1)("Size4") = CStr(Price) & P_Size3
                        Else
                            If variationarray(0) = "" Then
                                variationarray(0) = "0/"
                            Else
                                variationarray(0) = variationarray(0) + "/"
                            End If
                            dt.Rows(index)("Size4") = variationarray(0) & CStr(CDbl(P_Size1) + Qty)
                            If priceArray(0) = "" Then
                                priceArray(0) = "0/"
                            Else
                                priceArray(0) = priceArray(0) + "/"
                            End If
                            dt.Rows(index + 1)("Size4") = priceArray(0) & CStr(Price)
                        End If

                    ElseIf Size = "46" Or Size = "36" Or Size = "95" Or Size = "XXL" Then

                        initial_Size = IIf(Not dt.Rows(index)("Size5") Is System.DBNull.Value, dt.Rows(index)("Size5"), 0)
                        variationarray = initial_Size.Split("/"c)
                        P_Size2 = IIf(Not dt.Rows(index + 1)("Size5") Is System.DBNull.Value, dt.Rows(index + 1)("Size5"), 0)
                        priceArray = P_Size2.Split("/"c)

                        If variationarray.Count = 1 Then
                            P_Size1 = 0
                        Else
                            P_Size1 = variationarray(1)
                        End If
                        If priceArray.Count = 1 Then
                            P_Size3 = 0
                        Else
                            P_Size3 = priceArray(1)
                        End If
                        ' In Size5, 46 and 95 fill the left half, and 36 and XXL fill the right
                        ' half.
                        If Size = "46" Or Size = "95" Then
                            If CDbl(P_Size1) = 0 Then
                                P_Size1 = "/0"
                            Else
                                P_Size1 = "/" & P_Size1
                            End If
                            dt.Rows(index)("Size5") = CStr(CDbl(variationarray(0)) + Qty) & P_Size1
                            If CDbl(P_Size3) = 0 Then
                                P_Size3 = "/0"
                            Else
                                P_Size3 = "/" & P_Size3
                            End If
                            dt.Rows(index + 1)("Size5") = CStr(Price) & P_Size3
                        Else
                            If variationarray(0) = "" Then
                                variationarray(0) = "0/"
                            Else
                                variationarray(0) = variationarray(0) + "/"
                            End If
                            dt.Rows(index)("Size5") = variationarray(0) & CStr(CDbl(P_Size1) + Qty)
                            If priceArray(0) = "" Then
                                priceArray(0) = "0/"
                            Else
                                priceArray(0) = priceArray(0) + "/"
                            End If
                            dt.Rows(index + 1)("Size5") = priceArray(0) & CStr(Price)
                        End If

                    ElseIf Size = "38" Or Size = "100" Then

                        ' Size6 holds plain numbers only. Qty is added to the existing count,
                        ' which reads as 0 when empty, and the price cell takes the current Price.
                        dt.Rows(index)("Size6") = IIf(Not dt.Rows(index)("Size6") Is System.DBNull.Value, dt.Rows(index)("Size6"), 0) + Qty
                        dt.Rows(index + 1)("Size6") = Price
                    Else

                        ' Every size not matched above falls into Size1. Sizes 75 and 39 fill the
                        ' left half, 105 and 28 the right half, and any other size text is summed
                        ' as a plain number.
                        initial_Size = IIf(Not dt.Rows(index)("Size1") Is System.DBNull.Value, dt.Rows(index)("Size1"), 0)
                        variationarray = initial_Size.Split("/"c)
                        P_Size2 = IIf(Not dt.Rows(index + 1)("Size1") Is System.DBNull.Value, dt.Rows(index + 1)("Size1"), 0)
                        priceArray = P_Size2.Split("/"c)

                        If variationarray.Count = 1 Then
                            P_Size1 = 0
                        Else
                            P_Size1 = variationarray(1)
                        End If
                        If priceArray.Count = 1 Then
                            P_Size3 = 0
                        Else
                            P_Size3 = priceArray(1)
                        End If
                        If Size = "75" Or Size = "39" Then
                            If CDbl(P_Size1) = 0 Then
                                P_Size1 = "/0"
                            Else
                                P_Size1 = "/" & P_Size1
                            End If
                            dt.Rows(index)("Size1") = CStr(CDbl(variationarray(0)) + Qty) & P_Size1
                            If CDbl(P_Size3) = 0 Then
                                P_Size3 = "/0"
                            Else
                                P_Size3 = "/" & P_Size3
                            End If
                            dt.Rows(index + 1)("Size1") = CStr(Price) & P_Size3
                        ElseIf Size = "105" Or Size = "28" Then
                            If variationarray(0) = "" Then
                                variationarray(0) = "0/"
                            Else
                                variationarray(0) = variationarray(0) + "/"
                            End If
                            dt.Rows(index)("Size1") = variationarray(0) & CStr(CDbl(P_Size1) + Qty)
                            If priceArray(0) = "" Then
                                priceArray(0) = "0/"
                            Else
                                priceArray(0) = priceArray(0) + "/"
                            End If
                            dt.Rows(index + 1)("Size1") = priceArray(0) & CStr(Price)
                        Else
                            dt.Rows(index)("Size1") = CDbl(variationarray(0)) + Qty
                            dt.Rows(index + 1)("Size1") = Price
                        End If

                    End If

                    ' Every merged line also raises the pair's totals. Qty 2 at 500 and then Qty 1
                    ' at 500 give TotalQuantity 3 and TotalAmount 1000 + 500 = 1500. Each line's
                    ' own price is used even though the size cell shows only the latest price.
                    dt.Rows(index)("TotalQuantity") = dt.Rows(index)("TotalQuantity") + Qty
                    dt.Rows(index + 1)("TotalAmount") = dt.Rows(index + 1)("TotalAmount") + (Price * Qty)
                Else
                    ' The first detail line of a product and style creates the pair using the same
                    ' size mapping. A left-half size is written as "Qty/0" and a right-half size
                    ' as "0/Qty", with the price row mirroring it. For example, Qty 2 at Price 500
                    ' for size 30 gives "0/2" and "0/500".
                    dr = dt.NewRow
                    dr1 = dt.NewRow
                    dr("SlNo") = sNo.ToString
                    dr("ChapterNumber") = drow("ChapterNumber")
                    dr("ProductDescription") = drow("ProductDescription")
                    dr("AlternateProductCodes") = drow("AlternateProductCodes")
                    dr("Style") = drow("GarmentTypeDesc")
                    If Size = "40" Or Size = "30" Or Size = "80" Or Size = "M" Or Size = "110" Then
                        If Size = "80" Or Size = "40" Then
                            dr("Size2") = Qty & "/0"
                            dr1("Size2") = Price & "/0"
                        ElseIf Size = "110" Or Size = "30" Then
                            dr("Size2") = "0/" & Qty
                            dr1("Size2") = "0/" & Price
                        Else
                            dr("Size2") = Qty
                            dr1("Size2") = Price
                        End If


                    ElseIf Size = "42" Or Size = "32" Or Size = "85" Or Size = "L" Then
                        If Size = "42" Or Size = "85" Then
                            dr("Size3") = Qty & "/0"
                            dr1("Size3") = Price & "/0"
                        ElseIf Size = "32" Or Size = "L" Then
                            dr("Size3") = "0/" & Qty
                            dr1("Size3") = "0/" & Price
                        End If


                    ElseIf Size = "44" Or Size = "34" Or Size = "90" Or Size = "XL" Then
                        If Size = "44" Or Size = "90" Then
                            dr("Size4") = Qty & "/0"
                            dr1("Size4") = Price & "/0"
                        Else
                            dr("Size4") = "0/" & Qty
                            dr1("Size4") = "0/" & Price
                        End If
                    ElseIf Size = "46" Or Size = "36" Or Size = "95" Or Size = "XXL" Then
                        If Size = "46" Or Size = "95" Then
                            dr("Size5") = Qty & "/0"
                            dr1("Size5") = Price & "/0"
                        Else
                            dr("Size5") = "0/" & Qty
                            dr1("Size5") = "0/" & Price
                        End If
                    ElseIf Size = "38" Or Size = "100" Then
                        ' DataRow looks up column names without regard to case, so "size6" and
                        ' "size1" write to Size6 and Size1.
                        dr("size6") = Qty
                        dr1("Size6") = Price
                    ElseIf Size = "75" Or Size = "39" Then
                        dr("size1") = Qty & "/0"
                        dr1("Size1") = Price & "/0"
                    ElseIf Size = "105" Or Size = "28" Then
                        dr("size1") = "0/" & Qty
                        dr1("Size1") = "0/" & Price
                    Else
                        dr("size1") = Qty
                        dr1("Size1") = Price
                    End If

                    dr("TotalQuantity") = Qty
                    dr1("TotalAmount") = Price * Qty

                    ' The quantity row is added before its price row, which keeps the index + 1
                    ' pairing that later merges rely on.
                    dt.Rows.Add(dr)
                    dt.Rows.Add(dr1)
                    sNo = sNo + 1
                End If
            Next

            ' Padding adds empty rows from the current count up to index 10. Two products, which
            ' make four rows, get seven blank rows for eleven in all. With eleven or more rows the
            ' loop adds none.
            If dt.Rows.Count < 20 Then
                For index = dt.Rows.Count To 10
                    blankRow = dt.NewRow
                    dt.Rows.Add(blankRow)
                Next
            End If

            ' Each table cell binds its Text to one column of the same DataTable. The product-name
            ' cell shows AlternateProductCodes.
            rptDocument.DataSource = dt
            rptDocument.cellSlNo.DataBindings.Add("Text", dt, "SlNo")
            rptDocument.CellChaptorNo.DataBindings.Add("Text", dt, "ChapterNumber")
            rptDocument.cellProductName.DataBindings.Add("Text", dt, "AlternateProductCodes")
            rptDocument.cellStyle.DataBindings.Add("Text", dt, "Style")
            rptDocument.cellAttr1.DataBindings.Add("Text", dt, "Size1")
            rptDocument.cellAttr2.DataBindings.Add("Text", dt, "Size2")
            rptDocument.cellAttr3.DataBindings.Add("Text", dt, "Size3")
            rptDocument.cellAttr4.DataBindings.Add("Text", dt, "Size4")
            rptDocument.cellAttr5.DataBindings.Add("Text", dt, "Size5")
            rptDocument.cellAttr6.DataBindings.Add("Text", dt, "Size6")
            rptDocument.cellQuantity.DataBindings.Add("Text", dt, "TotalQuantity")
            rptDocument.cellAmount.DataBindings.Add("Text", dt, "TotalAmount")

            ' The logo folder is the client name with ampersands and spaces removed, so "A & B Co"
            ' becomes the folder "ABCo".
            rptDocument.XrPictureBox2.ImageUrl = "/shopaid/logo/" + Fennoren.Shopaid.Data4Sql.Setup.GetClientName(Con).Replace("&", "").Replace(" ", "") + "/GALVONEXLogo4TO.jpg"

            ' The report is returned before Finally closes the connection. Its contents come from
            ' the in-memory DataTable and the label texts already set, not from the connection.
            Return rptDocument

        Catch ex As Exception
            Throw ex
        Finally
            If Con IsNot Nothing Then
                Con.Close()
            End If
        End Try
    End Function

    Public Property FilePath() As String Implements ITOPrint.FilePath
        Get
            Return Print_FilePath
        End Get
        Set(ByVal Value As String)
            Print_FilePath = Value
        End Set
    End Property


    Public Property ImagePath() As String Implements ITOPrint.ImagePath
        Get
            Return Print_ImagePath
        End Get
        Set(ByVal Value As String)
            Print_ImagePath = Value
        End Set
    End Property

    ''' <summary>
    ''' Mode is shown in the bill-type cell when it is non-empty.
    ''' </summary>
    Public Property Mode() As String Implements ITOPrint.Mode
        Get
            Return Print_Mode
        End Get
        Set(ByVal Value As String)
            Print_Mode = Value
        End Set
    End Property


    ''' <summary>
    ''' StoreCode is the sending store. It selects the price precision, the watermark options and
    ''' the first address block, and is passed to ToPrintHelper as FSCode.
    ''' </summary>
    Public Property StoreCode() As Integer Implements ITOPrint.StoreCode
        Get
            Return Print_StoreCode
        End Get
        Set(ByVal Value As Integer)
            Print_StoreCode = Value
        End Set
    End Property


    Public Property TerminalNumber() As Integer Implements ITOPrint.TerminalNumber
        Get
            Return Print_TerminalNumber
        End Get
        Set(ByVal Value As Integer)
            Print_TerminalNumber = Value
        End Set
    End Property


    ''' <summary>
    ''' TransactionDate is passed to ToPrintHelper under fDate and gDate. The printed dates come
    ''' from the header's TransferOutDate, not from this value.
    ''' </summary>
    Public Property TransactionDate() As DateTime Implements ITOPrint.TransactionDate
        Get
            Return Print_TransactionDate
        End Get
        Set(ByVal Value As DateTime)
            Print_TransactionDate = Value
        End Set
    End Property


    ''' <summary>
    ''' TransactionNumber is passed as gNumber and follows the header's BillSeries in the printed
    ''' invoice number.
    ''' </summary>
    Public Property TransactionNumber() As Integer Implements ITOPrint.TransactionNumber
        Get
            Return Print_TransactionNumber
        End Get
        Set(ByVal Value As Integer)
            Print_TransactionNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' TransactionSeries is passed to ToPrintHelper as BSeries. The printed series is the header's
    ''' BillSeries.
    ''' </summary>
    Public Property TransactionSeries() As String Implements ITOPrint.TransactionSeries
        Get
            Return Print_TransactionSeries
        End Get
        Set(ByVal Value As String)
            Print_TransactionSeries = Value
        End Set
    End Property


    ''' <summary>
    ''' ToStoreCode selects the receiving store's address block and is passed to ToPrintHelper as
    ''' SCode.
    ''' </summary>
    Public Property ToStoreCode() As Integer Implements ITOPrint.ToStoreCode
        Get
            Return Print_ToStoreCode
        End Get
        Set(ByVal Value As Integer)
            Print_ToStoreCode = Value
        End Set
    End Property


    Public Property Type() As String Implements ITOPrint.Type
        Get
            Return Print_Type
        End Get
        Set(ByVal Value As String)
            Print_Type = Value
        End Set
    End Property

End Class
