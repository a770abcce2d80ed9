' Shows the results of a stored procedure in the DokList grid and exports them to Excel.
' ToolStripButton2 starts a background thread that runs Get_Data, which shows the wait window,
' fetches the table through Generic_Select and binds it to DokList on the form's thread. The
' export button writes whatever DokList currently holds to a random .xls file and opens it.
Imports XLSLib

Public Class Form1

#Region "Variables - Class"

    ''' <summary>
    ''' Holds only the latest query thread; each click on ToolStripButton2 replaces it.
    ''' </summary>
    Dim th As Threading.Thread

#End Region

#Region "Control"
    Private Sub BeendenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

#End Region

#Region "SQL"

    ''' <summary>
    ''' The data adapter opens and closes the connection itself; on any error the message is shown
    ''' and the function returns Nothing, which Get_Data treats as no result.
    ''' </summary>
    Private Function Generic_Select() As DataTable
        Dim sqlCmd As New SqlClient.SqlCommand
        Dim sCon As New SqlClient.SqlConnection(sConnectionString)
        sqlCmd.Connection = sCon
        ' Gives the procedure up to 200 seconds before the query fails.
        sqlCmd.CommandTimeout = 200
        sqlCmd.CommandText = "sp_check_mail_blversand"
        sqlCmd.CommandType = CommandType.StoredProcedure
        Dim MyDataTable As New DataTable
        Dim MyDataAdapter As New SqlClient.SqlDataAdapter(sqlCmd)
        Try
            MyDataAdapter.Fill(MyDataTable)
            Generic_Select = MyDataTable
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            sqlCmd.Dispose()
            MyDataAdapter.Dispose()
        End Try
    End Function

    Private Sub Get_Data()
        Try
            ' Get_Data runs on its own thread: the windows are made and changed on the form's
            ' thread, through Invoke (at the end through the wait window, which stays open should
            ' this form close during the query); only the query runs here.
            Dim f As frmFortschritt = Nothing
            Me.Invoke(New MethodInvoker(Sub()
                                            f = New frmFortschritt
                                            f.Show()
                                            f.Refresh()
                                        End Sub))
            Dim dt As DataTable = Generic_Select()
            f.Invoke(New MethodInvoker(Sub()
                                           ' Clearing first means a failed query leaves the grid
                                           ' empty rather than showing the previous result.
                                           DokList.DataSource = Nothing
                                           If dt IsNot Nothing Then
                                               DokList.DataSource = dt
                                               DokList.DataMember = dt.TableName()
                                           End If
                                           f.Close()
                                       End Sub))
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally

        End Try

    End Sub

#End Region

    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        Me.Close()
    End Sub

    Private Sub TSBtnExcelExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBtnExcelExport.Click
        Me.Cursor = Cursors.WaitCursor
        Dim sDatei As String = System.IO.Path.GetRandomFileName()
        ' GetRandomFileName gives a name such as "ab12cd34.xyz"; cutting the last four characters
        ' leaves "ab12cd34", so the file is written without extension and gets .xls only by the
        ' rename below.
        sDatei = sDatei.Substring(0, Len(sDatei) - 4)
        sDatei = "h:\tssettings\" & sDatei
        Dim xls As New clsXLSLib
        xls.Write_Excel(sDatei, DokList.DataSource)
        Dim sXlsDatei As String = sDatei & ".xls"
        Rename(sDatei, sXlsDatei)
        ' Opens the file with the program the system associates with .xls.
        Process.Start(sXlsDatei)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        th = New Threading.Thread(AddressOf Get_Data)
        ' A background thread does not keep the process alive once the form closes.
        th.IsBackground = True
        th.Start()
    End Sub
End Class
