Imports System.IO
Imports WTelegram

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when the client ends with a nonzero UserId and a confirmed user. Every
    ''' False result stores its reason in _lastTelegramLoginError instead of raising, so callers
    ''' read that field after a False. When allowInteractiveLogin is False, only the stored session
    ''' is reused and no login is started. Otherwise LoginUserIfNeeded is asked to log in.
    ''' </summary>
    Private Async Function LoginClientWithModeAsync(client As Client, allowInteractiveLogin As Boolean, sessionPath As String) As Task(Of Boolean)
        ' A missing client fails at once with a stored reason, before any network call.
        If client Is Nothing Then
            _lastTelegramLoginError = "Telegram Client가 생성되지 않았습니다."
            Return False
        End If

        Try
            If allowInteractiveLogin = False Then
                ' A session with no UserId cannot be reused on this path, so it fails before
                ' connecting. The session file name is added to the message so the user can tell
                ' which file was rejected.
                If client.UserId = 0 Then
                    _lastTelegramLoginError =
                        "선택한 세션에 로그인된 Telegram 사용자 정보(UserId)가 없습니다. 새 인증이 완료된 세션 파일을 선택하세요. [세션: " & Path.GetFileName(sessionPath) & "]"
                    Return False
                End If

                ' Each network step races its task against a separate 45-second Task.Delay.
                ' Task.WhenAny returns whichever finishes first, and comparing that with the delay
                ' task is how a timeout is detected. The other task is left running.
                Dim connectTask As Task = client.ConnectAsync(True)
                Dim connectTimeoutTask As Task = Task.Delay(TimeSpan.FromSeconds(45))
                Dim connectFinished As Task = Await Task.WhenAny(connectTask, connectTimeoutTask)

                If connectFinished Is connectTimeoutTask Then
                    _lastTelegramLoginError =
                        "기존 세션으로 Telegram 서버 연결이 45초 안에 완료되지 않았습니다. [세션: " & Path.GetFileName(sessionPath) & "]"
                    Return False
                End If

                ' The connect task has already finished at this point. Awaiting it rethrows any
                ' connection exception, and the Catch turns that into a message.
                Await connectTask

                ' Requesting InputUserSelf makes the server confirm that the session is still
                ' authorized. One entry is expected back for the one input user.
                Dim verifyTask As Task(Of TL.UserBase()) = client.Users_GetUsers(New TL.InputUserBase() {New TL.InputUserSelf()})
                Dim verifyTimeoutTask As Task = Task.Delay(TimeSpan.FromSeconds(45))
                Dim verifyFinished As Task = Await Task.WhenAny(verifyTask, verifyTimeoutTask)

                If verifyFinished Is verifyTimeoutTask Then
                    _lastTelegramLoginError =
                        "세션 연결 후 Telegram 인증 확인이 45초 안에 완료되지 않았습니다. [세션: " & Path.GetFileName(sessionPath) & "]"
                    Return False
                End If

                Dim currentUsers As TL.UserBase() = Await verifyTask

                ' Success needs both a nonzero client UserId and a non-null first returned user.
                ' An empty or null array falls through to the failure message.
                If client.UserId <> 0 AndAlso currentUsers IsNot Nothing AndAlso currentUsers.Length > 0 AndAlso currentUsers(0) IsNot Nothing Then
                    Return True
                End If

                _lastTelegramLoginError =
                    "세션 연결은 되었지만 로그인 사용자 정보를 확인하지 못했습니다. [세션: " & Path.GetFileName(sessionPath) & "]"
                Return False
            End If

            ' The same 45-second race is applied to the library login call.
            Dim loginTask As Task(Of TL.User) = client.LoginUserIfNeeded(Nothing, True)
            Dim timeoutTask As Task = Task.Delay(TimeSpan.FromSeconds(45))
            Dim firstFinished As Task = Await Task.WhenAny(loginTask, timeoutTask)

            If firstFinished Is timeoutTask Then
                _lastTelegramLoginError =
                    "Telegram 로그인 응답이 45초 안에 오지 않았습니다. 네트워크 상태를 확인한 뒤 다시 시도하세요. [세션: " & Path.GetFileName(sessionPath) & "]"

                ' Only this timeout is logged here; the other failure reasons are left for the
                ' caller to show.
                LOG("[Telegram FAIL] " & _lastTelegramLoginError)
                Return False
            End If

            Dim loginUser As TL.User = Await loginTask
            ' A finished login can still fail if it returned no user or left UserId at zero.
            If loginUser Is Nothing OrElse client.UserId = 0 Then
                _lastTelegramLoginError = "Telegram 로그인 결과에서 사용자 정보를 확인하지 못했습니다."
                Return False
            End If

            Return True

        Catch ex As Exception
            ' Any exception from the steps above becomes a message that includes the session path.
            _lastTelegramLoginError = BuildTelegramLoginError(ex, sessionPath)
            Return False
        End Try
    End Function

    ' ==========================================
    ' Telegram : 기존 세션 .session/.session.zip 불러오기 + 확인
    ' ==========================================

    Private Async Sub btnImportSession_Click(sender As Object, e As EventArgs) Handles btnImportSession.Click
        ' The session cannot change while a job runs. The user is warned and nothing is touched.
        If _isWorking Then
            MessageBox.Show("작업 중에는 세션을 변경할 수 없습니다. 작업을 먼저 중지하세요.", "세션 불러오기", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        Using ofd As New OpenFileDialog()
            ofd.Title = "기존 WTelegram 세션 파일 또는 ZIP 선택"
            ofd.Filter = "Telegram 세션/ZIP (*.session;*.zip)|*.session;*.zip|세션 파일 (*.session)|*.session|ZIP 압축파일 (*.zip)|*.zip|모든 파일 (*.*)|*.*"
            ofd.CheckFileExists = True
            ofd.Multiselect = False

            If ofd.ShowDialog(Me) <> DialogResult.OK Then
                Return
            End If

            Dim selectedSourcePath As String = ofd.FileName
            Dim selectedDisplayName As String = ""
            Dim selectedSessionPath As String = ""
            Dim usesZipArchive As Boolean = False
            ' The current session settings are captured so that both failure paths can restore
            ' them exactly.
            Dim previousSessionPath As String = _appConfig.ActiveSessionPath
            Dim previousDisplayName As String = _appConfig.SessionDisplayName
            Dim previousForceInteractiveLogin As Boolean = _appConfig.ForceInteractiveLogin

            Try
                btnImportSession.Enabled = False
                btnTelegramLogin.Enabled = False

                ' UI values are written to the config before the current client is disposed, and
                ' that happens before any new session is read.
                SaveUiToConfig()
                DisposeTelegramClient()

                If String.Equals(Path.GetExtension(selectedSourcePath), ".zip", StringComparison.OrdinalIgnoreCase) Then
                    ' A ZIP is extracted to a session path. A blank result means extraction
                    ' failed.
                    selectedSessionPath = ExtractSessionFromZip(selectedSourcePath, selectedDisplayName)
                    usesZipArchive = True

                    ' Leaving here runs the Finally and re-enables the buttons. The config has not
                    ' been changed yet, so nothing needs restoring, but the old client is gone.
                    If String.IsNullOrWhiteSpace(selectedSessionPath) Then
                        lblTelegramStatus.Text = "Telegram : 세션 불러오기 실패"
                        Return
                    End If
                Else
                    ' A plain file is validated first. Its absolute path and file name then become
                    ' the stored session path and display name.
                    ValidateSessionSourceFile(selectedSourcePath)
                    selectedSessionPath = Path.GetFullPath(selectedSourcePath)
                    selectedDisplayName = Path.GetFileName(selectedSessionPath)
                End If

                ' The new session is saved with ForceInteractiveLogin off before it is verified.
                ' Any later failure must therefore roll back all three values.
                _appConfig.ActiveSessionPath = selectedSessionPath
                _appConfig.SessionDisplayName = selectedDisplayName
                _appConfig.ForceInteractiveLogin = False
                SaveAppConfig()
                UpdateSessionStatusLabel()

                LOG("[Telegram] 세션 선택: " & selectedDisplayName)
                LOG("[Telegram] 세션 경로: " & selectedSessionPath)

                ' With no API hash, the session stays selected but no login is tried. The user has
                ' to enter the hash and log in manually.
                If String.IsNullOrWhiteSpace(txtApiHash.Text) Then
                    lblTelegramStatus.Text = "Telegram : 세션 불러옴"
                    MessageBox.Show(
                        "세션 파일을 선택했습니다." & vbCrLf &
                        "이 세션을 생성할 때 사용한 API Hash를 입력한 뒤 'Telegram 로그인 / 재연결'을 누르세요.",
                        "세션 불러오기",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Information
                    )
                    Return
                End If

                lblTelegramStatus.Text = "Telegram : 세션 확인 중..."
                ' A False result carries its reason in _lastTelegramLoginError, which is read in
                ' the failure branch.
                Dim loginOK As Boolean = Await CreateOrReloginClientAsync(False, selectedSessionPath)

                If loginOK Then
                    lblTelegramStatus.Text = "Telegram : 기존 세션 로그인 완료"
                    LOG("[Telegram] 인증번호 입력 없이 기존 세션 로그인 완료")
                    ' After success, the current UI state is saved again and the dialog list is
                    ' loaded before the groups page is shown.
                    SaveUiToConfig()
                    UpdateSessionStatusLabel()

                    Await LoadDialogsAsync()
                    ShowPage(Panel_Groups)
                Else
                    ' On failure, the half-created client is dropped and the previous session
                    ' settings are restored and saved. The app then points back at the session it
                    ' used before.
                    DisposeTelegramClient()
                    _appConfig.ActiveSessionPath = previousSessionPath
                    _appConfig.SessionDisplayName = previousDisplayName
                    _appConfig.ForceInteractiveLogin = previousForceInteractiveLogin
                    SaveAppConfig()
                    UpdateSessionStatusLabel()

                    ' Only a session extracted from a ZIP is deleted. A directly chosen .session
                    ' file is left in place, and errors while deleting are ignored.
                    If usesZipArchive Then
                        Try
                            If File.Exists(selectedSessionPath) Then File.Delete(selectedSessionPath)
                        Catch
                        End Try
                    End If

                    lblTelegramStatus.Text = "Telegram : 세션 로그인 실패"

                    Dim failReason As String = _lastTelegramLoginError
                    ' A blank reason is replaced with a generic text so the message box never
                    ' shows an empty line.
                    If String.IsNullOrWhiteSpace(failReason) Then failReason = "알 수 없는 오류"

                    ' 여기서 명시적으로 실패를 알린다
                    MessageBox.Show(
                        "선택한 세션으로 로그인하지 못했습니다." & vbCrLf & vbCrLf &
                        failReason & vbCrLf & vbCrLf &
                        "같은 프로그램에서 만든 세션이라도, 생성 당시와 동일한 API Hash여야 합니다.",
                        "세션 로그인 실패",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Warning
                    )
                End If

            Catch ex As Exception
                ' Any exception gets the same rollback as a failed login. The path check covers
                ' exceptions thrown before a session path was chosen.
                DisposeTelegramClient()
                _appConfig.ActiveSessionPath = previousSessionPath
                _appConfig.SessionDisplayName = previousDisplayName
                _appConfig.ForceInteractiveLogin = previousForceInteractiveLogin
                SaveAppConfig()
                UpdateSessionStatusLabel()

                If usesZipArchive AndAlso Not String.IsNullOrWhiteSpace(selectedSessionPath) Then
                    Try
                        If File.Exists(selectedSessionPath) Then File.Delete(selectedSessionPath)
                    Catch
                    End Try
                End If

                lblTelegramStatus.Text = "Telegram : 세션 불러오기 실패"
                ' The exception type and message are logged, and the message is also shown to the
                ' user.
                LOG("[Telegram FAIL] 세션 불러오기: " & ex.GetType().Name & " / " & ex.Message)

                MessageBox.Show(
                    "세션 파일을 불러오지 못했습니다: " & ex.Message,
                    "세션 불러오기",
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Error
                )

            Finally
                ' The Finally block runs on every exit, including the early Returns, so both
                ' buttons are always enabled again.
                btnImportSession.Enabled = True
                btnTelegramLogin.Enabled = True
                UpdateSessionStatusLabel()
            End Try
        End Using
    End Sub

    ' ==========================================
    ' Telegram : [폴더 → 그룹] / Refresh
    ' ==========================================
    Private Async Sub btnRefreshDialogs_Click(sender As Object, e As EventArgs) Handles btnRefreshDialogs.Click
        ' Refreshing needs a live client, so without one the user is sent to the settings page.
        If _client Is Nothing Then
            MessageBox.Show("먼저 Telegram 로그인을 하세요.")
            ShowPage(Panel_Setting)
            Return
        End If

        Await LoadDialogsAsync()
    End Sub

End Class
