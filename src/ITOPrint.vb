Namespace Global.Fennoren.Shopaid.Interfaces
    ''' <summary>
    ''' A transfer-out print format: the caller sets the transfer-out's fields, then CreatePrint
    ''' returns the filled report.
    ''' </summary>
    Public Interface ITOPrint
        Property FilePath() As String
        Property ImagePath() As String
        Property Mode() As String
        Property StoreCode() As Integer
        Property TerminalNumber() As Integer
        Property TransactionDate() As DateTime
        Property TransactionNumber() As Integer
        Property TransactionSeries() As String
        Property ToStoreCode() As Integer
        Property Type() As String
        Function CreatePrint() As Object
    End Interface

    Public Class TOPrintFormatFactory
        ''' <summary>A new instance of the ITOPrint class named formatName, such as "ObtaLix".</summary>
        Public Shared Function PlugFormat(ByVal formatName As String) As ITOPrint
            Dim format As Type = GetType(TOPrintFormatFactory).Assembly.GetTypes().First(Function(t) t.Name = formatName AndAlso GetType(ITOPrint).IsAssignableFrom(t))
            Return CType(Activator.CreateInstance(format), ITOPrint)
        End Function
    End Class
End Namespace
