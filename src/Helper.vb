Imports System.Configuration
Imports System.Data.Common
Imports Npgsql

Namespace Global.Fennoren.Web.Help
    ''' <summary>Database access and formatting shared by the print formats.</summary>
    Public Class Helper
        Private Shared ReadOnly Ones As String() = {"Zero", "One", "Two", "Three", "Four", "Five", "Six", "Seven", "Eight", "Nine", "Ten",
            "Eleven", "Twelve", "Thirteen", "Fourteen", "Fifteen", "Sixteen", "Seventeen", "Eighteen", "Nineteen"}
        Private Shared ReadOnly Tens As String() = {"", "", "Twenty", "Thirty", "Forty", "Fifty", "Sixty", "Seventy", "Eighty", "Ninety"}

        ''' <summary>A new, closed connection to the database named "Fennoren" in the config file.</summary>
        Public Shared Function GetConnection() As DbConnection
            Return New NpgsqlConnection(ConfigurationManager.ConnectionStrings("Fennoren").ConnectionString)
        End Function

        ''' <summary>The store's option stored under paramKey, or Nothing when the store lacks it.</summary>
        Public Shared Function GetOptionValue4ParamKey(ByVal paramKey As String, ByVal storeCode As Integer, ByVal con As DbConnection, ByVal trans As DbTransaction) As Object
            Return ExecuteScalar(con, trans, "SELECT option_value FROM store_option WHERE store_code = @p0 AND param_key = @p1", storeCode, paramKey)
        End Function

        ''' <summary>The store's option stored under optionNumber, or Nothing when the store lacks it.</summary>
        Public Shared Function GetOptionValue(ByVal optionType As Integer, ByVal optionNumber As Integer, ByVal storeCode As Integer, ByVal con As DbConnection, ByVal trans As DbTransaction) As Object
            Return ExecuteScalar(con, trans, "SELECT option_value FROM store_option WHERE store_code = @p0 AND option_number = @p1", storeCode, optionNumber)
        End Function

        ''' <summary>The number format for a price precision: "2" gives "0.00", so 850 prints as 850.00.</summary>
        Public Shared Function GetPrecision4FormatFnc(ByVal precision As String) As String
            Dim digits As Integer = Val(precision)
            Return If(digits > 0, "0." & New String("0"c, digits), "0")
        End Function

        ''' <summary>Runs the database function procedureName for the store and returns its text.</summary>
        Public Shared Function GetResult4StoredProcedure(ByVal procedureName As String, ByVal storeCode As Integer) As String
            Using con As DbConnection = GetConnection()
                con.Open()
                Return ExecuteScalar(con, Nothing, "SELECT " & procedureName & "(@p0)", storeCode)
            End Using
        End Function

        ''' <summary>The whole amount in English words: 2925 gives "Two Thousand Nine Hundred Twenty Five".</summary>
        Public Shared Function AmountInWords(ByVal amount As Integer) As String
            If amount < 20 Then Return Ones(amount)
            If amount < 100 Then Return Tens(amount \ 10) & If(amount Mod 10 > 0, " " & Ones(amount Mod 10), "")
            For Each scale In {(1000000000, "Billion"), (1000000, "Million"), (1000, "Thousand"), (100, "Hundred")}
                If amount >= scale.Item1 Then
                    Return AmountInWords(amount \ scale.Item1) & " " & scale.Item2 & If(amount Mod scale.Item1 > 0, " " & AmountInWords(amount Mod scale.Item1), "")
                End If
            Next
            Return ""
        End Function

        ''' <summary>Runs sql with values as the parameters @p0, @p1, ... and returns the first value, Nothing for no row.</summary>
        Friend Shared Function ExecuteScalar(ByVal con As DbConnection, ByVal trans As DbTransaction, ByVal sql As String, ByVal ParamArray values() As Object) As Object
            Using cmd As New NpgsqlCommand(sql, con, trans)
                For index As Integer = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("p" & index, values(index))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Function
    End Class
End Namespace
