Imports System.IO
Imports Newtonsoft.Json.Linq
Imports Xunit

' 작업시작: each enabled folder is joined, muted, sent to and left, round after round.
Public Class RunTests

    ''' <summary>
    ''' The text of the source message that Ready selects by default. Copies counts forwarded
    ''' messages by this text.
    ''' </summary>
    Private Const Sent = "신규 회원 모집 중입니다. 문의는 DM 주세요."

    ' Signs in with the first chat and message as the source, and sets short delays.
    Private Shared Function Ready(ui As FormDriver, repeatCount As Integer) As FormDriver
        ui.Login()
        ' One second between sends, no wait between groups and a fixed number of rounds keep each
        ' run short.
        ui.Form.nudSendDelay.Value = 1
        ui.Form.nudGroupDelay.Value = 0
        ui.Form.chkInfiniteLoop.Checked = False
        ui.Form.nudRepeatCount.Value = repeatCount
        Return ui
    End Function

    Private Shared Sub Run(ui As FormDriver)
        ui.Form.btnStart.PerformClick()
        ' The start button reads "작업중지" (stop) while a run lasts and "작업시작" (start) again when it
        ' ends.
        Assert.Equal("작업중지", ui.Form.btnStart.Text)
        ui.WaitUntil(Function() ui.Form.btnStart.Text = "작업시작")
    End Sub

    Private Shared Function Copies(state As JObject, key As String) As Integer
        ' A room that was never written to has no history key. The indexer then gives Nothing,
        ' TryCast keeps it Nothing, and the count is 0.
        Dim messages = TryCast(state("history")(key), JArray)
        Return If(messages Is Nothing, 0, messages.Where(Function(m) m.Value(Of String)("message") = Sent).Count())
    End Function

    Private Shared Function Log(ui As FormDriver) As String
        ' Joining with line feeds lets Contains search every log entry at once.
        Return String.Join(vbLf, ui.Form.LOG_LIST.Items.Cast(Of Object)())
    End Function

    <Fact>
    Public Sub ARoundJoinsMutesForwardsAndLeavesEachFolder()
        Using ui = Ready(New FormDriver(), 1)
            ui.AddGroup("A", FormDriver.FolderA)
            ui.AddGroup("B", FormDriver.FolderB, leaveOnFailure:=True)
            Run(ui)

            Dim state = ui.State()
            ' Folder A's three rooms and folder B's two writable rooms each get exactly one copy.
            For Each room In {"channel:3101", "channel:3102", "chat:2101", "channel:3201", "chat:2201"}
                Assert.Equal(1, Copies(state, room))
            Next
            ' Channel 3202 receives nothing, because the send is refused with
            ' CHAT_WRITE_FORBIDDEN. That refusal is B's single failure.
            Assert.Equal(0, Copies(state, "channel:3202"))
            ' Six mutes: all rooms of both folders, the failed room included.
            Assert.Equal(6, state("accounts")(0)("muted").Count())
            ' With leave-on-failure set, both folders are left and the dialogs are back to the
            ' original five keys in order.
            Assert.Empty(state("accounts")(0)("folders"))
            Assert.Equal({"channel:3001", "user:1002", "chat:2001", "user:1003", "channel:3002"}, state("accounts")(0)("dialogs").Values(Of String)())
            Assert.Equal("완료 (성공 3 / 실패 0)", ui.Rows()(0)(4))
            Assert.Equal("완료 (성공 2 / 실패 1)", ui.Rows()(1)(4))
            Assert.Contains("[발송 실패] B / 공지 전용 채널 : CHAT_WRITE_FORBIDDEN", Log(ui))
            Assert.Contains("[작업] 종료 : 1회차 완료", Log(ui))
        End Using
    End Sub

    <Fact>
    Public Sub AFolderWithAFailedRoomStaysJoinedWithoutLeaveOnFailure()
        Using ui = Ready(New FormDriver(), 1)
            ' Folder B is joined already, with 맛집 탐방 left since.
            Dim state = ui.State()
            ' Folder B is saved as joined under filter id 2, with 3201 and 3202 in the dialogs but
            ' chat 2201 missing. This is written before AddGroup so the link check sees the folder
            ' as already joined.
            state("accounts")(0)("folders") = JArray.Parse("[{""id"": 2, ""slug"": ""Vm72TqLs0a""}]")
            state("accounts")(0)("dialogs") = JArray.Parse("[""channel:3001"", ""channel:3201"", ""channel:3202""]")
            File.WriteAllText(ui.StatePath, state.ToString())
            ui.AddGroup("B", FormDriver.FolderB, leaveOnFailure:=False)
            Run(ui)

            state = ui.State()
            ' Without leave-on-failure, one failed room keeps the whole folder joined.
            Assert.Equal("실패 방 유지 (성공 2 / 실패 1)", ui.Rows()(0)(4))
            Assert.Contains("[폴더 입장] B : 빠진 방 1개 입장", Log(ui))
            Assert.Equal(2, state("accounts")(0)("folders")(0).Value(Of Integer)("id"))
            Assert.True(ui.HasDialog("chat:2201"))
            Assert.True(ui.HasDialog("channel:3202"))
            Assert.Equal(1, Copies(state, "chat:2201"))
        End Using
    End Sub

    <Fact>
    Public Sub StopEndsTheRunAtOnceAndSessionsCantChangeMeanwhile()
        Using ui = Ready(New FormDriver(), 1)
            ' A 600-second send delay holds the run in its wait after the first send, so the stop
            ' test has something to interrupt.
            ui.Form.nudSendDelay.Value = 600
            ui.AddGroup("A", FormDriver.FolderA)
            ui.Form.btnStart.PerformClick()
            ui.WaitUntil(Function() Log(ui).Contains("[발송 성공]"))

            ui.Form.btnImportSession.PerformClick()
            Assert.Contains("작업 중에는 세션을 변경할 수 없습니다.", ui.Dialogs.Single())

            ui.Form.btnStart.PerformClick()
            ' The 5-second limit shows that stop cuts the long delay short.
            ui.WaitUntil(Function() ui.Form.btnStart.Text = "작업시작", 5)
            Assert.Equal("중지됨", ui.Rows()(0)(4))
            Assert.Contains("[작업] 중지됨", Log(ui))
            ' Exactly one send happened across folder A's rooms before the stop.
            Assert.Equal(1, Copies(ui.State(), "channel:3101") + Copies(ui.State(), "channel:3102") + Copies(ui.State(), "chat:2101"))
        End Using
    End Sub

    <Fact>
    Public Sub RepeatCountRunsThatManyRoundsAndSkipsUncheckedGroups()
        Using ui = Ready(New FormDriver(), 2)
            ui.AddGroup("A", FormDriver.FolderA)
            ui.AddGroup("B", FormDriver.FolderB)
            ' Unchecking a group skips it in every round, and its status stays "대기" (waiting).
            ui.Form.lvGroups.Items(1).Checked = False
            Run(ui)

            Dim state = ui.State()
            Assert.Equal(2, Copies(state, "channel:3101"))
            Assert.Equal(0, Copies(state, "channel:3201"))
            Assert.Contains("[작업] 2회차 시작", Log(ui))
            Assert.DoesNotContain("3회차", Log(ui))
            Assert.Equal("대기", ui.Rows()(1)(4))
        End Using
    End Sub

    <Fact>
    Public Sub StartWithoutALoginASourceMessageOrAnEnabledGroupRunsNothing()
        Using ui As New FormDriver()
            ui.AddGroup("A", FormDriver.FolderA)
            ui.Form.btnStart.PerformClick()
            Assert.Contains("먼저 Telegram 로그인을 하세요.", ui.Dialogs.Last())
            ' The first guard also brings the settings page to the front.
            Assert.Equal(0, ui.Form.Controls.GetChildIndex(ui.Form.Panel_Setting))

            Dim state = ui.State()
            ' Channel 3102 is made the first dialog, so the default source has no messages to
            ' offer.
            state("accounts")(0)("dialogs").First.AddBeforeSelf("channel:3102")
            File.WriteAllText(ui.StatePath, state.ToString())
            ui.Login()
            Assert.Empty(ui.Form.cboSourceMessage.Items)
            ui.Form.btnStart.PerformClick()
            Assert.Contains("원본 채팅방과 전달할 메시지를 선택하세요.", ui.Dialogs.Last())

            ' Index 1 picks another chat. Its three messages load asynchronously, hence the wait.
            ui.Form.cboSourceChat.SelectedIndex = 1
            ui.WaitUntil(Function() ui.Form.cboSourceMessage.Items.Count = 3)
            ui.Form.lvGroups.Items(0).Checked = False
            ui.Form.btnStart.PerformClick()
            Assert.Contains("사용할 폴더 그룹을 하나 이상 체크하세요.", ui.Dialogs.Last())

            ' Each guard raised one dialog, and none of them started a round.
            Assert.Equal(3, ui.Dialogs.Count)
            Assert.DoesNotContain("회차", Log(ui))
            Assert.Equal("작업시작", ui.Form.btnStart.Text)
        End Using
    End Sub

End Class
