Imports System.Xml
Imports System.Security.Principal
Imports BLAushaendigungen.BELTATRA
Imports System.IO

Imports mMain.SingleInstance


''' <summary>
''' MDI main window that also serves as the single-instance window, so messages and commands from a
''' second launch arrive here.
''' </summary>
Public Class FrmMain
    Implements ISingleInstanceForm

    Private users As New DataSet

    Private userrechte As Integer
    ''' <summary>
    ''' Handlers receive each window message before normal processing and can set bCancel to True to
    ''' suppress it.
    ''' </summary>
    Public Event WndProc2(ByVal m As System.Windows.Forms.Message, ByRef bCancel As Boolean) Implements mMain.SingleInstance.ISingleInstanceForm.WndProc
    ''' <summary>
    ''' Captured once when the form is constructed, so the user name reflects the account that
    ''' started the process.
    ''' </summary>
    Private ouser As New WindowsPrincipal(WindowsIdentity.GetCurrent)
    Shared Sub Main()
        Application.Run(FrmMain)
    End Sub

    Public Shadows ReadOnly Property Handle() As IntPtr Implements mMain.SingleInstance.ISingleInstanceForm.Handle
        Get
            Return MyBase.Handle
        End Get
    End Property

    ''' <summary>
    ''' Default processing runs only when no WndProc2 handler has set bCancel.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Dim bCancel As Boolean = False 'Handler können bCancel auf True setzen, um die Nachricht abzufangen.
        RaiseEvent WndProc2(m, bCancel)
        If bCancel Then Return
        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' strCmd is ignored; a repeated launch only brings the existing window to the front.
    ''' </summary>
    Public Sub HandleCommand(ByVal strCmd As String) Implements mMain.SingleInstance.ISingleInstanceForm.HandleCommand

        BringToFront()

    End Sub


    ''' <summary>
    ''' The connection string and the hidden multi-print child form are set up before the user
    ''' check, so they exist even when the check closes the form.
    ''' </summary>
    Private Sub FrmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Dba As New DB_Connection
        conn.scoDBConnection.ConnectionString = sConnectionString

        fMehrfachdruck = New BLAushaendigungen.frmMehrfachdruck()
        fMehrfachdruck.MdiParent = Me
        fMehrfachdruck.Visible = False
        fMehrfachdruck.Hide()
        fMehrfachdruck.InitForm()

        ' check_user fills userrechte, so the menu visibility below depends on it running first.
        If Not check_user() Then
            Me.Close()
        Else
            If userrechte = 1 Then
                BenutzerverwaltungToolStripMenuItem.Visible = True
            Else
                BenutzerverwaltungToolStripMenuItem.Visible = False
            End If
            Call Get_Params()

            Dim neuesDetailfenster As New Form1
            neuesDetailfenster.MdiParent = Me
            neuesDetailfenster.Show()


        End If

    End Sub

    ''' <summary>
    ''' On first run the user file is created with the current user as administrator, but False is
    ''' still returned, so the application closes and the user is only recognised on the next start.
    ''' </summary>
    Public Function check_user() As Boolean

        Dim sUser As String = Get_Username()

        If Not File.Exists(Application.StartupPath & "\users.xml") Then
            MsgBox("User-Datenbank ist nicht vorhanden und wird neu erstellt", MsgBoxStyle.Critical)
            Dim result As String = InputBox("Geben Sie das Passwort ein:")
            If result <> sUserPasswort Then Return False


            create_usertable(sUser)

            Return False 'User wird erst erkannt analog Beginn Test
        Else

            Userdata.ReadXml(Application.StartupPath & "\users.xml")
            For Each row As DataRow In Userdata.Tables(0).Rows
                ' Names are decrypted in place so the loop below can compare them with the plain
                ' login name.
                row(0) = Crypto.DecryptText(row(0).ToString, sUserSchluessel)
            Next
            ' -1 means no matching row; the first case-insensitive match sets 1 for role value 1
            ' and 0 for any other role.
            userrechte = -1
            For Each row As DataRow In Userdata.Tables(0).Rows
                If UCase(sUser) = UCase(row(0)) Then
                    If row(1) = 1 Then userrechte = 1 Else userrechte = 0
                    Mitarbeiternr = row(2)
                    tgnummer = sUser
                    Exit For
                End If
            Next
            If userrechte = -1 Then
                MsgBox("Sie sind nicht berechtig, die Applikation zu verwenden.", MsgBoxStyle.Exclamation)
                Return False
            Else
                Return True
            End If
        End If
    End Function

    Private Function Get_Username() As String
        Dim user As String = ouser.Identity.Name
        ' For "DOMAIN\jdoe" IndexOf gives 6, so "jdoe" is returned; without a backslash IndexOf
        ' gives -1 and the whole name is kept.
        Return user.Substring(user.IndexOf("\") + 1)
    End Function

    Private Sub BeendenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BeendenToolStripMenuItem.Click
        Me.Close()
    End Sub


    Public Sub Get_Params()
        Dim xmldoc As New XmlDocument
        ' A missing file or a missing node makes Load or InnerText throw, so both elements must be
        ' present under Configuration.
        xmldoc.Load(Application.StartupPath & "\Parameters.XML")
        Packagegroesse = xmldoc.SelectSingleNode("/Configuration/Packagegroesse").InnerText
        DelayTime = xmldoc.SelectSingleNode("/Configuration/DelayTime").InnerText
    End Sub

    ''' <summary>
    ''' Overwrites users.xml; check_user reads the columns by position, so their order of name, role
    ''' and employee number must stay as added here.
    ''' </summary>
    Public Sub create_usertable(ByVal username As String)
        Dim dsUsers As New DataSet
        dsUsers.Tables.Add("Users")
        dsUsers.Tables(0).Columns.Add("TGNummer")
        dsUsers.Tables(0).Columns.Add("Rolle")
        dsUsers.Tables(0).Columns.Add("BELTATRA_MA_Nr")
        Dim row As DataRow = dsUsers.Tables(0).NewRow
        row(0) = Crypto.EncryptText(username, sUserSchluessel)
        ' Role 1 is the value check_user turns into administrator rights.
        row(1) = 1
        row(2) = 0
        dsUsers.Tables(0).Rows.Add(row)
        dsUsers.WriteXml(Application.StartupPath & "\users.xml")
    End Sub

    Private Sub BenutzerverwaltungToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BenutzerverwaltungToolStripMenuItem.Click

        Dim neuesBenFenster As New frmBenutzer
        neuesBenFenster.MdiParent = Me
        neuesBenFenster.Show()

    End Sub

    Private Sub NeuesDetailfensterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NeuesDetailfensterToolStripMenuItem.Click

        Dim neuesDetailfenster As New Form1
        neuesDetailfenster.MdiParent = Me
        neuesDetailfenster.Show()

    End Sub

    ''' <summary>
    ''' Closes the main window the same way as the Beenden menu item.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        Me.Close()
    End Sub


End Class
