' Shows the first table of Userdata in a grid and saves it to users.xml in the startup folder,
' with column 0 of each row encrypted with sUserSchluessel on disk.
Imports XLSLib
Public Class frmBenutzer

    Private Sub frmBenutzer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DokList.DataSource = Userdata.Tables(0)
        DokList.DataMember = Userdata.Tables(0).TableName
    End Sub

    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        ' Column 0 is encrypted in place, so the in-memory rows hold ciphertext until the reload
        ' below.
        For Each i_dr As DataRow In Userdata.Tables(0).Rows
            i_dr.Item(0) = Crypto.EncryptText(i_dr.Item(0).ToString, sUserSchluessel)
        Next
        Userdata.WriteXml(Application.StartupPath & "\users.xml")
        ' The table is cleared and the file read back, then column 0 is decrypted again for
        ' display.
        Userdata.Tables().Clear()
        Userdata.ReadXml(Application.StartupPath & "\users.xml")
        For Each i_dr As DataRow In Userdata.Tables(0).Rows
            i_dr.Item(0) = Crypto.DecryptText(i_dr.Item(0).ToString, sUserSchluessel)
        Next
        ' Resetting DataSource to Nothing first makes the grid rebind to the reloaded table.
        DokList.DataSource = Nothing
        DokList.DataSource = Userdata.Tables(0)
        DokList.DataMember = Userdata.Tables(0).TableName
    End Sub

    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        Me.Close()
    End Sub
End Class
