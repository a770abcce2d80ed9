''' <summary>
''' Values that the forms share: the settings read at start, the user that check_user found, the
''' database connection and the column settings.
''' </summary>
Public Module Globals
    Public Spalten As New DataTable
    Public conn As New edokadb.clsConnectionProvider
    Public sConnectionString As String
    Public sUserPasswort As String
    Public sUserSchluessel As String
    Public fMehrfachdruck As frmMehrfachdruck
    Public Userdata As New DataSet
    Public Mitarbeiternr As Integer
    Public tgnummer As String
    Public Packagegroesse As Integer
    Public DelayTime As Integer
End Module
