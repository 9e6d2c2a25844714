Imports System.IO
Imports Xunit

' The source chat and message, the folder group list, the session controls and what a restart keeps.
Public Class SettingsAndGroupsTests

    <Fact>
    Public Sub RefreshReloadsTheChatsAndAnotherChatLoadsItsMessages()
        Using ui As New FormDriver()
            ui.Form.btnRefreshDialogs.PerformClick()
            Assert.Equal("먼저 Telegram 로그인을 하세요.", ui.Dialogs.Single().Split("|"c)(1).Trim())
            ' Child index 0 is the front of the form's z-order, so a refresh without a login also
            ' brings the settings panel to the front.
            Assert.Equal(0, ui.Form.Controls.GetChildIndex(ui.Form.Panel_Setting))

            ui.Login()
            Dim state = ui.State()
            ' Adds one more chat entry after the first account's last dialog and saves the state
            ' file, so the next refresh must reread it. The lists then reach 6 chats and 3
            ' messages.
            state("accounts")(0)("dialogs").Last.AddAfterSelf("chat:2101")
            File.WriteAllText(ui.StatePath, state.ToString())
            ui.Form.btnRefreshDialogs.PerformClick()
            ' Loading runs in the background, so the test polls until both combo boxes reach their
            ' expected counts.
            ui.WaitUntil(Function() ui.Form.cboSourceChat.Items.Count = 6 AndAlso ui.Form.cboSourceMessage.Items.Count = 3)

            ' The chat at index 2 has two messages. The first of them is shown once its list is
            ' filled.
            ui.Form.cboSourceChat.SelectedIndex = 2
            ui.WaitUntil(Function() ui.Form.cboSourceMessage.Items.Count = 2)
            Assert.Equal("[그룹] 동네 친구들 (ID:2001)", ui.Form.cboSourceChat.Text)
            Assert.Equal("[미디어] 사진 공유합니다", ui.Form.cboSourceMessage.Text)

            ' Two quick changes: only the chat chosen last fills the message list.
            ui.Form.cboSourceChat.SelectedIndex = 1
            ' Index 1 is chosen and then replaced at once, so its load is still running when index
            ' 4 starts.
            ui.Form.cboSourceChat.SelectedIndex = 4
            ' The wait is a fixed second rather than a condition on the list. A late result for
            ' index 1 would arrive inside that second and fail the single-item check below.
            Dim settled = DateTime.Now.AddSeconds(1)
            ui.WaitUntil(Function() DateTime.Now > settled)
            Assert.Equal({"[텍스트] 다음 스터디는 목요일입니다."}, ui.Form.cboSourceMessage.Items.Cast(Of Object)().Select(Function(i) i.ToString()))
        End Using
    End Sub

    <Fact>
    Public Sub AddingAndUpdatingAFolderGroupChecksItsLink()
        Using ui As New FormDriver()
            ' Before any login, a link outside the shared-folder form is rejected with a dialog
            ' and no row is added.
            ui.AddGroup("잘못된 링크", "https://t.me/joinchat/abc")
            Assert.Contains("올바른 Telegram 공유 폴더 링크를 입력하세요.", ui.Dialogs.Single())
            Assert.Empty(ui.Rows())

            ui.Login()
            ' An empty name falls back to a numbered default. Row columns are number, name, count,
            ' a yes/no flag, status and link.
            ui.AddGroup("", FormDriver.FolderA, leaveOnFailure:=False)
            Assert.Equal({"1", "그룹 1", "3", "아니오", "대기", FormDriver.FolderA}, ui.Rows()(0))
            Assert.True(ui.Form.lvGroups.Items(0).Checked)

            ' A link that fails its check is still added, with a count of 0 and a failure status.
            ui.AddGroup("만료", "https://t.me/addlist/expired01")
            Assert.Equal({"2", "만료", "0", "예", "링크 확인 실패", "https://t.me/addlist/expired01"}, ui.Rows()(1))

            ' Selecting a row copies its fields into the edit boxes, which Update then reads.
            ui.SelectRow(1)
            Assert.Equal("만료", ui.Form.txtGroupName.Text)
            ui.Form.txtGroupName.Text = "폴더 B"
            ui.Form.txtFolderLink.Text = FormDriver.FolderB
            ui.Form.btnUpdateGroup.PerformClick()
            ' Update checks the link again in the background, and the status returns to waiting
            ' when the check succeeds.
            ui.WaitUntil(Function() ui.Rows()(1)(4) = "대기")
            Assert.Equal({"2", "폴더 B", "3", "예", "대기", FormDriver.FolderB}, ui.Rows()(1))
        End Using
    End Sub

    <Fact>
    Public Sub SettingsSourceAndGroupsAreBackAfterARestart()
        Using ui As New FormDriver()
            ui.Login()
            ui.Form.cboSourceChat.SelectedIndex = 2
            ui.WaitUntil(Function() ui.Form.cboSourceMessage.Items.Count = 2)
            ui.Form.cboSourceMessage.SelectedIndex = 1
            For Each name In {"하나", "둘", "셋"}
                ui.AddGroup(name, FormDriver.FolderA)
            Next
            ' The middle row is unchecked so that the restart must keep each row's own check
            ' state.
            ui.Form.lvGroups.Items(1).Checked = False
            ui.Form.nudSendDelay.Value = 5
            ui.Form.nudGroupDelay.Value = 7
            ui.Form.chkInfiniteLoop.Checked = False
            ui.Form.nudRepeatCount.Value = 3

            ui.Restart()
            Assert.Equal({FormDriver.ApiId, FormDriver.ApiHash, FormDriver.Phone}, {ui.Form.txtApiId.Text, ui.Form.txtApiHash.Text, ui.Form.txtPhone.Text})
            Assert.Equal({5D, 7D, 3D}, {ui.Form.nudSendDelay.Value, ui.Form.nudGroupDelay.Value, ui.Form.nudRepeatCount.Value})
            Assert.False(ui.Form.chkInfiniteLoop.Checked)
            Assert.Equal({"하나", "둘", "셋"}, ui.Rows().Select(Function(r) r(1)))
            Assert.Equal({True, False, True}, ui.Form.lvGroups.Items.Cast(Of ListViewItem)().Select(Function(i) i.Checked))

            ' The saved source chat and message can only be shown after a login fills both lists.
            ui.Login()
            Assert.Equal("[그룹] 동네 친구들 (ID:2001)", ui.Form.cboSourceChat.Text)
            Assert.Equal("[텍스트] 주말에 모여요", ui.Form.cboSourceMessage.Text)
        End Using
    End Sub

    <Fact>
    Public Sub DeleteAndMoveChangeTheListThatTheNextStartShows()
        Using ui As New FormDriver()
            For Each name In {"하나", "둘", "셋"}
                ui.AddGroup(name, FormDriver.FolderA)
            Next
            ' The adds leave no row selected, so Delete only reports a dialog.
            ui.Form.btnDeleteGroup.PerformClick()
            Assert.Equal("삭제할 폴더 그룹을 선택하세요.", ui.Dialogs.Single().Split("|"c)(1).Trim())

            ui.SelectRow(0)
            ' Move Up on the first row does nothing. The two Move Downs then carry that row to the
            ' bottom.
            ui.Form.btnMoveUp.PerformClick()
            ui.Form.btnMoveDown.PerformClick()
            ui.Form.btnMoveDown.PerformClick()
            Assert.Equal({"둘", "셋", "하나"}, ui.Rows().Select(Function(r) r(1)))
            ' A further Move Down on the last row leaves the order unchanged. Numbers stay 1 to 3
            ' after moves, and the selection follows the moved row.
            ui.Form.btnMoveDown.PerformClick()
            Assert.Equal({"1", "2", "3"}, ui.Rows().Select(Function(r) r(0)))
            Assert.True(ui.Form.lvGroups.Items(2).Selected)

            ui.SelectRow(1)
            ' Deletes "셋". The restart shows the remaining order, proving both the moves and the
            ' delete were saved.
            ui.Form.btnDeleteGroup.PerformClick()
            ui.Restart()
            Assert.Equal({"둘", "하나"}, ui.Rows().Select(Function(r) r(1)))
        End Using
    End Sub

    <Fact>
    Public Sub DisconnectingTheSessionMakesTheNextLoginANewOne()
        Using ui As New FormDriver()
            ui.Login()
            Dim first = ui.SessionFiles().Single()

            ' Disconnecting signs out but leaves the old session file on disk.
            ui.Form.btnClearSession.PerformClick()
            Assert.Equal("Telegram : 미로그인", ui.Form.lblTelegramStatus.Text)
            Assert.Equal("세션 : 없음 - 새 로그인 시 자동 생성", ui.Form.lblSessionStatus.Text)
            Assert.True(File.Exists(first))
            ui.Form.btnRefreshDialogs.PerformClick()
            Assert.Contains("먼저 Telegram 로그인을 하세요.", ui.Dialogs.Single())

            ui.Restart()
            ' An empty API ID and phone are refused. Last is used because the dialog list may
            ' already hold earlier entries.
            ui.Login(apiIdText:="", phoneText:="")
            Assert.Contains("API ID, API Hash, 전화번호를 모두 입력해야 합니다.", ui.Dialogs.Last())
            ui.Login()
            Assert.Equal("Telegram : 로그인 완료", ui.Form.lblTelegramStatus.Text)
            ' Two files mean the second login created a new session instead of reusing the first.
            Assert.Equal(2, ui.SessionFiles().Length)
        End Using
    End Sub

    <Fact>
    Public Sub TelegramApiButtonAsksTheSystemToOpenThePage()
        Dim bin = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(bin)
        Dim opened = Path.Combine(bin, "opened.txt")
        File.WriteAllText(Path.Combine(bin, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" > " & opened & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(bin, "xdg-open")).WaitForExit()
        Dim searchPath = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", bin & ":" & searchPath)
        Try
            Using ui As New FormDriver()
                ui.Form.btnTelegramApi.PerformClick()
                ' Mono's shell execute finds no URL handler; the program then gives the address itself.
                ui.WaitUntil(Function() File.Exists(opened) OrElse ui.Dialogs.Any())
                ' Either the script recorded the page or the program showed the fallback dialog,
                ' so both outcomes pass.
                Assert.True(File.Exists(opened) OrElse ui.Dialogs.Single().Contains("https://my.telegram.org 에 직접 접속하세요."))
            End Using
        Finally
            ' PATH is restored and the folder removed in Finally, so later tests see the original
            ' environment even when an assertion fails.
            Environment.SetEnvironmentVariable("PATH", searchPath)
            Directory.Delete(bin, True)
        End Try
    End Sub

End Class
