Imports System.Xml.Linq

''' <summary>
''' The user administration lists, edits and saves users.xml.
''' </summary>
Public Class UserAdministrationTests

    <Fact>
    Public Sub SavedUsers_AreEncryptedInTheFile_ShownDecrypted_AndKnownAtTheNextStart()
        ' The current user has role 1, so the administration menu is available.
        WriteUsers({CurrentUser, "1", "0"}, {"meier", "0", "5"})
        Dim main As FrmMain = StartMain()
        main.MainMenuStrip.Items("BenutzerverwaltungToolStripMenuItem").PerformClick()
        Dim administration As frmBenutzer = main.MdiChildren.OfType(Of frmBenutzer)().Single()
        Dim users As DataTable = CType(Grid(administration).DataSource, DataTable)
        ' The grid shows the names decrypted.
        Assert.Equal({CurrentUser, "meier"}, users.Rows.Cast(Of DataRow)().Select(Function(row) row(0)))

        ' Delete only marks the row, and saving leaves it out of the file.
        users.Rows(1).Delete()
        users.Rows.Add("huber", "0", "9")
        ToolButton(administration, "Daten speichern").PerformClick()

        ' Each user is one Users element.
        Dim names = XDocument.Load(UsersFile).Root.Elements("Users").Select(Function(user) user.Element("TGNummer").Value).ToArray()
        Assert.DoesNotContain("huber", names)
        ' Decryption with the same key gives the saved names in order, so they were stored
        ' encrypted.
        Assert.Equal({CurrentUser, "huber"}, names.Select(Function(name) Crypto.DecryptText(name, "Selbstanzeigen")))
        ' The grid's table is fetched again after saving, which must still show plain names.
        users = CType(Grid(administration).DataSource, DataTable)
        Assert.Equal({CurrentUser, "huber"}, users.Rows.Cast(Of DataRow)().Select(Function(row) row(0)))
        Assert.Equal("huber", Grid(administration).Rows(1).Cells(0).Value)
        main.Close()

        main = StartMain()
        Assert.True(main.Visible)
        ' The new start reads the saved file: row 1 is huber, whose MA number is 9.
        Assert.Equal("9", Globals.Userdata.Tables(0).Rows(1)(2))
        main.Close()
    End Sub

End Class
