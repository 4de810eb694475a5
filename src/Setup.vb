Imports System.Data.Common
Imports Fennoren.Web.Help

Namespace Global.Fennoren.Shopaid.Data4Sql
    Public Class Setup
        ''' <summary>The client's name, as set up in the database.</summary>
        Public Shared Function GetClientName(ByVal con As DbConnection) As String
            Return Helper.ExecuteScalar(con, Nothing, "SELECT client_name FROM client_setup")
        End Function
    End Class
End Namespace
