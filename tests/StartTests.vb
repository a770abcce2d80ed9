Imports System.Xml.Linq

''' <summary>
''' The start with its user check, the search windows and closing.
''' </summary>
Public Class StartTests

    ''' <summary>
    ''' A wrong password ("falsch") leaves no users.xml behind. The right one writes users.xml with
    ''' the current user, encrypted under the key, with role 1 and MA number 0.
    ''' </summary>
    <Fact>
    Public Sub WithoutUsersFile_OnlyThePasswordWritesItAndTheProgramCloses()
        File.Delete(UsersFile)
        Using dialogs As New DialogAnswerer("falsch")
            Dim main As FrmMain = StartMain()
            Assert.False(main.Visible)
            Assert.False(File.Exists(UsersFile))
        End Using
        Using dialogs As New DialogAnswerer("selbstanzeigen")
            Dim main As FrmMain = StartMain()
            Assert.False(main.Visible)
            ' Exactly two dialogs: the notice that the file is missing, then the password prompt.
            Assert.Equal({"User-Datenbank ist nicht vorhanden und wird neu erstellt", "Geben Sie das Passwort ein:"}, dialogs.Messages)
        End Using
        Dim user As XElement = XDocument.Load(UsersFile).Root.Element("Users")
        ' Because the stored name differs from the plain one, it is kept encrypted.
        Assert.NotEqual(CurrentUser, user.Element("TGNummer").Value)
        Assert.Equal(CurrentUser, Crypto.DecryptText(user.Element("TGNummer").Value, "Selbstanzeigen"))
        Assert.Equal("1", user.Element("Rolle").Value)
        Assert.Equal("0", user.Element("BELTATRA_MA_Nr").Value)

        ' The password and the key are those that Parameters.XML sets.
        Dim parameters As String = File.ReadAllText(ParametersFile)
        Try
            ' The > and < around each value match the element contents only, and Replace is
            ' case-sensitive. Password and key therefore change separately, and the new pair has
            ' to work.
            File.WriteAllText(ParametersFile, parameters.Replace(">selbstanzeigen<", ">anders<").Replace(">Selbstanzeigen<", ">Schluessel<"))
            File.Delete(UsersFile)
            Using dialogs As New DialogAnswerer("anders")
                StartMain()
            End Using
            user = XDocument.Load(UsersFile).Root.Element("Users")
            Assert.Equal(CurrentUser, Crypto.DecryptText(user.Element("TGNummer").Value, "Schluessel"))
        Finally
            ' Restores the original parameters so that later tests read the usual password and
            ' key.
            File.WriteAllText(ParametersFile, parameters)
        End Try
    End Sub

    <Theory>
    <InlineData("1", True)>
    <InlineData("0", False)>
    Public Sub KnownUser_OpensOneSearchWindow_AdministrationForRole1Only(ByVal role As String, ByVal administration As Boolean)
        ' The current user's name is written in upper case, so finding it must ignore case. The
        ' third value, 7, has to arrive in Mitarbeiternr.
        WriteUsers({"jemand", "1", "1"}, {CurrentUser.ToUpper(), role, "7"})
        Dim main As FrmMain = StartMain()
        Assert.True(main.Visible)
        Assert.Single(main.MdiChildren.OfType(Of Form1)())
        Assert.Equal(administration, main.MainMenuStrip.Items("BenutzerverwaltungToolStripMenuItem").Available)
        Assert.Equal(7, Globals.Mitarbeiternr)
        Dim parameters As XElement = XDocument.Load(ParametersFile).Root
        ' These globals have to equal the entries of Parameters.XML read at start.
        Assert.Equal(parameters.Element("ConnectionString").Value, conn.scoDBConnection.ConnectionString)
        Assert.Equal(CInt(parameters.Element("Packagegroesse").Value), Globals.Packagegroesse)
        Assert.Equal(CInt(parameters.Element("DelayTime").Value), Globals.DelayTime)
        ' Datei > Beenden must dispose the main window.
        CType(main.MainMenuStrip.Items("DateiToolStripMenuItem"), ToolStripMenuItem).DropDownItems("BeendenToolStripMenuItem").PerformClick()
        Assert.True(main.IsDisposed)
    End Sub

    <Fact>
    Public Sub UnknownUser_IsToldAndTheProgramCloses()
        ' Only another user is listed, so the current user is unknown.
        WriteUsers({"jemand", "1", "1"})
        Using dialogs As New DialogAnswerer()
            Dim main As FrmMain = StartMain()
            Assert.False(main.Visible)
            Assert.Equal({"Sie sind nicht berechtig, die Applikation zu verwenden."}, dialogs.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub NewSearchWindow_AndTheCloseButtons()
        WriteUsers({CurrentUser, "0", "1"})
        Dim main As FrmMain = StartMain()
        ' Opens a second search window beside the one the start opens.
        main.MainMenuStrip.Items("NeuesDetailfensterToolStripMenuItem").PerformClick()
        Dim searches() As Form1 = main.MdiChildren.OfType(Of Form1)().ToArray()
        Assert.Equal(2, searches.Length)
        ' Closing one search window leaves the other open.
        ToolButton(searches(1), "Fenster schliessen").PerformClick()
        Assert.True(searches(1).IsDisposed)
        Assert.Single(main.MdiChildren.OfType(Of Form1)())
        ToolButton(main, "Applikation schliessen").PerformClick()
        Assert.True(main.IsDisposed)
    End Sub

End Class
