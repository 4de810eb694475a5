' Renders a transfer-out print report. On first load, the posted form fields are copied into
' ViewState so later postbacks keep them. Each load then opens a connection, gets a print object
' from a factory by the posted format text, fills it from ViewState and passes its report to the
' viewer. On failure, the viewer and toolbar are hidden, the result label is shown, and the error
' is rethrown with the last step code.
Imports Fennoren.Web.Help
Imports Fennoren.Shopaid.Interfaces
Imports System.Data.Common
Public Class WebForm1
    Inherits System.Web.UI.Page
    Private checkMode As Boolean = True
    ''' <summary>
    ''' Step code set before each stage to show how far the load got in the exception message; it
    ''' stays empty if the connection step fails.
    ''' </summary>
    Private ErrChk As String = ""
    Dim Con As DbConnection
    Dim Itip As ITOPrint
    Dim AllowUserToExport As Integer = 0
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Postbacks carry no such form fields, so they are read back from ViewState instead.
        If Not IsPostBack Then
            ViewState("gDate") = Request.Form("gDate")
            ViewState("gNumber") = Request.Form("gNumber")
            ViewState("gScode") = Request.Form("gScode")
            ViewState("FromStore") = Request.Form("FromStore")
            ViewState("Type") = Request.Form("Type")
            ViewState("PlugFormatText") = Request.Form("PlugFormatText")
            ViewState("TerminalNumber") = Request.Form("TerminalNumber")
            ViewState("TransferOutSeries") = Request.Form("TransferOutSeries")
        End If
        Try
            Con = Helper.GetConnection
            If Con.State <> ConnectionState.Open Then
                Con.Open()
            End If
            ErrChk = "5"
            Itip = TOPrintFormatFactory.PlugFormat(ViewState("PlugFormatText"))
            ErrChk = "6"
            Itip.TransactionDate = ViewState("gDate")
            Itip.TransactionNumber = ViewState("gNumber")
            Itip.StoreCode = ViewState("FromStore")
            Itip.TransactionSeries = ViewState("TransferOutSeries")
            Itip.ToStoreCode = ViewState("gScode")
            ErrChk = "7"
            ' Unlike the other properties, these three keys are not copied from the form on first
            ' load.
            Itip.FilePath = ViewState("FilePath")
            Itip.ImagePath = ViewState("ImagePath")
            Itip.Mode = ViewState("Mode")
            Itip.Type = ViewState("Type")
            Itip.TerminalNumber = ViewState("TerminalNumber")
            ErrChk = "8"
            ' The report is requested only after every property above has been set.
            rptViewer.Report = Itip.CreatePrint
        Catch ex As Exception
            rptViewer.Visible = False
            Reporttoolbar1.Visible = False
            lblResult.Visible = True
            ' The step code and PlugFormatText are joined with no separator, so a failure in
            ' CreatePrint ends the message with "8ObtaLix".
            Throw New System.ApplicationException("Show To Page" + ex.Message + " ErrChkTransferOut : " + ErrChk & ViewState("PlugFormatText"), ex)
        Finally
            ' Con stays Nothing if GetConnection throws, so it is checked before closing.
            If Con IsNot Nothing Then
                Con.Close()
            End If

        End Try
    End Sub


End Class
