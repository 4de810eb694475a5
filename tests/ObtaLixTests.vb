Imports Fennoren.Shopaid.Interfaces
Imports Fennoren.TO.Transaction

' Prints the transfer-outs of db/sample.sql, loaded by start.sh.
Public Class ObtaLixTests
    ''' <summary>Prints a transfer-out of series TO on 02-Feb-2017, setting the fields as WebForm1 does.</summary>
    Private Shared Function Print(number As Integer, fromStore As Integer, toStore As Integer) As RTOPrint4MirevioGALVONEX
        ' PlugFormat finds the class named "ObtaLix" that implements ITOPrint and creates it.
        Dim itip As ITOPrint = TOPrintFormatFactory.PlugFormat("ObtaLix")
        ' The date string is converted to the DateTime property by Visual Basic's implicit
        ' conversion.
        itip.TransactionDate = "02-FEB-2017"
        itip.TransactionNumber = number
        itip.StoreCode = fromStore
        itip.TransactionSeries = "TO"
        itip.ToStoreCode = toStore
        itip.Type = "Transfer Out Copy"
        itip.TerminalNumber = 1
        ' CreatePrint returns Object, which is converted implicitly to the return type, so this
        ' throws if the format builds another kind of report.
        Return itip.CreatePrint()
    End Function

    <Fact>
    Public Sub PrintsTransferOutCopy()
        ' Prints transfer-out 3, sent from store 9 to store 1.
        Dim report = Print(3, 9, 1)
        Assert.Equal("TOGX/3", report.lblInvoiceNo.Text)
        Assert.Equal("North Street Store", report.storebrandname.Text)
        Assert.Equal("12 North Street" & vbNewLine & "Block B" & vbNewLine & "Anna Nagar - 600040" & vbNewLine &
            "Ph.no : 044-26261000 Mobile : 9840000001" & vbNewLine & "Email : north@example.com" & vbNewLine &
            "TIN No-33000000001", report.lblCurrentCustDetails1.Text)
        ' The receiving store's block ends with a line break after the CST line.
        Assert.Equal("M/s. South Mall Store" & vbNewLine & "Velachery" & vbNewLine & "Chennai - 600042" & vbNewLine &
            "Mobile : 9840000002" & vbNewLine & "CST : CST-77" & vbNewLine, report.lblCustomerAddress.Text)

        ' The grid has two rows per product. The trousers' cells follow the same rule as the
        ' shirts: "0/2" in Size3 is the quantity, "0/799" the price, and 2 × 799 gives 1598.
        Dim grid As DataTable = report.DataSource
        Assert.Equal(11, grid.Rows.Count)
        Assert.Equal({"1", "SH-101", "Shirt", "3/0", "3"}, Cells(grid.Rows(0), "SlNo", "AlternateProductCodes", "Style", "Size2", "TotalQuantity"))
        Assert.Equal({"499/0", "1497"}, Cells(grid.Rows(1), "Size2", "TotalAmount"))
        Assert.Equal({"2", "TR-202", "Trouser", "0/2", "2"}, Cells(grid.Rows(2), "SlNo", "AlternateProductCodes", "Style", "Size3", "TotalQuantity"))
        Assert.Equal({"0/799", "1598"}, Cells(grid.Rows(3), "Size3", "TotalAmount"))

        Assert.Equal({"5", "2785.50", "2924.78", "0.22", "2925.00"},
            {report.cellTotalQty.Text, report.CellSubTotal1.Text, report.CellSubTotal3.Text, report.CellRoundOff.Text, report.cellTotalAmount.Text})
        Assert.Equal("Two Thousand Nine Hundred Twenty Five", report.lblAmtInWords.Text)
        ' A transfer that is not cancelled keeps the report's default colour.
        Assert.NotEqual(Color.Red, report.ForeColor)
        ' Each print releases its connection: more prints than the pool holds still succeed.
        For i = 1 To 100 : Print(3, 9, 1) : Next
    End Sub

    <Fact>
    Public Sub UnknownStoreRaisesTheProcedureMessage()
        ' When the store lookup fails, the test expects the database procedure's message with its
        ' name after a hyphen.
        Dim ex = Assert.Throws(Of ApplicationException)(Function() Print(4, 9, 99))
        Assert.Equal("Store 99 is not set up-ssp_GetStoreDetails4PrintOut", ex.Message)
    End Sub

    <Fact>
    Public Sub CancelledTransferPrintsRedWithTheWatermarkOnlyWhereTheStoreSetsIt()
        ' Transfers 5 and 6 both print red. Only transfer 5, sent by store 9, also carries the
        ' CANCELLED watermark, while transfer 6, sent by store 1, has none.
        Dim withOptions = Print(5, 9, 1)
        Assert.Equal(Color.Red, withOptions.ForeColor)
        Assert.Equal("CANCELLED", withOptions.Watermark.Text)
        Dim withoutOptions = Print(6, 1, 9)
        Assert.Equal(Color.Red, withoutOptions.ForeColor)
        Assert.Equal("", withoutOptions.Watermark.Text)
    End Sub

    <Fact>
    Public Sub TwoSizesOfOneProductShareOneCellPair()
        ' One Size2 cell pair holds both sizes: quantities 1 and 2 give a total of 3, and prices
        ' 499 and 399 give 1 × 499 + 2 × 399 = 1297.
        Dim grid As DataTable = Print(5, 9, 1).DataSource
        Assert.Equal({"1", "1/2", "3"}, Cells(grid.Rows(0), "SlNo", "Size2", "TotalQuantity"))
        Assert.Equal({"499/399", "1297"}, Cells(grid.Rows(1), "Size2", "TotalAmount"))
        Assert.Equal("", Cells(grid.Rows(2), "SlNo")(0))
    End Sub

    ''' <summary>
    ''' Convert.ToString turns DBNull into "", which is why an empty cell compares equal to "".
    ''' </summary>
    Private Shared Function Cells(row As DataRow, ParamArray columns() As String) As String()
        Return Array.ConvertAll(columns, Function(column) Convert.ToString(row(column)))
    End Function
End Class
