' Stand-in for SQL Server Management Objects (SMO): only the members that UpdateMaps calls.
' ServerConnection runs a script on a System.Data.SqlClient connection, batch by batch, split at
' lines that hold only GO.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Namespace Microsoft.SqlServer.Management.Common

    Public Class ServerConnection
        Private ReadOnly connection As SqlConnection

        Public Sub New(ByVal sqlConnection As SqlConnection)
            connection = sqlConnection
        End Sub

        Public Function ExecuteNonQuery(ByVal sqlCommand As String) As Integer
            Dim total As Integer = 0
            Try
                If connection.State = ConnectionState.Closed Then connection.Open()
                For Each batch As String In Regex.Split(sqlCommand, "^[ \t]*GO[ \t]*\r?$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                    If batch.Trim.Length > 0 Then total += New SqlCommand(batch, connection).ExecuteNonQuery()
                Next
            Catch ex As SqlException
                Throw New Exception("An exception occurred while executing a Transact-SQL statement or batch.", ex)
            End Try
            Return total
        End Function
    End Class

End Namespace
