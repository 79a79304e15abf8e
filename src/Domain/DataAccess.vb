Imports System.Configuration
Imports MySqlConnector

Namespace Cylaza.Mediware.CAS.Domain
    ' Runs the domain classes' SQL on the database of the connection string BloodBank; the values fill its ? marks in order.
    Friend Module DataAccess
        Friend Function GetDataTable(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
            Using connection As MySqlConnection = New MySqlConnection(ConfigurationManager.ConnectionStrings("BloodBank").ConnectionString)
                Dim command As MySqlCommand = New MySqlCommand(sql, connection)
                For Each value As Object In values
                    command.Parameters.Add(New MySqlParameter With {.Value = value})
                Next
                Dim table As DataTable = New DataTable
                Dim adapter As MySqlDataAdapter = New MySqlDataAdapter(command)
                adapter.Fill(table)
                Return table
            End Using
        End Function
    End Module
End Namespace
