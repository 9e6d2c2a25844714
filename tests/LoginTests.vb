Imports System.IO
Imports System.IO.Compression
Imports Xunit

' Start, pages, Telegram login and sessions.
Public Class LoginTests

    ''' <summary>
    ''' Every page panel sits at Panel_Home's location, so the only sign of which page shows is
    ''' z-order. Child index 0 means front-most.
    ''' </summary>
    <Fact>
    Public Sub StartsOnHomeWithItsLogAndTheMenuSwitchesPages()
        Using ui As New FormDriver()
            Assert.True(ui.Form.btnHomePage.Checked)
            Assert.Equal(0, ui.Form.Controls.GetChildIndex(ui.Form.Panel_Home))
            ' The first log entry is expected to name the program.
            Assert.Contains("Telegram Folder Relay Pro", ui.Form.LOG_LIST.Items(0).ToString())

            ui.Form.btnGroupsPage.PerformClick()
            Assert.Equal(ui.Form.Panel_Home.Location, ui.Form.Panel_Groups.Location)
            Assert.Equal(0, ui.Form.Controls.GetChildIndex(ui.Form.Panel_Groups))

            ui.Form.btnSettingsPage.PerformClick()
            Assert.Equal(ui.Form.Panel_Home.Location, ui.Form.Panel_Setting.Location)
            Assert.Equal(0, ui.Form.Controls.GetChildIndex(ui.Form.Panel_Setting))
            Assert.True(ui.Form.btnSettingsPage.Checked)

            ui.Form.btnHomePage.PerformClick()
            Assert.Equal(0, ui.Form.Controls.GetChildIndex(ui.Form.Panel_Home))
        End Using
    End Sub

    <Fact>
    Public Sub NewLoginMakesASessionAndFillsTheSourceLists()
        Using ui As New FormDriver()
            ui.Login()

            Assert.Equal("Telegram : 로그인 완료", ui.Form.lblTelegramStatus.Text)
            ' Exactly one session file is kept, and the session label names it.
            Assert.Single(ui.SessionFiles())
            Assert.Equal("세션 : " & Path.GetFileName(ui.SessionFiles()(0)), ui.Form.lblSessionStatus.Text)
            ' The default source is the entry for channel 3001. RunTests shows "channel:3001"
            ' first in the account's dialogs, and moving another key ahead of it changes the
            ' default.
            Assert.Equal("[채널/그룹] 공지 채널 (ID:3001)", ui.Form.cboSourceChat.Text)
            Assert.Equal({"[미디어] 신규 회원 모집 중입니다. 문의는 DM 주세요.", "[미디어] 미디어", "[텍스트] [공지] 이번 주 할인 이벤트 안내: 전 상품 20% 할인"},
                         ui.Form.cboSourceMessage.Items.Cast(Of Object)().Select(Function(i) i.ToString()))
            ' Five items, one per dialog of the account, which RunTests lists as five keys.
            Assert.Equal(5, ui.Form.cboSourceChat.Items.Count)
            ' A successful login is expected to bring the groups page to the front.
            Assert.Equal(0, ui.Form.Controls.GetChildIndex(ui.Form.Panel_Groups))
        End Using
    End Sub

    <Fact>
    Public Sub NewLoginWithAnEmptyFieldOrAnUnknownPhoneFails()
        Using ui As New FormDriver()
            ' An empty phone is refused before any server call: one dialog and no session file.
            ui.Login(phoneText:="")
            Assert.Equal({"Telegram 로그인 | 새 Telegram 로그인은 API ID, API Hash, 전화번호를 모두 입력해야 합니다."}, ui.Dialogs)
            Assert.Empty(ui.SessionFiles())

            ' Cleared so that Single below sees only the second attempt's dialog.
            ui.Dialogs.Clear()
            ui.Login(phoneText:="+821099999999")
            Assert.Equal("Telegram : 로그인 실패", ui.Form.lblTelegramStatus.Text)
            ' The dialog already names a session_ file, yet no file is kept after the failure.
            Assert.StartsWith("Telegram 로그인 실패 | 전화번호가 잘못되었거나 Telegram에 가입되지 않은 번호입니다. [세션: session_", ui.Dialogs.Single())
            Assert.Empty(ui.SessionFiles())
            Assert.Empty(ui.Form.cboSourceChat.Items)
        End Using
    End Sub

    <Fact>
    Public Sub AfterARestartTheSavedSessionSignsInWithTheApiHashAlone()
        Using ui As New FormDriver()
            ui.Login()
            ui.Restart()
            ' Restart reloads the saved settings, and the API Hash box is filled from them.
            Assert.Equal(FormDriver.ApiHash, ui.Form.txtApiHash.Text)

            ' With API ID and phone left blank, the saved session alone must sign in without any
            ' dialog.
            ui.Login(apiIdText:="", phoneText:="")

            Assert.Empty(ui.Dialogs)
            Assert.Equal("Telegram : 로그인 완료", ui.Form.lblTelegramStatus.Text)
            Assert.Single(ui.SessionFiles())
            Assert.Equal(5, ui.Form.cboSourceChat.Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub SavedSessionLoginsFailWithReadableReasons()
        Using ui As New FormDriver()
            ui.Login()
            Dim session = Path.GetFileName(ui.SessionFiles()(0))
            ui.Restart()

            ' Any 32-character hash other than the one used at login makes the session file
            ' unreadable.
            ui.Login(apiHashText:="ffffffffffffffffffffffffffffffff")
            Assert.Equal("Telegram : 세션 로그인 실패", ui.Form.lblTelegramStatus.Text)
            Assert.Equal($"세션 로그인 실패 | 세션 파일을 열 수 없습니다. 세션을 만들 때 사용한 API Hash와 다른 API Hash입니다. [세션: {session}]", ui.Dialogs.Last())

            ' JObject.ToString indents as `"user_id": 1001`, so Replace matches. It changes every
            ' such occurrence. The session's user then has no account, and ServerState.Account
            ' throws 401 AUTH_KEY_UNREGISTERED, which shows as "no longer logged in".
            File.WriteAllText(ui.StatePath, ui.State().ToString().Replace("""user_id"": 1001", """user_id"": 1009"))
            ui.Login()
            Assert.Equal($"세션 로그인 실패 | 세션이 더 이상 로그인 상태가 아닙니다. 새로 로그인하세요. [세션: {session}]", ui.Dialogs.Last())

            ' Without the file, ServerState.Use throws SocketException(ConnectionRefused), which
            ' the form reports as being unable to reach the server.
            File.Delete(ui.StatePath)
            ui.Login()
            Assert.Equal($"세션 로그인 실패 | Telegram 서버에 연결하지 못했습니다. 네트워크 상태를 확인하세요. [세션: {session}]", ui.Dialogs.Last())
            ' Each of the three failures adds exactly one dialog.
            Assert.Equal(3, ui.Dialogs.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ImportingASessionFileOrAZipSignsInWithoutACode()
        Using ui As New FormDriver()
            ui.Login()
            ' The session is copied out before clearing, so the import is the only way back in.
            Dim saved = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".session")
            File.Copy(ui.SessionFiles()(0), saved)
            ui.Form.btnClearSession.PerformClick()
            Directory.Delete(FormDriver.SessionsDir, True)

            ui.ImportSession(saved)
            Assert.Equal("Telegram : 기존 세션 로그인 완료", ui.Form.lblTelegramStatus.Text)
            Assert.Equal("세션 : " & Path.GetFileName(saved), ui.Form.lblSessionStatus.Text)
            Assert.Equal(5, ui.Form.cboSourceChat.Items.Count)

            Dim zip = Path.ChangeExtension(saved, ".zip")
            Using archive = ZipFile.Open(zip, ZipArchiveMode.Create)
                archive.CreateEntryFromFile(saved, "account.session")
            End Using
            ui.ImportSession(zip)
            Assert.Equal("Telegram : 기존 세션 로그인 완료", ui.Form.lblTelegramStatus.Text)
            ' For a ZIP, the label shows the archive name and the entry name.
            Assert.Equal("세션 : " & Path.GetFileName(zip) & " / account.session", ui.Form.lblSessionStatus.Text)
            ' After two imports only one file is left in the sessions folder.
            Assert.Single(ui.SessionFiles())
            Assert.Empty(ui.Dialogs)
            File.Delete(saved)
            File.Delete(zip)
        End Using
    End Sub

    <Fact>
    Public Sub AFailedImportPutsThePreviousSessionBack()
        Using ui As New FormDriver()
            ui.Login()
            Dim before = ui.Form.lblSessionStatus.Text
            Dim other = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".session")
            ' A session file whose hash field is not the one from a real login, so signing in with
            ' it is expected to fail.
            File.WriteAllText(other, "{""user_id"":1001,""api_hash_sha256"":""00""}")
            Dim empty = Path.ChangeExtension(other, ".zip")
            ' Creating and disposing at once writes a valid ZIP with no entries.
            ZipFile.Open(empty, ZipArchiveMode.Create).Dispose()

            ui.ImportSession(empty)
            Assert.Equal("세션 불러오기 | ZIP 파일 안에 .session 파일이 없습니다.", ui.Dialogs.Last())
            Assert.Equal("Telegram : 세션 불러오기 실패", ui.Form.lblTelegramStatus.Text)
            ' Neither failure may change the session label.
            Assert.Equal(before, ui.Form.lblSessionStatus.Text)

            ui.ImportSession(other)
            Assert.Equal("Telegram : 세션 로그인 실패", ui.Form.lblTelegramStatus.Text)
            Assert.StartsWith("세션 로그인 실패 | 선택한 세션으로 로그인하지 못했습니다.", ui.Dialogs.Last())
            Assert.Equal(before, ui.Form.lblSessionStatus.Text)

            ui.Restart()
            ' Signing in after a restart still works with one file, so the failed imports left the
            ' earlier session in place.
            ui.Login()
            Assert.Equal("Telegram : 로그인 완료", ui.Form.lblTelegramStatus.Text)
            Assert.Single(ui.SessionFiles())
            File.Delete(other)
            File.Delete(empty)
        End Using
    End Sub

End Class
