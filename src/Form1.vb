Imports System.IO
Imports TL

Partial Public Class Form1
    Inherits Form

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


End Class
