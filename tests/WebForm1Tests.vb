Imports System.Configuration
Imports System.Net.Http

' Posts to the site that start.sh serves.
Public Class WebForm1Tests
    ''' <summary>
    ''' Posts the form fields that WebForm1 reads, with gScode as the receiving store and FromStore
    ''' as the sending store. The page body is returned whatever the HTTP status.
    ''' </summary>
    Private Shared Function Post(number As String, fromStore As String, toStore As String, Optional format As String = "ObtaLix") As String
        Dim fields As New Dictionary(Of String, String) From {{"gDate", "02-FEB-2017"}, {"gNumber", number}, {"gScode", toStore},
            {"FromStore", fromStore}, {"Type", "Transfer Out Copy"}, {"PlugFormatText", format}, {"TerminalNumber", "1"}, {"TransferOutSeries", "TO"}}
        Using client As New HttpClient
            Return client.PostAsync(ConfigurationManager.AppSettings("WebForm1Url"), New FormUrlEncodedContent(fields)).Result.Content.ReadAsStringAsync().Result
        End Using
    End Function

    <Fact>
    Public Sub PostedTransferOutShowsItsReport()
        Dim page = Post("5", "9", "1")
        Assert.Contains("<div>TOGX/5</div>", page)
        ' 1297.00 is transfer 5's total, 1297, printed with two decimals.
        Assert.Contains("<div>1297.00</div>", page)
    End Sub

    <Fact>
    Public Sub UnknownStoreOrFormatShowsTheErrorPage()
        ' An unknown store and an unknown format both reach the same error page, and each message
        ' ends with the posted format name.
        Assert.Contains("Store 99 is not set up-ssp_GetStoreDetails4PrintOut ErrChkTransferOut : 8ObtaLix", Post("4", "9", "99"))
        Assert.Contains("ErrChkTransferOut : 5NoSuchFormat", Post("3", "9", "1", "NoSuchFormat"))
    End Sub
End Class
