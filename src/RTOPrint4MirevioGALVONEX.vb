Imports DevExpress.XtraReports.UI

''' <summary>
''' The transfer-out copy's layout: the document and store details in the header, one detail row
''' a grid row (a product's quantity line, then its price line), the totals in the footer.
''' </summary>
Public Class RTOPrint4MirevioGALVONEX
    Inherits XtraReport

    ''' <summary>
    ''' The controls are public fields so that the print format and the tests can set and read each
    ''' control's Text directly, for example report.lblInvoiceNo.Text, which reads "TOGX/3" for
    ''' transfer-out 3.
    ''' </summary>
    Public XrPictureBox2 As New XRPictureBox
    Public storebrandname As New XRLabel
    Public lblCurrentCustDetails1 As New XRLabel
    Public CellBillType As New XRTableCell With {.Text = "TRANSFER OUT COPY"}
    Public lblInvoiceNo As New XRLabel
    Public CellInvoiceNumber As New XRTableCell
    Public CellInvoiceDate As New XRTableCell
    Public lblCustomerAddress As New XRLabel
    ''' <summary>
    ''' The transport, LR, destination, document, bank and agent cells start as "-", and that dash
    ''' is what prints unless the filling code sets them.
    ''' </summary>
    Public CellTransport As New XRTableCell With {.Text = "-"}
    Public CellLRNo As New XRTableCell With {.Text = "-"}
    Public CellDate As New XRTableCell With {.Text = "-"}
    Public CellDestination As New XRTableCell With {.Text = "-"}
    Public CellDoc As New XRTableCell With {.Text = "-"}
    Public CellBankPlace As New XRTableCell With {.Text = "-"}
    Public CellAgent As New XRTableCell With {.Text = "-"}

    ''' <summary>
    ''' Detail cells repeat once for each row of the report's DataSource. Each product takes two
    ''' grid rows: in the tests, row 0 holds SlNo 1, SH-101, Shirt, Size2 "3/0" and TotalQuantity 3,
    ''' and row 1 holds Size2 "499/0" and TotalAmount 1497.
    ''' </summary>
    Public cellSlNo As New XRTableCell
    Public CellChaptorNo As New XRTableCell
    Public cellProductName As New XRTableCell
    Public cellStyle As New XRTableCell
    Public cellAttr1 As New XRTableCell
    Public cellAttr2 As New XRTableCell
    Public cellAttr3 As New XRTableCell
    Public cellAttr4 As New XRTableCell
    Public cellAttr5 As New XRTableCell
    Public cellAttr6 As New XRTableCell
    Public cellQuantity As New XRTableCell
    Public cellAmount As New XRTableCell

    ''' <summary>
    ''' The totals are worked out outside this class. For transfer-out 3 the tests expect a quantity
    ''' of 5 (3 + 2), a first subtotal of 2785.50, a second subtotal of 2924.78 and a round off of
    ''' 0.22 (2924.78 + 0.22 = 2925.00), with "Two Thousand Nine Hundred Twenty Five" in words.
    ''' </summary>
    Public cellTotalQty As New XRTableCell
    Public CellMRPValue As New XRTableCell With {.Text = "0.00"}
    Public lblDiscountAmt As New XRLabel With {.Text = "Less Disc"}
    Public CellDiscountAmt As New XRTableCell With {.Text = "0.00"}
    Public CellSubTotal1 As New XRTableCell With {.Text = "0.00"}
    Public lblTNCSTAmt As New XRLabel With {.Text = "Add TNVAT/CST"}
    Public CellTNCSTAmt As New XRTableCell With {.Text = "0.00"}
    Public CellSubTotal3 As New XRTableCell
    Public CellRoundOff As New XRTableCell
    Public cellTotalAmount As New XRTableCell
    Public lblAmtInWords As New XRLabel
    Public XrAdditionalInfo As New XRLabel

    ''' <summary>
    ''' Each control goes into exactly one of three bands, and the bands are added in order: header,
    ''' then detail, then footer.
    ''' </summary>
    Public Sub New()
        Dim header As New ReportHeaderBand
        header.Controls.AddRange({XrPictureBox2, storebrandname, lblCurrentCustDetails1, CellBillType, lblInvoiceNo, CellInvoiceNumber,
            CellInvoiceDate, lblCustomerAddress, CellTransport, CellLRNo, CellDate, CellDestination, CellDoc, CellBankPlace, CellAgent})
        Dim detail As New DetailBand
        detail.Controls.AddRange({cellSlNo, CellChaptorNo, cellProductName, cellStyle, cellAttr1, cellAttr2, cellAttr3,
            cellAttr4, cellAttr5, cellAttr6, cellQuantity, cellAmount})
        Dim footer As New ReportFooterBand
        footer.Controls.AddRange({cellTotalQty, CellMRPValue, lblDiscountAmt, CellDiscountAmt, CellSubTotal1, lblTNCSTAmt,
            CellTNCSTAmt, CellSubTotal3, CellRoundOff, cellTotalAmount, lblAmtInWords, XrAdditionalInfo})
        Bands.AddRange({header, detail, footer})
    End Sub
End Class
