Imports System.Reflection
Imports System.Security.Principal
Imports System.Threading

' The tests share the program's globals and the files beside it: one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Helpers: the files beside the program, a SQL Server stand-in, waiting, and answering dialogs.
''' </summary>
Friend Module TestSupport
    Public ReadOnly UsersFile As String = Path.Combine(Application.StartupPath, "users.xml")
    Public ReadOnly ParametersFile As String = Path.Combine(Application.StartupPath, "Parameters.XML")
    Public ReadOnly CurrentUser As String = WindowsIdentity.GetCurrent().Name.Split("\"c).Last()
    Public ReadOnly DataFolder As String = Path.Combine(Path.GetTempPath(), "BLAushaendigungen.Tests." & Process.GetCurrentProcess().Id)
    Private server As SqlServerStandIn

    ''' <summary>
    ''' Starts a stand-in on first use, on a free port, serving DataFolder; returns its connection string.
    ''' </summary>
    Public Function Database() As String
        If server Is Nothing Then
            Directory.CreateDirectory(DataFolder)
            server = New SqlServerStandIn(0, DataFolder)
            server.Start()
        End If
        Return "Data Source=127.0.0.1," & server.Port & ";User ID=test;Password=test"
    End Function

    Public Sub WriteProcedure(ByVal name As String, ByVal ParamArray lines() As String)
        File.WriteAllLines(Path.Combine(DataFolder, name), lines)
    End Sub

    ''' <summary>
    ''' Writes users.xml as the program does: name (encrypted), role, MA number.
    ''' </summary>
    Public Sub WriteUsers(ByVal ParamArray users()() As String)
        Dim data As New DataSet
        data.Tables.Add("Users")
        data.Tables(0).Columns.Add("TGNummer")
        data.Tables(0).Columns.Add("Rolle")
        data.Tables(0).Columns.Add("BELTATRA_MA_Nr")
        For Each user() As String In users
            data.Tables(0).Rows.Add(Crypto.EncryptText(user(0), "Selbstanzeigen"), user(1), user(2))
        Next
        data.WriteXml(UsersFile)
    End Sub

    ''' <summary>
    ''' Shows a new main window, as Main does, with fresh user data.
    ''' </summary>
    Public Function StartMain() As FrmMain
        Globals.Userdata = New DataSet
        Dim main As New FrmMain
        main.Show()
        Application.DoEvents()
        Return main
    End Function

    Public Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
        Dim until As Date = Date.Now.AddSeconds(20)
        While Not condition() AndAlso Date.Now < until
            Application.DoEvents()
            Thread.Sleep(20)
        End While
        Return condition()
    End Function

    Public Function ToolButton(ByVal form As Form, ByVal text As String) As ToolStripItem
        Return form.Controls.OfType(Of ToolStrip)().SelectMany(Function(bar) bar.Items.Cast(Of ToolStripItem)()).First(Function(item) item.Text = text)
    End Function

    Public Function Grid(ByVal form As Form) As DataGridView
        Return CType(form.Controls("DokList"), DataGridView)
    End Function
End Module

''' <summary>
''' Answers the dialogs (MsgBox, InputBox) that open while it lives: types the answer into a text
''' box, if any, and presses OK. Keeps each dialog's message.
''' </summary>
Friend Class DialogAnswerer
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly answer As String
    Private ReadOnly timer As New Threading.Timer(AddressOf AnswerDialogs, Nothing, 200, 200)
    Private ReadOnly answered As New HashSet(Of Form)

    Public Sub New(Optional ByVal answer As String = "")
        Me.answer = answer
    End Sub

    Private Sub AnswerDialogs(ByVal state As Object)
        Dim forms As List(Of Form)
        Try
            forms = Application.OpenForms.Cast(Of Form)().ToList()
        Catch ex As InvalidOperationException
            Return ' changed while read: next time
        End Try
        For Each dialog As Form In forms
            If Not dialog.Modal OrElse Not answered.Add(dialog) Then Continue For
            Dim field As FieldInfo = dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            SyncLock Messages
                Messages.Add(If(field IsNot Nothing, CStr(field.GetValue(dialog)), dialog.Controls.OfType(Of Label)().FirstOrDefault()?.Text))
            End SyncLock
            dialog.BeginInvoke(New MethodInvoker(
                Sub()
                    For Each box As TextBox In dialog.Controls.OfType(Of TextBox)()
                        box.Text = answer
                    Next
                    dialog.Controls.OfType(Of Button)().First(Function(button) button.Text = "OK").PerformClick()
                End Sub))
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
    End Sub
End Class
