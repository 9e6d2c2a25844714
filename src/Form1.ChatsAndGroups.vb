' Fills two pickers and manages folder groups. LoadDialogsAsync lists every dialog as a ChatItem
' holding an InputPeer, selects the configured source peer, then calls LoadSourceMessagesAsync,
' which lists recent messages of the chosen chat as SavedItems and selects the configured message.
' The _loadingDialogs flag is shared state: while it is set, the chat picker's change handler does
' nothing, so each rebuild loads messages only once. The add and update handlers check the share
' link, save and redraw the group list, then, if a client exists, RefreshSingleGroupInfoAsync
' fetches the invite to record its room count and status.
Imports System.Threading
Imports TL

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Async Function LoadDialogsAsync() As Task

        ' Guards against re-entry; the flag is cleared in Finally, so an exception cannot leave it
        ' stuck.
        If _loadingDialogs Then Exit Function
        _loadingDialogs = True

        Try
            ' Both lists are cleared up front, so a failure later leaves them empty rather than
            ' stale.
            cboSourceChat.Items.Clear()
            cboSourceMessage.Items.Clear()

            ' '채팅'에 한정하지 않고, API가 내려주는 전체 대화 묶음을 가져옴
            Dim dlgs = Await _client.Messages_GetAllDialogs()

            ' The result is read by field name through reflection, so any result type with
            ' dialogs, chats and users fields is handled the same way.
            Dim dlgType = dlgs.GetType()
            Dim iDialogs = DirectCast(dlgType.GetField("dialogs").GetValue(dlgs), IEnumerable)
            Dim chats = DirectCast(dlgType.GetField("chats").GetValue(dlgs), IDictionary)
            Dim users = DirectCast(dlgType.GetField("users").GetValue(dlgs), IDictionary)

            For Each d In iDialogs
                If d Is Nothing Then Continue For

                ' dialog.peer 키를 통해 대상(DirectChat/Channel/Chat 등)을 가리키는 PeerBase를 얻습니다.
                Dim dField = d.GetType().GetField("peer")
                If dField Is Nothing Then Continue For
                Dim peer = dField.GetValue(d)
                If peer Is Nothing Then Continue For

                Dim title As String = ""
                Dim p As InputPeer = Nothing

                If TypeOf peer Is PeerChannel Then
                    Dim pc = CType(peer, PeerChannel)
                    ' If the lookup does not give a TL.Channel, the dialog gets no entry.
                    Dim ch = TryCast(chats(pc.channel_id), TL.Channel)
                    If ch Is Nothing Then Continue For  ' 채널/그룹이 메모리에 없으면 생략
                    p = New InputPeerChannel(GetId(ch), GetAccessHash(ch))
                    title = $"[채널/그룹] {SafeStringMember(ch, "title")} (ID:{GetId(ch)})"
                ElseIf TypeOf peer Is PeerChat Then
                    Dim pc = CType(peer, PeerChat)
                    Dim ch = TryCast(chats(pc.chat_id), TL.Chat)
                    If ch Is Nothing Then Continue For

                    p = New InputPeerChat(GetId(ch))
                    title = "[그룹] " & SafeStringMember(ch, "title") & " (ID:" & GetId(ch).ToString() & ")"
                ElseIf TypeOf peer Is PeerUser Then
                    Dim pu = CType(peer, PeerUser)
                    Dim u = TryCast(users(pu.user_id), TL.User)
                    If u Is Nothing Then Continue For

                    p = New InputPeerUser(GetId(u), GetAccessHash(u))

                    Dim uname = SafeStringMember(u, "username")
                    Dim firstName = SafeStringMember(u, "first_name")
                    ' A non-blank username wins, for example "@name"; otherwise the first name is
                    ' shown.
                    Dim displayName = If(Not String.IsNullOrWhiteSpace(uname), "@" & uname, firstName)
                    title = "[개인] " & displayName & " (ID:" & GetId(u).ToString() & ")"
                End If
                ' A peer of any other kind leaves p as Nothing and adds no item.
                If p IsNot Nothing Then
                    ' ComboBox 아이템으로 ChatItem 클래스를 사용
                    cboSourceChat.Items.Add(
                        New ChatItem() With {
                            .Text = title,
                            .Peer = p
                       })
                End If
            Next
            If cboSourceChat.Items.Count = 0 Then Exit Function  ' 로그인만 되어 있고 표시할 대화방이 없으면 종료
            ' The saved peer is compared through PeerKey, so a match needs only the same key, not
            ' the same object.
            Dim targetKey = PeerKey(BuildPeerFromDto(_appConfig.SourcePeer))
            ' If the key is blank or matches nothing, the first chat stays selected.
            Dim selectedIndex = 0

            If Not String.IsNullOrWhiteSpace(targetKey) Then
                For i = 0 To cboSourceChat.Items.Count - 1
                    Dim item = TryCast(cboSourceChat.Items(i), ChatItem)
                    If item IsNot Nothing AndAlso PeerKey(item.Peer) = targetKey Then
                        selectedIndex = i
                        Exit For
                    End If
                Next
            End If

            ' This fires SelectedIndexChanged, but the handler exits while _loadingDialogs is set,
            ' so the explicit call below is the only message load.
            cboSourceChat.SelectedIndex = selectedIndex

            Await LoadSourceMessagesAsync()

        Catch ex As Exception
            LOG("[목록 FAIL] " & ex.GetType().Name & " / " & ex.Message)
            MessageBox.Show("채팅 목록 불러오기 실패: " & ex.Message)
        Finally
            _loadingDialogs = False
        End Try
    End Function

    Private Async Sub cboSourceChat_SelectedIndexChanged(sender As Object, e As EventArgs) _
        Handles cboSourceChat.SelectedIndexChanged

        ' 사용자가 콤보박스에서 항목을 다른 것으로 바꿀 때마다
        ' 해당 채팅의 메시지 목록을 다시 로드해서
        ' 소스 메시지 선택 상태가 현재 선택된 채팅과 맞춰진다.

        If _loadingDialogs Then Exit Sub
        Await LoadSourceMessagesAsync()
    End Sub

    Private Async Function LoadSourceMessagesAsync() As Task

        Try
            If _client Is Nothing Then Exit Function

            Dim selChat = TryCast(cboSourceChat.SelectedItem, ChatItem)
            If selChat Is Nothing OrElse selChat.Peer Is Nothing Then Exit Function  ' 선택된 대상 없으면 종료

            cboSourceMessage.Items.Clear()

            ' Arguments of 0 and MinValue set no offsets or bounds; 200 is the limit, so only the
            ' newest 200 messages are read.
            Dim history = Await _client.Messages_GetHistory(selChat.Peer, 0, DateTime.MinValue, 0, 200, 0, 0, 0L)
            ' Another chat was chosen meanwhile: its own load fills the list, so this one drops.
            If cboSourceChat.SelectedItem IsNot selChat Then Exit Function

            Dim hType = history.GetType()
            Dim iMessages = DirectCast(hType.GetField("messages").GetValue(history), IEnumerable)
            For Each mObj In iMessages
                ' Anything that is not a TL.Message is skipped and gets no entry.
                Dim msg = TryCast(mObj, TL.Message)
                If msg Is Nothing Then Continue For

                Dim msgText As String = If(msg.message, "").Trim()
                Dim msgId As Integer = GetTLMessageId(msg)

                If msg.media Is Nothing Then
                    ' A text message with empty or whitespace-only text is dropped; a media
                    ' message is kept even with no caption.
                    If msgText = "" Then Continue For

                    cboSourceMessage.Items.Add(
                        New SavedItem() With {
                            .Kind = SavedKind.Text,
                            .Display = "[텍스트] " & Trunc(msgText, 60),
                            .MsgId = msgId
                       })

                Else
                    ' Text is cut by Trunc to 60 characters; with no text the caption is "미디어".
                    Dim caption = If(msgText <> "", Trunc(msgText, 60), "미디어")
                    cboSourceMessage.Items.Add(
                        New SavedItem() With {
                            .Kind = SavedKind.Media,
                            .Display = "[미디어] " & caption,
                            .MsgId = msgId
                       })
                End If
            Next
            If cboSourceMessage.Items.Count = 0 Then Exit Function

            Dim selIndex = 0
            ' With no saved id (zero or less), or when the id is not among these messages, the
            ' first entry is selected.
            If _appConfig.SourceMessageId > 0 Then
                For i = 0 To cboSourceMessage.Items.Count - 1
                    Dim si = TryCast(cboSourceMessage.Items(i), SavedItem)
                    If si IsNot Nothing AndAlso si.MsgId = _appConfig.SourceMessageId Then
                        selIndex = i
                        Exit For
                    End If
                Next
            End If

            cboSourceMessage.SelectedIndex = selIndex

        Catch ex As Exception
            ' Failures here are only logged, unlike the chat list, which also shows a message box.
            LOG("[메시지 FAIL] " & ex.Message)
        End Try
    End Function
    ' ==========================
    '  폴더 그룹 CRUD/표시
    ' ==========================

    Private Async Sub btnAddGroup_Click(sender As Object, e As EventArgs) Handles btnAddGroup.Click
        Dim link = txtFolderLink.Text.Trim()
        ' The raw trimmed link is stored, not the slug; the slug is only used to check that the
        ' link is valid.
        Dim slug = ExtractFolderSlug(link)

        If String.IsNullOrWhiteSpace(slug) Then
            MessageBox.Show("올바른 Telegram 공유 폴더 링크를 입력하세요. 예: https://t.me/addlist/xxxxx")
            Exit Sub
        End If

        Dim name = txtGroupName.Text.Trim()
        If String.IsNullOrWhiteSpace(name) Then
            ' The default name counts existing groups; with two groups it becomes "그룹 3", which
            ' can repeat a name after a deletion.
            name = "그룹 " & (_groups.Count + 1).ToString()
        End If

        ' Format "N" gives 32 hex digits without hyphens.
        Dim newGroup As New FolderGroupConfig With {
            .Id = Guid.NewGuid().ToString("N"),
            .Name = name,
            .InviteLink = link,
            .Enabled = True,
            .LeaveOnFailure = chkLeaveOnFailure.Checked,
            .LastRoomCount = 0,
            .LastStatus = "대기"
        }

        _groups.Add(newGroup)
        ' Saved and redrawn before the network check, so the group persists even if the check
        ' fails or no client exists.
        SaveGroups()
        RefreshGroupList()
        ClearGroupEditor()

        If _client IsNot Nothing Then
            Await RefreshSingleGroupInfoAsync(newGroup)
        End If
    End Sub

    Private Async Sub btnUpdateGroup_Click(sender As Object, e As EventArgs) Handles btnUpdateGroup.Click
        Dim grp = SelectedGroup()
        If grp Is Nothing Then
            MessageBox.Show("수정할 폴더 그룹을 선택하세요.")
            Exit Sub
        End If

        Dim link = txtFolderLink.Text.Trim()
        If String.IsNullOrWhiteSpace(ExtractFolderSlug(link)) Then
            MessageBox.Show("올바른 Telegram 공유 폴더 링크를 입력하세요.")
            Exit Sub
        End If

        ' A blank name box keeps the old name; the link and leave-on-failure setting are always
        ' overwritten.
        grp.Name = If(String.IsNullOrWhiteSpace(txtGroupName.Text), grp.Name, txtGroupName.Text.Trim())
        grp.InviteLink = link
        grp.LeaveOnFailure = chkLeaveOnFailure.Checked
        ' The status is reset because the link may have changed and the old result may no longer
        ' apply.
        grp.LastStatus = "대기"
        SaveGroups()
        RefreshGroupList()

        If _client IsNot Nothing Then
            Await RefreshSingleGroupInfoAsync(grp)
        End If
    End Sub

    Private Async Function RefreshSingleGroupInfoAsync(group As FolderGroupConfig) As Task
        Try
            Dim slug = ExtractFolderSlug(group.InviteLink)
            ' In Visual Basic, a Nothing string is equal to "", so a null slug also exits here.
            If slug = "" Then Exit Function

            ' The list is redrawn before the await so the in-progress status shows while the
            ' invite is being checked.
            group.LastStatus = "링크 확인 중"
            RefreshGroupList()

            ' Passing CancellationToken.None means this check cannot be cancelled.
            Dim inviteObj = Await CheckChatlistInviteWithRetryAsync(slug, group.Name & " 폴더 정보 확인", CancellationToken.None)
            Dim peers = BuildAllPeerItems(inviteObj)

            ' The room count is the number of peer items built from the invite.
            group.LastRoomCount = peers.Count
            group.LastStatus = "대기"
            SaveGroups()
            RefreshGroupList()

            LOG($"[폴더 확인] {group.Name} : {peers.Count}개 방")

        Catch ex As Exception
            ' The failure status is saved, so it remains visible after a restart until the next
            ' successful check.
            group.LastStatus = "링크 확인 실패"
            SaveGroups()
            RefreshGroupList()
            LOG($"[폴더 확인 FAIL] {group.Name} : {ex.Message}")
        End Try
    End Function

End Class
