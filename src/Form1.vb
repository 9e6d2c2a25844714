Imports System.IO
Imports System.IO.Compression
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Newtonsoft.Json
Imports TL

Partial Public Class Form1
    Inherits Form

    Private Const PROGRAM_NAME As String = "Telegram Folder Relay Pro"

    ' Settings, folder groups and session files live beside the program.
    Private Shared ReadOnly ConfigPath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "settings.json")
    Private Shared ReadOnly GroupsPath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "groups.json")
    Private Shared ReadOnly SessionsFolder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sessions")

    Private _client As WTelegram.Client
    ' The full path of the session file that _client was built on.
    Private _clientSessionPath As String = ""
    Private _lastTelegramLoginError As String = ""
    Private _appConfig As New AppConfig()
    Private _groups As New List(Of FolderGroupConfig)()
    Private _isWorking As Boolean
    Private _loadingDialogs As Boolean
    ' Set while RefreshGroupList rebuilds lvGroups, so that its check and selection events are not
    ' taken for the user's.
    Private _refreshingGroups As Boolean
    ' Cancels the running job.
    Private _runCts As CancellationTokenSource

    Private Async Function JoinChatlistUpdatesWithRetryAsync(chatlist As InputChatlist, peers As InputPeer(), groupName As String, slug As String, token As System.Threading.CancellationToken) As Task
        Dim lastEx As Exception = Nothing

        ' Three attempts in all: after a failed first attempt it waits 60 s, after the second 120
        ' s, and a third failure ends the loop without waiting.
        For attempt = 1 To 3
            token.ThrowIfCancellationRequested()

            Dim retryDelayMs As Integer = 0

            Try
                Await _client.Chatlists_JoinChatlistUpdates(chatlist, peers)
                Return
            Catch ex As RpcException When ex.Message.Contains("INVITE_SLUG_EMPTY")
                Throw New InvalidOperationException("Telegram이 초대 링크를 빈 문자열로 판단했습니다. 폴더 링크가 잘못 잘렸거나 초대 권한이 없는 링크일 수 있습니다.", ex)
            Catch ex As OperationCanceledException
                Throw
            Catch ex As Exception
                lastEx = ex

                ' Example: attempt 2 gives 60000 * 2 = 120000 ms.
                Dim backoffMs = 60000 * attempt
                LOG($"[JoinChatlistUpdates FAIL] 이름='{groupName}' Slug='{slug}' Attempt={attempt}/3 : {ex.Message}")

                If attempt < 3 Then
                    LOG($"[JoinChatlistUpdates RETRY] 이름='{groupName}' 재시도 대기 {backoffMs \ 1000}s")
                    ' The wait happens after End Try because Visual Basic does not allow Await
                    ' inside a Catch block.
                    retryDelayMs = backoffMs
                End If
            End Try

            If retryDelayMs > 0 Then
                Await Me.DelayCancelableAsync(retryDelayMs, token)
            End If
        Next

        ' The loop only reaches this point after three failures, so this holds the last error.
        If Not lastEx Is Nothing Then
            Throw lastEx
        End If
    End Function

    Private Async Function DelayCancelableAsync(ms As Integer, token As System.Threading.CancellationToken) As Task
        ' Zero or negative waits return at once; a cancelled token ends the wait with a
        ' cancellation exception.
        If ms <= 0 Then Return
        Await Task.Delay(ms, token)
    End Function

    Private Async Sub btnTelegramLogin_Click(sender As Object, e As EventArgs) Handles btnTelegramLogin.Click

        Try

            SaveUiToConfig()

            ' A forced interactive login skips the saved session even when its file is usable.
            Dim usableSavedSession = (Not _appConfig.ForceInteractiveLogin) AndAlso HasUsableSessionFile(Nothing)

            If usableSavedSession Then
                ' 세션 파일이 있을 때는 API 본문(ID/Hash)이 아니라 세션 파일 암호화용 API Hash만 필요합니다.
                If String.IsNullOrWhiteSpace(txtApiHash.Text) Then
                    MessageBox.Show("기존 세션으로 로그인하려면 API Hash를 입력하세요.", "Telegram 로그인", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
            Else
                ' 새 로그인: 계정/API 정보와 전화번호가 필요합니다.
                If String.IsNullOrWhiteSpace(txtApiId.Text) OrElse String.IsNullOrWhiteSpace(txtApiHash.Text) OrElse String.IsNullOrWhiteSpace(txtPhone.Text) Then
                    MessageBox.Show("새 Telegram 로그인은 API ID, API Hash, 전화번호를 모두 입력해야 합니다.", "Telegram 로그인", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If

                ' 새 수동 로그인일 때만 새 세션 파일명을 지정합니다.
                ' 이미 현재 세션을 선택/사용 중인 경우에는 새 파일을 만들지 않고 기존 파일로 로그인/복구합니다.
                If String.IsNullOrWhiteSpace(_appConfig.ActiveSessionPath) OrElse Not _appConfig.ForceInteractiveLogin Then
                    _appConfig.ActiveSessionPath = CreateFreshManualSessionPath()
                    _appConfig.SessionDisplayName = Path.GetFileName(_appConfig.ActiveSessionPath)
                End If

                SaveAppConfig()
            End If

            btnTelegramLogin.Enabled = False
            lblTelegramStatus.Text = "Telegram : 로그인 중..."
            LOG("[Telegram] 로그인/재연결 시작")

            ' Interactive login, with phone and code, is allowed only when there is no usable
            ' saved session.
            Dim loginOk = Await CreateOrReloginClientAsync(Not usableSavedSession)
            If Not loginOk Then
                lblTelegramStatus.Text = If(usableSavedSession, "Telegram : 세션 로그인 실패", "Telegram : 로그인 실패")
                Dim telegramError = _lastTelegramLoginError
                If String.IsNullOrWhiteSpace(telegramError) Then
                    telegramError = "알 수 없는 Telegram 로그인 오류"
                End If

                LOG($"[Telegram FAIL] {telegramError}")
                MessageBox.Show(telegramError, If(usableSavedSession, "세션 로그인 실패", "Telegram 로그인 실패"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            lblTelegramStatus.Text = "Telegram : 로그인 완료"
            ' Clearing the flag lets the next start use the saved session instead of asking for a
            ' new login.
            _appConfig.ForceInteractiveLogin = False
            _appConfig.ActiveSessionPath = GetActiveSessionPath()
            If String.IsNullOrWhiteSpace(_appConfig.SessionDisplayName) Then
                _appConfig.SessionDisplayName = Path.GetFileName(_appConfig.ActiveSessionPath)
            End If

            SaveUiToConfig()
            UpdateSessionStatusLabel()
            LOG("[Telegram] 로그인 완료")

            Await LoadDialogsAsync()
            ShowPage(Panel_Groups)


        Catch ex As Exception

            lblTelegramStatus.Text = "Telegram : 로그인 실패"
            MessageBox.Show("Telegram 로그인 실패: " & ex.Message)
            LOG("[Telegram FAIL] " & ex.Message)


        Finally

            ' This also runs after the early Exit Sub validation exits, so the button is never
            ' left disabled.
            btnTelegramLogin.Enabled = True

        End Try

    End Sub

    Private Async Function CreateOrReloginClientAsync(Optional allowInteractiveLogin As Boolean = True, Optional sessionPathOverride As String = Nothing) As Task(Of Boolean)
        _lastTelegramLoginError = ""
        Dim sessionPath = sessionPathOverride

        If String.IsNullOrWhiteSpace(sessionPath) Then
            sessionPath = GetActiveSessionPath()
        End If

        Try
            ' The path is made absolute so the case-insensitive comparison with the stored client
            ' path matches relative and absolute forms of the same file.
            sessionPath = Path.GetFullPath(sessionPath)

            ' A client bound to another session file cannot be reused.
            If Not _client Is Nothing AndAlso Not String.Equals(_clientSessionPath, sessionPath, StringComparison.OrdinalIgnoreCase) Then
                DisposeTelegramClient()
            End If

            If Not _client Is Nothing Then

                Try
                    Dim ok = Await LoginClientWithModeAsync(_client, allowInteractiveLogin, sessionPath)

                    If ok Then
                        Return True
                    Else
                        ' A failed client is disposed so the next attempt builds a fresh one.
                        DisposeTelegramClient()
                        Return False
                    End If

                Catch ex As Exception
                    _lastTelegramLoginError = BuildTelegramLoginError(ex, sessionPath)
                    DisposeTelegramClient()
                    Return False
                End Try

            End If

            Dim apiId = txtApiId.Text.Trim()
            Dim apiHash = txtApiHash.Text.Trim()
            Dim phone = txtPhone.Text.Trim()

            If String.IsNullOrWhiteSpace(apiHash) Then
                _lastTelegramLoginError = "API Hash가 비어 있습니다. 세션 파일은 생성 당시의 동일한 API Hash로만 열 수 있습니다."
                LOG("[Telegram FAIL] " & _lastTelegramLoginError)
                Return False
            End If

            _client = New WTelegram.Client(Function(what As String) As String
                                               Select Case what
                                                   Case "api_id" : Return apiId
                                                   Case "api_hash" : Return apiHash
                                                   Case "phone_number" : Return phone
                                                   Case "session_pathname" : Return sessionPath
                                                   Case Else : Return Nothing
                                               End Select
                                           End Function, Nothing)

            ' The path is recorded so a later call can tell whether this client can be reused.
            _clientSessionPath = sessionPath

            If Not allowInteractiveLogin Then
                LOG("[Telegram] 세션 파일 읽기 성공 / 저장 UserId: " & _client.UserId.ToString())
            End If

            Dim loggedIn = Await LoginClientWithModeAsync(_client, allowInteractiveLogin, sessionPath)

            If Not loggedIn Then
                DisposeTelegramClient()
                Return False
            End If

            Return True

        Catch ex As Exception
            _lastTelegramLoginError = BuildTelegramLoginError(ex, sessionPath)
            LOG("[Telegram FAIL] " & _lastTelegramLoginError)
            DisposeTelegramClient()
            Return False

        End Try

    End Function

    ' ==========================================
    ' Start, closing, settings and log
    ' ==========================================

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If File.Exists(ConfigPath) Then
            _appConfig = JsonConvert.DeserializeObject(Of AppConfig)(File.ReadAllText(ConfigPath))
            txtApiId.Text = _appConfig.ApiId
            txtApiHash.Text = _appConfig.ApiHash
            txtPhone.Text = _appConfig.Phone
            nudSendDelay.Value = _appConfig.SendDelaySeconds
            nudGroupDelay.Value = _appConfig.GroupDelaySeconds
            chkInfiniteLoop.Checked = _appConfig.InfiniteLoop
            nudRepeatCount.Value = _appConfig.RepeatCount
        End If

        If File.Exists(GroupsPath) Then
            _groups = JsonConvert.DeserializeObject(Of List(Of FolderGroupConfig))(File.ReadAllText(GroupsPath))
        End If

        UpdateSessionStatusLabel()
        RefreshGroupList()
        ShowPage(Panel_Home)
        LOG("[시작] " & PROGRAM_NAME)
    End Sub

    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        SaveUiToConfig()
        DisposeTelegramClient()
    End Sub

    Private Sub SaveUiToConfig()
        _appConfig.ApiId = txtApiId.Text.Trim()
        _appConfig.ApiHash = txtApiHash.Text.Trim()
        _appConfig.Phone = txtPhone.Text.Trim()
        _appConfig.SendDelaySeconds = CInt(nudSendDelay.Value)
        _appConfig.GroupDelaySeconds = CInt(nudGroupDelay.Value)
        _appConfig.InfiniteLoop = chkInfiniteLoop.Checked
        _appConfig.RepeatCount = CInt(nudRepeatCount.Value)
        SaveAppConfig()
    End Sub

    Private Sub SaveAppConfig()
        File.WriteAllText(ConfigPath, JsonConvert.SerializeObject(_appConfig, Formatting.Indented))
    End Sub

    Private Sub SaveGroups()
        File.WriteAllText(GroupsPath, JsonConvert.SerializeObject(_groups, Formatting.Indented))
    End Sub

    Private Sub LOG(message As String)
        LOG_LIST.Items.Add($"[{DateTime.Now:HH:mm:ss}] {message}")
        LOG_LIST.TopIndex = LOG_LIST.Items.Count - 1
    End Sub

    ' Moves the page to where Panel_Home stands, in front of the others, and checks its menu button.
    Private Sub ShowPage(page As Panel)
        page.Bounds = Panel_Home.Bounds
        page.BringToFront()
        If page Is Panel_Groups Then
            btnGroupsPage.Checked = True
        ElseIf page Is Panel_Setting Then
            btnSettingsPage.Checked = True
        Else
            btnHomePage.Checked = True
        End If
    End Sub

    Private Sub MenuButton_Click(sender As Object, e As EventArgs) Handles btnHomePage.Click, btnGroupsPage.Click, btnSettingsPage.Click
        If sender Is btnGroupsPage Then
            ShowPage(Panel_Groups)
        ElseIf sender Is btnSettingsPage Then
            ShowPage(Panel_Setting)
        Else
            ShowPage(Panel_Home)
        End If
    End Sub

    ' ==========================================
    ' Session files
    ' ==========================================

    Private Function GetActiveSessionPath() As String
        If String.IsNullOrWhiteSpace(_appConfig.ActiveSessionPath) Then Return ""
        Return Path.GetFullPath(_appConfig.ActiveSessionPath)
    End Function

    ' With Nothing, checks the active session file.
    Private Function HasUsableSessionFile(sessionPath As String) As Boolean
        If String.IsNullOrWhiteSpace(sessionPath) Then sessionPath = GetActiveSessionPath()
        Return sessionPath <> "" AndAlso File.Exists(sessionPath) AndAlso New FileInfo(sessionPath).Length > 0
    End Function

    Private Function CreateFreshManualSessionPath() As String
        Directory.CreateDirectory(SessionsFolder)
        Return Path.Combine(SessionsFolder, "session_" & DateTime.Now.ToString("yyyyMMdd_HHmmss_fff") & ".session")
    End Function

    Private Sub UpdateSessionStatusLabel()
        If HasUsableSessionFile(Nothing) Then
            Dim name = If(String.IsNullOrWhiteSpace(_appConfig.SessionDisplayName), Path.GetFileName(GetActiveSessionPath()), _appConfig.SessionDisplayName)
            lblSessionStatus.Text = "세션 : " & name
        Else
            lblSessionStatus.Text = "세션 : 없음 - 새 로그인 시 자동 생성"
        End If
    End Sub

    Private Sub DisposeTelegramClient()
        If _client IsNot Nothing Then _client.Dispose()
        _client = Nothing
        _clientSessionPath = ""
    End Sub

    Private Function BuildTelegramLoginError(ex As Exception, sessionPath As String) As String
        Dim cause = ex.GetBaseException()
        Dim text = cause.Message
        Dim reason As String
        If text.IndexOf("api_hash", StringComparison.OrdinalIgnoreCase) >= 0 Then
            reason = "세션 파일을 열 수 없습니다. 세션을 만들 때 사용한 API Hash와 다른 API Hash입니다."
        ElseIf text.Contains("PHONE_NUMBER") Then
            reason = "전화번호가 잘못되었거나 Telegram에 가입되지 않은 번호입니다."
        ElseIf text.Contains("AUTH_KEY") OrElse text.Contains("SESSION_REVOKED") Then
            reason = "세션이 더 이상 로그인 상태가 아닙니다. 새로 로그인하세요."
        ElseIf TypeOf cause Is SocketException Then
            reason = "Telegram 서버에 연결하지 못했습니다. 네트워크 상태를 확인하세요."
        Else
            reason = "Telegram 로그인 오류: " & text
        End If
        Return reason & " [세션: " & Path.GetFileName(sessionPath) & "]"
    End Function

    ' Takes the first .session entry of the ZIP into the sessions folder. Returns "" after telling the
    ' user when the ZIP holds none.
    Private Function ExtractSessionFromZip(zipPath As String, ByRef displayName As String) As String
        Using archive = ZipFile.OpenRead(zipPath)
            Dim entry = archive.Entries.FirstOrDefault(Function(en) en.Name.EndsWith(".session", StringComparison.OrdinalIgnoreCase))
            If entry Is Nothing Then
                MessageBox.Show("ZIP 파일 안에 .session 파일이 없습니다.", "세션 불러오기", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return ""
            End If

            Directory.CreateDirectory(SessionsFolder)
            Dim target = Path.Combine(SessionsFolder, Path.GetFileNameWithoutExtension(entry.Name) & "_" & DateTime.Now.ToString("yyyyMMdd_HHmmss_fff") & ".session")
            entry.ExtractToFile(target, True)
            displayName = Path.GetFileName(zipPath) & " / " & entry.Name
            Return target
        End Using
    End Function

    Private Sub ValidateSessionSourceFile(sessionPath As String)
        If Not File.Exists(sessionPath) Then Throw New FileNotFoundException("세션 파일을 찾을 수 없습니다.", sessionPath)
        If New FileInfo(sessionPath).Length = 0 Then Throw New InvalidDataException("세션 파일이 비어 있습니다.")
    End Sub

    ' ==========================================
    ' Chats and messages
    ' ==========================================

    Private Shared Function GetId(obj As Object) As Long
        Return CLng(obj.GetType().GetField("id").GetValue(obj))
    End Function

    Private Shared Function GetAccessHash(obj As Object) As Long
        Return CLng(obj.GetType().GetField("access_hash").GetValue(obj))
    End Function

    Private Shared Function GetTLMessageId(msg As Object) As Integer
        Return CInt(GetId(msg))
    End Function

    ' The string field or property of that name, "" when there is none or it is empty.
    Private Shared Function SafeStringMember(obj As Object, name As String) As String
        If obj Is Nothing Then Return ""
        Dim field = obj.GetType().GetField(name)
        If field IsNot Nothing Then Return If(TryCast(field.GetValue(obj), String), "")
        Dim prop = obj.GetType().GetProperty(name)
        If prop IsNot Nothing Then Return If(TryCast(prop.GetValue(obj), String), "")
        Return ""
    End Function

    Private Shared Function Trunc(text As String, maxLength As Integer) As String
        If text.Length <= maxLength Then Return text
        Return text.Substring(0, maxLength) & "..."
    End Function

    ' "user:ID", "chat:ID" or "channel:ID"; "" for Nothing.
    Private Shared Function PeerKey(peer As InputPeer) As String
        If TypeOf peer Is InputPeerUser Then Return "user:" & DirectCast(peer, InputPeerUser).user_id
        If TypeOf peer Is InputPeerChat Then Return "chat:" & DirectCast(peer, InputPeerChat).chat_id
        If TypeOf peer Is InputPeerChannel Then Return "channel:" & DirectCast(peer, InputPeerChannel).channel_id
        Return ""
    End Function

    Private Shared Function BuildPeerFromDto(dto As PeerDto) As InputPeer
        If dto Is Nothing Then Return Nothing
        Select Case dto.Kind
            Case "user" : Return New InputPeerUser(dto.Id, dto.AccessHash)
            Case "chat" : Return New InputPeerChat(dto.Id)
            Case "channel" : Return New InputPeerChannel(dto.Id, dto.AccessHash)
        End Select
        Return Nothing
    End Function

    ' ==========================================
    ' Folder groups
    ' ==========================================

    ' The slug of a https://t.me/addlist/<slug> link, "" for anything else.
    Private Shared Function ExtractFolderSlug(link As String) As String
        Dim m = Regex.Match(If(link, "").Trim(), "^(?:https?://)?t\.me/addlist/([A-Za-z0-9_-]+)/?$", RegexOptions.IgnoreCase)
        Return If(m.Success, m.Groups(1).Value, "")
    End Function

    ' Rebuilds lvGroups from _groups, keeping the selected group selected.
    Private Sub RefreshGroupList()
        Dim selected = SelectedGroup()
        _refreshingGroups = True
        Try
            lvGroups.BeginUpdate()
            lvGroups.Items.Clear()
            For i = 0 To _groups.Count - 1
                Dim g = _groups(i)
                Dim item = lvGroups.Items.Add(New ListViewItem({(i + 1).ToString(), g.Name, g.LastRoomCount.ToString(), If(g.LeaveOnFailure, "예", "아니오"), g.LastStatus, g.InviteLink}) With {.Checked = g.Enabled, .Tag = g})
                item.Selected = g Is selected
            Next
        Finally
            lvGroups.EndUpdate()
            _refreshingGroups = False
        End Try
    End Sub

    Private Sub ClearGroupEditor()
        txtGroupName.Clear()
        txtFolderLink.Clear()
        chkLeaveOnFailure.Checked = True
    End Sub

    Private Function SelectedGroup() As FolderGroupConfig
        If lvGroups.SelectedItems.Count = 0 Then Return Nothing
        Return TryCast(lvGroups.SelectedItems(0).Tag, FolderGroupConfig)
    End Function

    Private Async Function CheckChatlistInviteWithRetryAsync(slug As String, label As String, token As CancellationToken) As Task(Of Chatlists_ChatlistInviteBase)
        Dim lastEx As Exception = Nothing

        ' The same back-off as JoinChatlistUpdatesWithRetryAsync: three attempts, 60 s and 120 s
        ' apart.
        For attempt = 1 To 3
            token.ThrowIfCancellationRequested()

            Dim retryDelayMs As Integer = 0

            Try
                Return Await _client.Chatlists_CheckChatlistInvite(slug)
            Catch ex As RpcException When ex.Message.StartsWith("INVITE_SLUG")
                ' An unknown or expired link stays so on every attempt.
                Throw New InvalidOperationException("폴더 링크가 만료되었거나 존재하지 않습니다: " & ex.Message, ex)
            Catch ex As Exception
                lastEx = ex

                Dim backoffMs = 60000 * attempt
                LOG($"[CheckChatlistInvite FAIL] {label} Slug='{slug}' Attempt={attempt}/3 : {ex.Message}")

                If attempt < 3 Then
                    LOG($"[CheckChatlistInvite RETRY] {label} 재시도 대기 {backoffMs \ 1000}s")
                    retryDelayMs = backoffMs
                End If
            End Try

            If retryDelayMs > 0 Then
                Await Me.DelayCancelableAsync(retryDelayMs, token)
            End If
        Next

        Throw lastEx
    End Function

    ' Every room of the checked folder, joined or not, as an InputPeer with its title.
    Private Function BuildAllPeerItems(invite As Chatlists_ChatlistInviteBase) As List(Of ChatItem)
        Dim peers As IEnumerable(Of Peer)
        If TypeOf invite Is Chatlists_ChatlistInviteAlready Then
            Dim joined = DirectCast(invite, Chatlists_ChatlistInviteAlready)
            peers = joined.already_peers.Concat(joined.missing_peers)
        Else
            peers = DirectCast(invite, Chatlists_ChatlistInvite).peers
        End If

        Dim items As New List(Of ChatItem)()
        For Each peer In peers
            If TypeOf peer Is PeerChannel Then
                Dim ch = TryCast(invite.chats(DirectCast(peer, PeerChannel).channel_id), TL.Channel)
                If ch IsNot Nothing Then items.Add(New ChatItem With {.Text = SafeStringMember(ch, "title"), .Peer = New InputPeerChannel(GetId(ch), GetAccessHash(ch))})
            ElseIf TypeOf peer Is PeerChat Then
                Dim ch = TryCast(invite.chats(DirectCast(peer, PeerChat).chat_id), TL.Chat)
                If ch IsNot Nothing Then items.Add(New ChatItem With {.Text = SafeStringMember(ch, "title"), .Peer = New InputPeerChat(GetId(ch))})
            End If
        Next
        Return items
    End Function

    ' ==========================================
    ' Folder group list: delete, reorder, check, select
    ' ==========================================

    Private Sub btnDeleteGroup_Click(sender As Object, e As EventArgs) Handles btnDeleteGroup.Click
        Dim grp = SelectedGroup()
        If grp Is Nothing Then
            MessageBox.Show("삭제할 폴더 그룹을 선택하세요.")
            Exit Sub
        End If

        _groups.Remove(grp)
        SaveGroups()
        RefreshGroupList()
        LOG($"[폴더 삭제] {grp.Name}")
    End Sub

    ' Moves the selected group one place up or down; nothing happens at either end.
    Private Sub MoveGroup_Click(sender As Object, e As EventArgs) Handles btnMoveUp.Click, btnMoveDown.Click
        Dim grp = SelectedGroup()
        If grp Is Nothing Then Exit Sub

        Dim index = _groups.IndexOf(grp)
        Dim target = index + If(sender Is btnMoveUp, -1, 1)
        If target < 0 OrElse target >= _groups.Count Then Exit Sub

        _groups.RemoveAt(index)
        _groups.Insert(target, grp)
        SaveGroups()
        RefreshGroupList()
    End Sub

    Private Sub lvGroups_ItemChecked(sender As Object, e As ItemCheckedEventArgs) Handles lvGroups.ItemChecked
        If _refreshingGroups Then Exit Sub
        Dim grp = TryCast(e.Item.Tag, FolderGroupConfig)
        If grp Is Nothing Then Exit Sub

        grp.Enabled = e.Item.Checked
        SaveGroups()
    End Sub

    ' Puts the selected group into the editor for 수정.
    Private Sub lvGroups_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvGroups.SelectedIndexChanged
        If _refreshingGroups Then Exit Sub
        Dim grp = SelectedGroup()
        If grp Is Nothing Then Exit Sub

        txtGroupName.Text = grp.Name
        txtFolderLink.Text = grp.InviteLink
        chkLeaveOnFailure.Checked = grp.LeaveOnFailure
    End Sub

    ' ==========================================
    ' Session disconnect, my.telegram.org, chosen source
    ' ==========================================

    Private Sub btnClearSession_Click(sender As Object, e As EventArgs) Handles btnClearSession.Click
        If _isWorking Then
            MessageBox.Show("작업 중에는 세션 연결을 해제할 수 없습니다. 작업을 먼저 중지하세요.", "세션 연결 해제", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        DisposeTelegramClient()
        ' The session file stays on disk; only the program forgets it.
        _appConfig.ActiveSessionPath = ""
        _appConfig.SessionDisplayName = ""
        _appConfig.ForceInteractiveLogin = True
        SaveAppConfig()

        lblTelegramStatus.Text = "Telegram : 미로그인"
        UpdateSessionStatusLabel()
        LOG("[Telegram] 세션 연결 해제")
    End Sub

    Private Sub btnTelegramApi_Click(sender As Object, e As EventArgs) Handles btnTelegramApi.Click
        Try
            Process.Start("https://my.telegram.org")
        Catch ex As Exception
            MessageBox.Show("브라우저를 열지 못했습니다. https://my.telegram.org 에 직접 접속하세요." & vbCrLf & ex.Message, "my.telegram.org", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ' The chosen chat and message are saved, so that the next LoadDialogsAsync chooses them again.
    Private Sub cboSourceMessage_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSourceMessage.SelectedIndexChanged
        If _loadingDialogs Then Exit Sub
        Dim chat = TryCast(cboSourceChat.SelectedItem, ChatItem)
        Dim message = TryCast(cboSourceMessage.SelectedItem, SavedItem)
        If chat Is Nothing OrElse message Is Nothing Then Exit Sub

        Dim key = PeerKey(chat.Peer).Split(":"c)
        Dim hashField = chat.Peer.GetType().GetField("access_hash")
        _appConfig.SourcePeer = New PeerDto With {
            .Kind = key(0),
            .Id = CLng(key(1)),
            .AccessHash = If(hashField Is Nothing, 0L, CLng(hashField.GetValue(chat.Peer)))
        }
        _appConfig.SourceMessageId = message.MsgId
        SaveAppConfig()
    End Sub

    ' ==========================================
    ' The run: join each folder, mute, forward, leave
    ' ==========================================

    ' Starts a run when idle; while a run works, the same button stops it.
    Private Async Sub btnStart_Click(sender As Object, e As EventArgs) Handles btnStart.Click
        If _isWorking Then
            _runCts.Cancel()
            Return
        End If

        If _client Is Nothing Then
            MessageBox.Show("먼저 Telegram 로그인을 하세요.")
            ShowPage(Panel_Setting)
            Return
        End If

        Dim sourceChat = TryCast(cboSourceChat.SelectedItem, ChatItem)
        Dim sourceMessage = TryCast(cboSourceMessage.SelectedItem, SavedItem)
        If sourceChat Is Nothing OrElse sourceMessage Is Nothing Then
            MessageBox.Show("발송 설정에서 원본 채팅방과 전달할 메시지를 선택하세요.")
            Return
        End If

        Dim runGroups = _groups.Where(Function(g) g.Enabled).ToList()
        If runGroups.Count = 0 Then
            MessageBox.Show("사용할 폴더 그룹을 하나 이상 체크하세요.")
            Return
        End If

        SaveUiToConfig()
        _isWorking = True
        _runCts = New CancellationTokenSource()
        Dim token = _runCts.Token
        btnStart.Text = "작업중지"

        Try
            Dim round = 0
            Do While chkInfiniteLoop.Checked OrElse round < nudRepeatCount.Value
                round += 1
                LOG($"[작업] {round}회차 시작 : 폴더 그룹 {runGroups.Count}개")
                For i = 0 To runGroups.Count - 1
                    If round > 1 OrElse i > 0 Then Await DelayCancelableAsync(CInt(nudGroupDelay.Value) * 1000, token)
                    Await RunFolderGroupAsync(runGroups(i), sourceChat.Peer, sourceMessage.MsgId, token)
                Next
            Loop
            LOG($"[작업] 종료 : {round}회차 완료")
        Catch ex As OperationCanceledException
            LOG("[작업] 중지됨")
        Finally
            _isWorking = False
            _runCts.Dispose()
            _runCts = Nothing
            btnStart.Text = "작업시작"
        End Try
    End Sub

    ' One folder group of a round. An error ends only this group; a cancellation ends the run.
    Private Async Function RunFolderGroupAsync(group As FolderGroupConfig, sourcePeer As InputPeer, sourceMsgId As Integer, token As CancellationToken) As Task
        Dim slug = ExtractFolderSlug(group.InviteLink)
        group.LastStatus = "진행 중"
        RefreshGroupList()
        LOG($"[폴더] {group.Name} 시작")

        Try
            Dim invite = Await CheckChatlistInviteWithRetryAsync(slug, group.Name, token)
            Dim rooms = BuildAllPeerItems(invite)
            Dim peers = rooms.Select(Function(r) r.Peer).ToArray()
            group.LastRoomCount = rooms.Count

            Dim joined = TryCast(invite, Chatlists_ChatlistInviteAlready)
            If joined Is Nothing Then
                Await _client.Chatlists_JoinChatlistInvite(slug, peers)
                joined = DirectCast(Await CheckChatlistInviteWithRetryAsync(slug, group.Name, token), Chatlists_ChatlistInviteAlready)
                LOG($"[폴더 입장] {group.Name} : {rooms.Count}개 방")
            ElseIf joined.missing_peers.Length > 0 Then
                Dim missingKeys = joined.missing_peers.Select(Function(p) If(TypeOf p Is PeerChannel, "channel:" & DirectCast(p, PeerChannel).channel_id, "chat:" & DirectCast(p, PeerChat).chat_id)).ToList()
                Dim missing = peers.Where(Function(p) missingKeys.Contains(PeerKey(p))).ToArray()
                Await JoinChatlistUpdatesWithRetryAsync(New InputChatlistDialogFilter With {.filter_id = joined.filter_id}, missing, group.Name, slug, token)
                LOG($"[폴더 입장] {group.Name} : 빠진 방 {missing.Length}개 입장")
            Else
                LOG($"[폴더 입장] {group.Name} : 이미 입장한 폴더")
            End If
            Dim folder = New InputChatlistDialogFilter With {.filter_id = joined.filter_id}

            For Each room In rooms
                Await _client.Account_UpdateNotifySettings(New InputNotifyPeer With {.peer = room.Peer}, New InputPeerNotifySettings With {.mute_until = Integer.MaxValue})
            Next
            LOG($"[알림 끄기] {group.Name} : {rooms.Count}개 방")

            Dim failed = 0
            For i = 0 To rooms.Count - 1
                If i > 0 Then Await DelayCancelableAsync(CInt(nudSendDelay.Value) * 1000, token)
                Try
                    Dim randomId = BitConverter.ToInt64(Guid.NewGuid().ToByteArray(), 0)
                    Await _client.Messages_ForwardMessages(sourcePeer, {sourceMsgId}, {randomId}, rooms(i).Peer)
                    LOG($"[발송 성공] {group.Name} / {rooms(i).Text}")
                Catch ex As RpcException
                    failed += 1
                    LOG($"[발송 실패] {group.Name} / {rooms(i).Text} : {ex.Message}")
                End Try
            Next

            Dim counts = $"성공 {rooms.Count - failed} / 실패 {failed}"
            If failed = 0 OrElse group.LeaveOnFailure Then
                Await _client.Chatlists_LeaveChatlist(folder, peers)
                group.LastStatus = $"완료 ({counts})"
                LOG($"[폴더 나가기] {group.Name} : 폴더 제거 + 방 {rooms.Count}개 나가기")
            Else
                group.LastStatus = $"실패 방 유지 ({counts})"
                LOG($"[폴더 유지] {group.Name} : 실패 방이 있어 폴더를 유지합니다")
            End If
        Catch ex As OperationCanceledException
            group.LastStatus = "중지됨"
            Throw
        Catch ex As Exception
            group.LastStatus = "오류"
            LOG($"[폴더 FAIL] {group.Name} : {ex.Message}")
        Finally
            SaveGroups()
            RefreshGroupList()
        End Try
    End Function

End Class
