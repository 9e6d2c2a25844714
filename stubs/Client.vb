' Stand-in for WTelegram.Client of the WTelegramClient library: the program's calls, answered from
' the account's server-side state in the JSON file of ServerState. Signing in is a plain stand-in:
' the account whose phone is "phone_number" signs in without a code. The session file holds the
' signed-in user and a SHA-256 of the api_hash it was made with, so that, as with the library, it
' opens only with that api_hash.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports Newtonsoft.Json
Imports TL

Namespace WTelegram

    Public Class Client
        Implements IDisposable

        Private ReadOnly _config As Func(Of String, String)
        Private ReadOnly _sessionPath As String
        Private ReadOnly _apiHashCheck As String

        ' The signed-in user of the session, 0 without one.
        Public Property UserId As Long

        Private Class SessionFile
            Public user_id As Long
            Public api_hash_sha256 As String
        End Class

        ''' <summary>
        ''' The sessionStore stream is ignored in this stub, which always reads the file named by
        ''' session_pathname; the library uses a given stream in place of that file.
        ''' </summary>
        Public Sub New(configProvider As Func(Of String, String), sessionStore As Stream)
            _config = configProvider
            _sessionPath = configProvider("session_pathname")
            Using sha = SHA256.Create()
                _apiHashCheck = BitConverter.ToString(sha.ComputeHash(Encoding.UTF8.GetBytes(If(configProvider("api_hash"), "")))).Replace("-", "")
            End Using
            If Not File.Exists(_sessionPath) OrElse New FileInfo(_sessionPath).Length = 0 Then Return

            Dim session As SessionFile = Nothing
            Try
                session = JsonConvert.DeserializeObject(Of SessionFile)(File.ReadAllText(_sessionPath))
            Catch ex As JsonException
            End Try
            If session Is Nothing OrElse session.api_hash_sha256 <> _apiHashCheck Then
                Throw New InvalidDataException("Can't read the session file: it was not made with this api_hash")
            End If
            UserId = session.user_id
        End Sub

        Private Shared Function Serve(Of T)(save As Boolean, work As Func(Of ServerState, T)) As Task(Of T)
            Return Task.Run(Function() ServerState.Use(save, work))
        End Function

        ''' <summary>
        ''' This stub opens no connection and ignores quickResume, unlike the library, which
        ''' connects to Telegram's servers.
        ''' </summary>
        Public Function ConnectAsync(quickResume As Boolean) As Task
            Return Serve(False, Function(state) True)
        End Function

        ' Signs in the account whose phone is the config's "phone_number" unless the session has a
        ' user already, and writes the session file.
        Public Function LoginUserIfNeeded(settings As Object, reloginOnFailedResume As Boolean) As Task(Of User)
            Return Serve(False,
                Function(state)
                    If UserId <> 0 Then
                        state.Account(UserId)
                        Return state.users.First(Function(u) u.id = UserId)
                    End If
                    Dim phone = Digits(_config("phone_number"))
                    Dim user = state.users.FirstOrDefault(Function(u) phone <> "" AndAlso Digits(u.phone) = phone AndAlso state.accounts.Any(Function(a) a.user_id = u.id))
                    If user Is Nothing Then Throw New RpcException(400, "PHONE_NUMBER_INVALID")
                    UserId = user.id
                    Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(_sessionPath)))
                    File.WriteAllText(_sessionPath, JsonConvert.SerializeObject(New SessionFile With {.user_id = UserId, .api_hash_sha256 = _apiHashCheck}))
                    Return user
                End Function)
        End Function

        Private Shared Function Digits(text As String) As String
            Return New String(If(text, "").Where(AddressOf Char.IsDigit).ToArray())
        End Function

        Public Function Users_GetUsers(id As InputUserBase()) As Task(Of UserBase())
            Return Serve(False,
                Function(state)
                    state.Account(UserId)
                    ' This stub answers every entry of id with the signed-in user, whatever it
                    ' asks for, unlike the library, which returns the user that each entry names.
                    Return id.Select(Function(i) CType(state.users.First(Function(u) u.id = UserId), UserBase)).ToArray()
                End Function)
        End Function

        Public Function Messages_GetAllDialogs() As Task(Of Messages_Dialogs)
            Return Serve(False,
                Function(state)
                    Dim account = state.Account(UserId)
                    Dim result As New Messages_Dialogs With {.dialogs = account.dialogs.Select(Function(k) New Dialog With {.peer = ServerState.ToPeer(k)}).ToArray()}
                    state.Describe(account.dialogs, result.chats, result.users)
                    Return result
                End Function)
        End Function

        ' The latest messages of the peer, newest first, at most limit of them.
        Public Function Messages_GetHistory(peer As InputPeer, offset_id As Integer, offset_date As DateTime, add_offset As Integer, limit As Integer, max_id As Integer, min_id As Integer, hash As Long) As Task(Of Messages_Messages)
            Return Serve(False,
                Function(state)
                    state.Account(UserId)
                    Dim messages = state.MessagesOf(ServerState.KeyOf(peer))
                    ' This stub uses only limit and ignores offset_id, offset_date, add_offset,
                    ' max_id, min_id and hash, which the API uses for paging.
                    Return New Messages_Messages With {.messages = Enumerable.Reverse(messages).Take(limit).ToArray()}
                End Function)
        End Function

        Public Function Chatlists_CheckChatlistInvite(slug As String) As Task(Of Chatlists_ChatlistInviteBase)
            Return Serve(False,
                Function(state) As Chatlists_ChatlistInviteBase
                    Dim account = state.Account(UserId)
                    Dim invite = state.Invite(slug)
                    Dim folder = account.folders.FirstOrDefault(Function(f) f.slug = slug)
                    Dim result As Chatlists_ChatlistInviteBase
                    If folder Is Nothing Then
                        result = New Chatlists_ChatlistInvite With {.title = invite.title, .peers = invite.peers.Select(AddressOf ServerState.ToPeer).ToArray()}
                    Else
                        result = New Chatlists_ChatlistInviteAlready With {
                            .filter_id = folder.id,
                            .already_peers = invite.peers.Where(Function(k) account.dialogs.Contains(k)).Select(AddressOf ServerState.ToPeer).ToArray(),
                            .missing_peers = invite.peers.Where(Function(k) Not account.dialogs.Contains(k)).Select(AddressOf ServerState.ToPeer).ToArray()}
                    End If
                    state.Describe(invite.peers, result.chats, result.users)
                    Return result
                End Function)
        End Function

        ' Joins the folder of the invite with the given rooms of it; they become dialogs.
        Public Function Chatlists_JoinChatlistInvite(slug As String, peers As InputPeer()) As Task
            Return Serve(True,
                Function(state)
                    Dim account = state.Account(UserId)
                    Dim invite = state.Invite(slug)
                    If Not account.folders.Any(Function(f) f.slug = slug) Then
                        Dim nextId = If(account.folders.Count = 0, 2, account.folders.Max(Function(f) f.id) + 1)
                        account.folders.Add(New FolderRecord With {.id = nextId, .slug = slug})
                    End If
                    JoinRooms(account, invite, peers)
                    Return True
                End Function)
        End Function

        ' Joins rooms of an already joined folder.
        Public Function Chatlists_JoinChatlistUpdates(chatlist As InputChatlist, peers As InputPeer()) As Task
            Return Serve(True,
                Function(state)
                    Dim account = state.Account(UserId)
                    JoinRooms(account, state.Invite(state.Folder(account, chatlist).slug), peers)
                    Return True
                End Function)
        End Function

        Private Shared Sub JoinRooms(account As AccountRecord, invite As InviteRecord, peers As InputPeer())
            For Each key In peers.Select(AddressOf ServerState.KeyOf)
                If Not invite.peers.Contains(key) Then Throw New RpcException(400, "PEER_ID_INVALID")
                If Not account.dialogs.Contains(key) Then account.dialogs.Insert(0, key)
            Next
        End Sub

        ' Removes the folder and leaves the given rooms.
        Public Function Chatlists_LeaveChatlist(chatlist As InputChatlist, peers As InputPeer()) As Task
            Return Serve(True,
                Function(state)
                    Dim account = state.Account(UserId)
                    account.folders.Remove(state.Folder(account, chatlist))
                    For Each key In peers.Select(AddressOf ServerState.KeyOf)
                        account.dialogs.Remove(key)
                    Next
                    Return True
                End Function)
        End Function

        Public Function Account_UpdateNotifySettings(peer As InputNotifyPeer, settings As InputPeerNotifySettings) As Task(Of Boolean)
            Return Serve(True,
                Function(state)
                    state.Account(UserId).muted(ServerState.KeyOf(peer.peer)) = settings.mute_until
                    Return True
                End Function)
        End Function

        ' Copies the messages into the history of to_peer, which must be a dialog that the account may
        ' post in.
        Public Function Messages_ForwardMessages(from_peer As InputPeer, id As Integer(), random_id As Long(), to_peer As InputPeer) As Task
            Return Serve(True,
                Function(state)
                    Dim account = state.Account(UserId)
                    Dim source = state.MessagesOf(ServerState.KeyOf(from_peer))
                    Dim targetKey = ServerState.KeyOf(to_peer)
                    If Not account.dialogs.Contains(targetKey) Then Throw New RpcException(400, "PEER_ID_INVALID")
                    If state.channels.Any(Function(c) c.broadcast AndAlso "channel:" & c.id = targetKey) Then Throw New RpcException(403, "CHAT_WRITE_FORBIDDEN")
                    Dim target = state.MessagesOf(targetKey)
                    ' This stub ignores random_id, which the API uses to drop duplicate sends.
                    For Each messageId In id
                        Dim original = source.FirstOrDefault(Function(m) m.id = messageId)
                        If original Is Nothing Then Throw New RpcException(400, "MESSAGE_ID_INVALID")
                        Dim nextId = If(target.Count = 0, 1, target.Max(Function(m) m.id) + 1)
                        target.Add(New Message With {.id = nextId, .message = original.message, .media = original.media})
                    Next
                    Return True
                End Function)
        End Function

        ''' <summary>
        ''' This stub's Dispose has an empty body, unlike the library's, which closes the connection
        ''' and the session.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
