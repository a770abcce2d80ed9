Imports System.ComponentModel
Imports NPOI.HSSF.UserModel

''' <summary>
''' The data from SQL Server (its stand-in), the Excel export and the column settings.
''' </summary>
Public Class DataTests

    ''' <summary>
    ''' Returns a shown search window whose grid holds the two rows written here. It also asserts
    ''' that the grid's data source was only replaced on the form's own thread, and that the load's
    ''' wait window has closed again.
    ''' </summary>
    Private Function LoadedSearchWindow() As Form1
        ' Points the program's connection string at the local server that Database() starts on
        ' first use.
        sConnectionString = Database()
        ' The first line names the columns, and each further line is one row. The grid therefore
        ' expects two rows and the headers BL_Nummer and Kunde.
        WriteProcedure("sp_check_mail_blversand", "BL_Nummer" & vbTab & "Kunde", "BL-1" & vbTab & "Meier AG", "BL-2" & vbTab & "Huber")
        Dim search As New Form1
        search.Show()
        ' The later wait compares against this count, not zero, so that wait windows open before
        ' the click don't make it fail.
        Dim waitWindows As Integer = Application.OpenForms.OfType(Of frmFortschritt)().Count()
        Dim fromOtherThread As Boolean = False
        ' Or keeps the flag True once any change has arrived from another thread, even if later
        ' changes come from the form's thread.
        AddHandler Grid(search).DataSourceChanged, Sub() fromOtherThread = fromOtherThread Or Grid(search).InvokeRequired
        ToolButton(search, "Daten aufbereiten").PerformClick()
        ' The load finishes asynchronously. WaitFor pumps messages for up to 20 seconds and then
        ' reports whether the condition holds.
        Assert.True(WaitFor(Function() Grid(search).Rows.Count = 2))
        Assert.False(fromOtherThread)
        Assert.True(WaitFor(Function() Application.OpenForms.OfType(Of frmFortschritt)().Count() = waitWindows))
        Return search
    End Function

    <Fact>
    Public Sub DatenAufbereiten_FillsTheGridFromTheStoredProcedure()
        Dim search As Form1 = LoadedSearchWindow()
        Assert.Equal("Kunde", Grid(search).Columns(1).HeaderText)
        Assert.Equal("Huber", Grid(search).Rows(1).Cells(1).Value)
        search.Close()
    End Sub

    <Fact>
    Public Sub DatenAufbereiten_ShowsTheDatabaseError()
        sConnectionString = Database()
        ' Without the procedure's file, the server answers with error 2812. Its message is
        ' expected in the first dialog the form shows.
        File.Delete(Path.Combine(DataFolder, "sp_check_mail_blversand"))
        Dim search As New Form1
        search.Show()
        Using dialogs As New DialogAnswerer()
            ToolButton(search, "Daten aufbereiten").PerformClick()
            Assert.True(WaitFor(Function() dialogs.Messages.Count > 0))
            Assert.StartsWith("Could not find stored procedure 'sp_check_mail_blversand'.", dialogs.Messages(0))
            ' The wait window, open during the load, belongs to the form's thread.
            Assert.False(Application.OpenForms.OfType(Of frmFortschritt)().Single().InvokeRequired)
            ' The result is not asserted: this only keeps the dialogs answered until the wait
            ' window has gone.
            WaitFor(Function() Not Application.OpenForms.OfType(Of frmFortschritt)().Any())
        End Using
        search.Close()
    End Sub

    <Fact>
    Public Sub ExcelExport_WritesTheGridAsXls()
        Dim search As Form1 = LoadedSearchWindow()
        Directory.CreateDirectory("h:/tssettings")
        ' Taking a snapshot first lets Except isolate the file that the export adds. Single fails
        ' if the export wrote none or more than one.
        Dim before() As String = Directory.GetFiles("h:/tssettings")
        Try
            ToolButton(search, "Daten nach Excel Exportieren").PerformClick()
        Catch ex As Win32Exception
            ' Opening the file is the desktop's part, which Mono refuses here.
        End Try
        Dim file As String = Directory.GetFiles("h:/tssettings").Except(before).Single()
        Assert.EndsWith(".xls", file)
        Dim sheet = New HSSFWorkbook(System.IO.File.OpenRead(file)).GetSheetAt(0)
        ' Three rows: the header row, then BL-1 and BL-2.
        Assert.Equal(3, sheet.PhysicalNumberOfRows)
        Assert.Equal("Kunde", sheet.GetRow(0).GetCell(1).StringCellValue)
        ' Row 2 holds the second data row, because row 0 is the header.
        Assert.Equal("BL-2", sheet.GetRow(2).GetCell(0).StringCellValue)
        Assert.Equal("Huber", sheet.GetRow(2).GetCell(1).StringCellValue)
        search.Close()
    End Sub

    <Fact>
    Public Sub ColumnSettings_AreLoadedOnceAndAnsweredFromColumns3To8()
        ' The column settings are read through conn's connection, not through sConnectionString.
        conn.scoDBConnection.ConnectionString = Database()
        ' An empty global table forces MySpaltenTitel to load from the database.
        Globals.Spalten = New DataTable
        Dim header As String = String.Join(vbTab, "ID", "Tabelle", "Feld", "Titel", "Gesperrt", "Haken", "Breite", "Reihenfolge", "Tooltip")
        WriteProcedure("pr_Spalten_SelectAll", header, String.Join(vbTab, "1", "Liste", "Kunde", "Kunde", "True", "1", "120", "2", "Empfänger"))
        Dim titles As New BELTATRA.MySpaltenTitel
        Assert.Equal("Kunde", titles.getspalte("Liste", "Kunde"))
        ' The procedure now returns no rows. The getters below still find Kunde's settings, which
        ' shows that the first load is kept rather than read again.
        WriteProcedure("pr_Spalten_SelectAll", header)
        Assert.True(titles.getlock("Liste", "Kunde"))
        Assert.Equal(1, titles.gethacken("Liste", "Kunde"))
        Assert.Equal(120, titles.getColWidth("Liste", "Kunde"))
        Assert.Equal(2, titles.getOrder("Liste", "Kunde"))
        Assert.Equal("Empfänger", titles.gettiptext("Liste", "Kunde"))
        ' A field with no settings row yields Nothing.
        Assert.Null(titles.getspalte("Liste", "Schiff"))
    End Sub

End Class
