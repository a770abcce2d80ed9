Namespace edokadb
    ''' <summary>
    ''' Holds the connection that the data classes share.
    ''' </summary>
    Public Class clsConnectionProvider
        Public scoDBConnection As New SqlClient.SqlConnection
    End Class
End Namespace
