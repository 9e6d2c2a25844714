' Part of the WTelegramClient stand-in: what Telegram's servers would hold, kept in one JSON file.
' Its path is the environment variable TELEGRAM_STANDIN_STATE, by default telegram_state.json
' beside the program. Peers are written as keys such as "user:1002", "chat:2001", "channel:3001".
Imports System.IO
Imports System.Net.Sockets
Imports Newtonsoft.Json
Imports TL

Namespace WTelegram

    Friend Class ServerState
        Public users As New List(Of User)
        Public chats As New List(Of Chat)
        Public channels As New List(Of Channel)
        ' Each chat's messages, oldest first, by peer key.
        Public history As New Dictionary(Of String, List(Of Message))
        Public invites As New List(Of InviteRecord)
        Public accounts As New List(Of AccountRecord)

        Private Shared ReadOnly Gate As New Object()

        Friend Shared ReadOnly Property FilePath As String
            Get
                Dim configured = Environment.GetEnvironmentVariable("TELEGRAM_STANDIN_STATE")
                If Not String.IsNullOrWhiteSpace(configured) Then Return configured
                Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "telegram_state.json")
            End Get
        End Property

        ' Runs work on the state as the file holds it and writes it back when save is set. A missing
        ' file is a server that can't be reached.
        Friend Shared Function Use(Of T)(save As Boolean, work As Func(Of ServerState, T)) As T
            SyncLock Gate
                If Not File.Exists(FilePath) Then Throw New SocketException(SocketError.ConnectionRefused)
                Dim state = JsonConvert.DeserializeObject(Of ServerState)(File.ReadAllText(FilePath))
                Dim result = work(state)
                If save Then File.WriteAllText(FilePath, JsonConvert.SerializeObject(state, Formatting.Indented))
                Return result
            End SyncLock
        End Function

        Friend Function Account(userId As Long) As AccountRecord
            Dim found = accounts.FirstOrDefault(Function(a) a.user_id = userId)
            If found Is Nothing Then Throw New RpcException(401, "AUTH_KEY_UNREGISTERED")
            Return found
        End Function

        Friend Function Invite(slug As String) As InviteRecord
            Dim found = invites.FirstOrDefault(Function(i) i.slug = slug)
            If found Is Nothing Then Throw New RpcException(400, "INVITE_SLUG_EXPIRED")
            Return found
        End Function

        Friend Function Folder(account As AccountRecord, chatlist As InputChatlist) As FolderRecord
            Dim filterId = DirectCast(chatlist, InputChatlistDialogFilter).filter_id
            Dim found = account.folders.FirstOrDefault(Function(f) f.id = filterId)
            If found Is Nothing Then Throw New RpcException(400, "FILTER_ID_INVALID")
            Return found
        End Function

        Friend Function MessagesOf(key As String) As List(Of Message)
            If Not history.ContainsKey(key) Then history(key) = New List(Of Message)
            Return history(key)
        End Function

        ' The chats and users that the given peers name, keyed by id as the API gives them.
        Friend Sub Describe(keys As IEnumerable(Of String), ByRef chatsById As Dictionary(Of Long, ChatBase), ByRef usersById As Dictionary(Of Long, User))
            chatsById = New Dictionary(Of Long, ChatBase)
            usersById = New Dictionary(Of Long, User)
            For Each key In keys
                Dim id = KeyId(key)
                Select Case KeyKind(key)
                    Case "user"
                        Dim u = users.FirstOrDefault(Function(x) x.id = id)
                        If u IsNot Nothing Then usersById(id) = u
                    Case "chat"
                        Dim c = chats.FirstOrDefault(Function(x) x.id = id)
                        If c IsNot Nothing Then chatsById(id) = c
                    Case "channel"
                        Dim c = channels.FirstOrDefault(Function(x) x.id = id)
                        If c IsNot Nothing Then chatsById(id) = c
                End Select
            Next
        End Sub

        Friend Shared Function KeyKind(key As String) As String
            Return key.Split(":"c)(0)
        End Function

        Friend Shared Function KeyId(key As String) As Long
            Return CLng(key.Split(":"c)(1))
        End Function

        Friend Shared Function ToPeer(key As String) As Peer
            Select Case KeyKind(key)
                Case "user" : Return New PeerUser With {.user_id = KeyId(key)}
                Case "chat" : Return New PeerChat With {.chat_id = KeyId(key)}
                Case Else : Return New PeerChannel With {.channel_id = KeyId(key)}
            End Select
        End Function

        Friend Shared Function KeyOf(peer As InputPeer) As String
            If TypeOf peer Is InputPeerUser Then Return "user:" & DirectCast(peer, InputPeerUser).user_id
            If TypeOf peer Is InputPeerChat Then Return "chat:" & DirectCast(peer, InputPeerChat).chat_id
            If TypeOf peer Is InputPeerChannel Then Return "channel:" & DirectCast(peer, InputPeerChannel).channel_id
            Throw New RpcException(400, "PEER_ID_INVALID")
        End Function
    End Class

    ' A signed-in account: its dialogs in list order, the peers it muted and the folders it joined.
    Friend Class AccountRecord
        Public user_id As Long
        Public dialogs As New List(Of String)
        Public muted As New Dictionary(Of String, Integer)
        Public folders As New List(Of FolderRecord)
    End Class

    ' A joined folder: its filter id and the invite it was joined from.
    Friend Class FolderRecord
        Public id As Integer
        Public slug As String
    End Class

    ' A shared folder invite link https://t.me/addlist/<slug> and the rooms it holds.
    Friend Class InviteRecord
        Public slug As String
        Public title As String
        Public peers As New List(Of String)
    End Class

End Namespace
