' Looks up per-column display settings, keyed by table name and field name, in the shared table
' Globals.Spalten. Each getter fills that table through load_data only when it has no rows, then
' scans all rows, so one database read serves every later call.
Imports System.Data.SqlClient

Namespace BELTATRA
Public Class MySpaltenTitel

    ''' <summary>
    ''' Returns column 3 of the last row whose columns 1 and 2 equal tabelle and feld. The loop
    ''' never exits early, so with duplicate keys the later row wins, and with no match the result
    ''' stays Nothing.
    ''' </summary>
    Public Function getspalte(ByVal tabelle As String, ByVal feld As String) As String
        Dim myrow As Integer
        If Globals.Spalten.Rows().Count = 0 Then
            Me.load_data()
        End If
        For myrow = 0 To Globals.Spalten.Rows().Count - 1
            ' And, unlike AndAlso, evaluates both comparisons on every row.
            If Globals.Spalten.Rows(myrow).Item(1) = tabelle And Globals.Spalten.Rows(myrow).Item(2) = feld Then getspalte = CStr(Globals.Spalten.Rows(myrow).Item(3))
        Next myrow
    End Function

    ''' <summary>
    ''' This is the same lookup, reading column 4; with no match it returns False.
    ''' </summary>
    Public Function getlock(ByVal tabelle As String, ByVal feld As String) As Boolean
        Dim myrow As Integer
        If Globals.Spalten.Rows().Count = 0 Then
            Me.load_data()
        End If
        For myrow = 0 To Globals.Spalten.Rows().Count - 1
            If Globals.Spalten.Rows(myrow).Item(1) = tabelle And Globals.Spalten.Rows(myrow).Item(2) = feld Then getlock = CBool(Globals.Spalten.Rows(myrow).Item(4))
        Next myrow
    End Function

    ''' <summary>
    ''' This is the same lookup, reading column 6; a key with no matching row yields a width of 0.
    ''' </summary>
    Public Function getColWidth(ByVal tabelle As String, ByVal feld As String) As Integer
        Dim myrow As Integer
        If Globals.Spalten.Rows().Count = 0 Then
            Me.load_data()
        End If
        For myrow = 0 To Globals.Spalten.Rows().Count - 1
            If Globals.Spalten.Rows(myrow).Item(1) = tabelle And Globals.Spalten.Rows(myrow).Item(2) = feld Then getColWidth = CInt(Globals.Spalten.Rows(myrow).Item(6))
        Next myrow
    End Function
    ''' <summary>
    ''' Reads column 7, and returns 0 when no row matches.
    ''' </summary>
    Public Function getOrder(ByVal tabelle As String, ByVal feld As String) As Integer
        Dim myrow As Integer
        If Globals.Spalten.Rows().Count = 0 Then
            Me.load_data()
        End If
        For myrow = 0 To Globals.Spalten.Rows().Count - 1
            If Globals.Spalten.Rows(myrow).Item(1) = tabelle And Globals.Spalten.Rows(myrow).Item(2) = feld Then getOrder = CInt(Globals.Spalten.Rows(myrow).Item(7))
        Next myrow
    End Function
    ''' <summary>
    ''' Reads column 5 as an Integer via CInt.
    ''' </summary>
    Public Function gethacken(ByVal tabelle As String, ByVal feld As String) As Integer
        Dim myrow As Integer
        If Globals.Spalten.Rows().Count = 0 Then
            Me.load_data()
        End If
        For myrow = 0 To Globals.Spalten.Rows().Count - 1
            If Globals.Spalten.Rows(myrow).Item(1) = tabelle And Globals.Spalten.Rows(myrow).Item(2) = feld Then gethacken = CInt(Globals.Spalten.Rows(myrow).Item(5))
        Next myrow
    End Function
    ''' <summary>
    ''' Reads column 8, and returns Nothing when no row matches.
    ''' </summary>
    Public Function gettiptext(ByVal tabelle As String, ByVal feld As String) As String
        Dim myrow As Integer
        If Globals.Spalten.Rows().Count = 0 Then
            Me.load_data()
        End If
        For myrow = 0 To Globals.Spalten.Rows().Count - 1
            If Globals.Spalten.Rows(myrow).Item(1) = tabelle And Globals.Spalten.Rows(myrow).Item(2) = feld Then gettiptext = CStr(Globals.Spalten.Rows(myrow).Item(8))
        Next myrow
    End Function

    ''' <summary>
    ''' Clears the current rows, then replaces Globals.Spalten with the table SelectAll returns over
    ''' the shared connection conn.
    ''' </summary>
    Public Sub load_data()
        Dim Spaltenliste As New BLAushaendigungen.edokadb.clsSpalten
        Globals.Spalten.Rows.Clear()

        Spaltenliste.cpMainConnectionProvider = conn
        Globals.Spalten = Spaltenliste.SelectAll
    End Sub
End Class
End Namespace
