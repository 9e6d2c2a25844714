Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports Newtonsoft.Json.Linq
Imports telegram_folder_relay_pro
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Opens Form1 as the program builds it, beside no settings, groups or sessions and with a fresh copy
' of the stand-in's sample state, and answers the dialogs that it opens as a user would.
Public Class FormDriver
    Implements IDisposable

    ''' <summary>
    ''' Login's default field values; the tests rely on the sample state accepting this phone
    ''' number, and LoginTests shows that any other number fails.
    ''' </summary>
    Public Const ApiId = "123456"
    Public Const ApiHash = "0123456789abcdef0123456789abcdef"
    Public Const Phone = "+821012345678"
    ''' <summary>
    ''' The part after addlist/ is the slug that ServerState.Invite looks up among the saved
    ''' invites. An unknown slug answers INVITE_SLUG_EXPIRED.
    ''' </summary>
    Public Const FolderA = "https://t.me/addlist/k3Jd9QxPzL"
    Public Const FolderB = "https://t.me/addlist/Vm72TqLs0a"

    ''' <summary>
    ''' The program keeps settings.json, groups.json and the sessions folder here. The sample
    ''' telegram_state.json that each driver copies also sits here.
    ''' </summary>
    Public Shared ReadOnly AppDir As String = AppDomain.CurrentDomain.BaseDirectory
    Public Shared ReadOnly SessionsDir As String = Path.Combine(AppDir, "sessions")
    ''' <summary>
    ''' Each driver gets its own GUID-named copy, so a test's writes never reach the sample file or
    ''' another test's state.
    ''' </summary>
    Public ReadOnly StatePath As String = Path.Combine(Path.GetTempPath(), "state_" & Guid.NewGuid().ToString("N") & ".json")
    Public Form As Form1
    ' "caption | text" of each message box, closed as soon as it shows.
    Public ReadOnly Dialogs As New List(Of String)
    ' The file that the next file dialog chooses.
    Public FileToOpen As String
    ''' <summary>
    ''' A Forms timer ticks on the UI thread, and only while messages are pumped by Open, WaitUntil,
    ''' SelectRow or Dispose.
    ''' </summary>
    Private ReadOnly _timer As New System.Windows.Forms.Timer With {.Interval = 50}

    Public Sub New()
        ' Awaits in Form1 started on this thread resume through this thread's message queue, which
        ' WaitUntil pumps. Without this, continuations would run elsewhere.
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        ' File.Delete ignores a missing file, whereas Directory.Delete throws on one, hence the
        ' Exists check below.
        File.Delete(Path.Combine(AppDir, "settings.json"))
        File.Delete(Path.Combine(AppDir, "groups.json"))
        If Directory.Exists(SessionsDir) Then Directory.Delete(SessionsDir, True)
        File.Copy(Path.Combine(AppDir, "telegram_state.json"), StatePath)
        ' ServerState.FilePath reads this process-wide variable on every Use. That is why the
        ' assembly attribute above turns off parallel tests.
        Environment.SetEnvironmentVariable("TELEGRAM_STANDIN_STATE", StatePath)
        ' The timer starts before Open, so a dialog raised while the form loads is answered too.
        AddHandler _timer.Tick, AddressOf AnswerDialogs
        _timer.Start()
        Open()
    End Sub

    Private Sub Open()
        Form = New Form1()
        Form.Show()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Nothing is deleted here, so settings, groups, sessions and server state survive, as they
    ''' would across a program restart.
    ''' </summary>
    Public Sub Restart()
        Form.Close()
        Open()
    End Sub

    Private Sub AnswerDialogs(sender As Object, e As EventArgs)
        ' ToList takes a snapshot first, because Close changes Application.OpenForms during the
        ' loop.
        For Each dialog In Application.OpenForms.Cast(Of Form)().Where(Function(f) Not TypeOf f Is Form1).ToList()
            ' A form with a private msgbox_text field counts as a message box. It is recorded as
            ' "caption | text" and closed, so the tests never block on it.
            Dim textField = dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            If textField IsNot Nothing Then
                Dialogs.Add(dialog.Text & " | " & CStr(textField.GetValue(dialog)))
                dialog.Close()
            ElseIf FileToOpen IsNot Nothing Then
                ' Otherwise the form is taken as a file dialog. The path goes into its editable
                ' combo box and Open is clicked. FileToOpen is cleared, so it is used once, and
                ' ImportSession waits on that.
                dialog.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = FileToOpen
                FileToOpen = Nothing
                dialog.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open").PerformClick()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Pumps messages every 10 ms until condition holds, and throws TimeoutException once the given
    ''' number of seconds has passed.
    ''' </summary>
    Public Sub WaitUntil(condition As Func(Of Boolean), Optional seconds As Integer = 30)
        Dim deadline = DateTime.Now.AddSeconds(seconds)
        Do Until condition()
            If DateTime.Now > deadline Then Throw New TimeoutException("조건이 충족되지 않았습니다")
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
    End Sub

    Public Sub Login(Optional apiIdText As String = ApiId, Optional apiHashText As String = ApiHash, Optional phoneText As String = Phone)
        Form.txtApiId.Text = apiIdText
        Form.txtApiHash.Text = apiHashText
        Form.txtPhone.Text = phoneText
        ' The wait assumes the button is disabled while signing in and re-enabled when sign-in
        ' ends, whether it succeeds or fails.
        Form.btnTelegramLogin.PerformClick()
        WaitUntil(Function() Form.btnTelegramLogin.Enabled)
    End Sub

    Public Sub ImportSession(file As String)
        FileToOpen = file
        Form.btnImportSession.PerformClick()
        ' Both conditions are needed. FileToOpen is cleared once the dialog has been answered, but
        ' the import may still be running until the button comes back.
        WaitUntil(Function() FileToOpen Is Nothing AndAlso Form.btnImportSession.Enabled)
    End Sub

    ' Adds a group through the editor and waits for its link check.
    Public Sub AddGroup(name As String, link As String, Optional leaveOnFailure As Boolean = True)
        Form.txtGroupName.Text = name
        Form.txtFolderLink.Text = link
        Form.chkLeaveOnFailure.Checked = leaveOnFailure
        Form.btnAddGroup.PerformClick()
        ' Column 4 holds the row status. The wait ends once no row reads "링크 확인 중" (checking the
        ' link).
        WaitUntil(Function() Not Rows().Any(Function(r) r(4) = "링크 확인 중"))
    End Sub

    ' Each lvGroups row's columns.
    Public Function Rows() As List(Of String())
        ' SubItems include the item text itself as column 0, so index 4 is the fifth column.
        Return Form.lvGroups.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text).ToArray()).ToList()
    End Function

    Public Sub SelectRow(index As Integer)
        Form.lvGroups.Items(index).Selected = True
        ' DoEvents lets the form's selection-change handlers run before the test reads anything.
        Application.DoEvents()
    End Sub

    Public Function SessionFiles() As String()
        ' Returns an empty array instead of throwing when the folder was never created or has been
        ' deleted.
        Return If(Directory.Exists(SessionsDir), Directory.GetFiles(SessionsDir), New String() {})
    End Function

    Public Function State() As JObject
        ' Reads the file again on every call, so it shows what the last saving ServerState.Use
        ' wrote.
        Return JObject.Parse(File.ReadAllText(StatePath))
    End Function

    Public Function HasDialog(key As String) As Boolean
        ' Looks only at the first account's dialog keys, such as "chat:2201".
        Return State()("accounts")(0)("dialogs").Values(Of String)().Contains(key)
    End Function

    ''' <summary>
    ''' The state file is deleted last, after the form has closed and the pending messages have been
    ''' pumped.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Close()
        _timer.Dispose()
        Application.DoEvents()
        File.Delete(StatePath)
    End Sub
End Class
