Namespace Cylaza.Sysatro.CAS.Domain
    ''' <summary>
    ''' Runs the BLL queries on the database the "CAS" connection string names; the values are
    ''' bound in order to @p0, @p1 and so on.
    ''' </summary>
    Friend Module DataAccess
        Public Function GetTable(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
            Dim table As New DataTable
            Using connection As New SqliteConnection(ConfigurationManager.ConnectionStrings("CAS").ConnectionString)
                Dim command As New SqliteCommand(sql, connection)
                For i As Integer = 0 To values.Length - 1
                    command.Parameters.AddWithValue("@p" & i, values(i))
                Next
                Call New SqliteDataAdapter(command).Fill(table)
            End Using
            Return table
        End Function

        ''' <summary>
        ''' The first cell of the query's first row, or "" when it finds none.
        ''' </summary>
        Public Function GetValue(ByVal sql As String, ByVal ParamArray values() As Object) As String
            Dim table As DataTable = GetTable(sql, values)
            Return If(table.Rows.Count > 0, table.Rows(0)(0).ToString(), "")
        End Function
    End Module
End Namespace
