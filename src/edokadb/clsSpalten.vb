Namespace edokadb
    ''' <summary>
    ''' The table Spalten (column settings), read through the stored procedure pr_Spalten_SelectAll.
    ''' </summary>
    Public Class clsSpalten
        ''' <summary>
        ''' Must be set before SelectAll is called, or the command's constructor throws a
        ''' NullReferenceException.
        ''' </summary>
        Public cpMainConnectionProvider As clsConnectionProvider

        Public Function SelectAll() As DataTable
            Dim sqlCmd As New SqlClient.SqlCommand("pr_Spalten_SelectAll", cpMainConnectionProvider.scoDBConnection)
            sqlCmd.CommandType = CommandType.StoredProcedure
            Dim table As New DataTable("Spalten")
            ' Fill opens the connection if it is closed and closes it again afterwards, so each
            ' call returns a new table with the procedure's rows at that moment.
            Using adapter As New SqlClient.SqlDataAdapter(sqlCmd)
                adapter.Fill(table)
            End Using
            Return table
        End Function
    End Class
End Namespace
