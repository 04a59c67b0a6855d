Imports System.Configuration
Imports MySqlConnector

Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>Runs a query against the database of the ConnectionString setting.</summary>
    Friend NotInheritable Class DataAccess
        ''' <summary>
        ''' Each call opens its own connection from the ConnectionString setting. Fill opens and
        ''' closes that connection itself, and the Using blocks dispose the command and connection
        ''' even when the query throws.
        ''' </summary>
        Friend Shared Function GetTable(ByVal sql As String, ByVal ParamArray parameters() As MySqlParameter) As DataTable
            Dim dt As New DataTable
            Using con As New MySqlConnection(ConfigurationManager.ConnectionStrings("ConnectionString").ConnectionString)
                Using cmd As New MySqlCommand(sql, con)
                    ' With no parameters passed, the array is empty and nothing is added.
                    cmd.Parameters.AddRange(parameters)
                    Using da As New MySqlDataAdapter(cmd)
                        da.Fill(dt)
                    End Using
                End Using
            End Using
            Return dt
        End Function
    End Class
End Namespace
