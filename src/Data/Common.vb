Imports Npgsql

Namespace Passwordstate

    Public Class Common

        ''' <summary>
        ''' Stops the request for this path where the session holds no signed-in user.
        ''' </summary>
        Public Shared Sub QuerySessionStatus(ByVal Path As String)
            If String.IsNullOrEmpty(HttpContext.Current.Session("UserName")) Then
                Throw New HttpException(401, "No signed-in user for " & Path)
            End If
        End Sub

        ''' <summary>
        ''' The style block for the theme class that the page's items use.
        ''' </summary>
        Public Shared Function ReturnCSSStyling() As String
            Return "<style type=""text/css"">.BaseColor {background-color: #0072C6 !important; color: #FFFFFF !important;}</style>"
        End Function

        ''' <summary>
        ''' Runs one statement against the database in web.config, with its values as the
        ''' parameters @p0, @p1, ..., and returns what it selects.
        ''' </summary>
        Friend Shared Function QueryDatabase(ByVal Sql As String, ByVal ParamArray Values() As Object) As DataTable
            Dim table As New DataTable()
            Using connection As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("Database").ConnectionString)
                Dim command As New NpgsqlCommand(Sql, connection)
                For index As Integer = 0 To Values.Length - 1
                    command.Parameters.AddWithValue("p" & index, Values(index))
                Next
                Dim adapter As New NpgsqlDataAdapter(command)
                adapter.Fill(table)
            End Using
            Return table
        End Function

    End Class

End Namespace
