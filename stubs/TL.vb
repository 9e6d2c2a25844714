' Stand-in for the TL namespace of the WTelegramClient library: the Telegram API objects that the
' program builds or reads, with only the fields it uses. As in the library, their data are public
' lower-case fields.
Namespace TL

    ' An error answer of the Telegram server; Message is the server's error text.
    Public Class RpcException
        Inherits Exception

        Public ReadOnly Code As Integer

        Public Sub New(code As Integer, message As String)
            MyBase.New(message)
            Me.Code = code
        End Sub
    End Class

    ' A chat as the server names it.
    Public MustInherit Class Peer
    End Class

    Public Class PeerUser
        Inherits Peer
        Public user_id As Long
    End Class

    Public Class PeerChat
        Inherits Peer
        Public chat_id As Long
    End Class

    Public Class PeerChannel
        Inherits Peer
        Public channel_id As Long
    End Class

    ' A chat as the client addresses it.
    Public MustInherit Class InputPeer
    End Class

    Public Class InputPeerUser
        Inherits InputPeer
        Public user_id As Long
        Public access_hash As Long

        Public Sub New(user_id As Long, access_hash As Long)
            Me.user_id = user_id
            Me.access_hash = access_hash
        End Sub
    End Class

    Public Class InputPeerChat
        Inherits InputPeer
        Public chat_id As Long

        Public Sub New(chat_id As Long)
            Me.chat_id = chat_id
        End Sub
    End Class

    Public Class InputPeerChannel
        Inherits InputPeer
        Public channel_id As Long
        Public access_hash As Long

        Public Sub New(channel_id As Long, access_hash As Long)
            Me.channel_id = channel_id
            Me.access_hash = access_hash
        End Sub
    End Class

    Public MustInherit Class InputUserBase
    End Class

    ' The signed-in user.
    Public Class InputUserSelf
        Inherits InputUserBase
    End Class

    Public MustInherit Class UserBase
    End Class

    Public Class User
        Inherits UserBase
        Public id As Long
        Public access_hash As Long
        Public first_name As String
        Public username As String
        Public phone As String
    End Class

    Public MustInherit Class ChatBase
    End Class

    ' A basic group.
    Public Class Chat
        Inherits ChatBase
        Public id As Long
        Public title As String
    End Class

    ' A supergroup, or with broadcast set a channel where only its admins post.
    Public Class Channel
        Inherits ChatBase
        Public id As Long
        Public access_hash As Long
        Public title As String
        Public broadcast As Boolean
    End Class

    Public Class Dialog
        Public peer As Peer
    End Class

    Public Class Messages_Dialogs
        Public dialogs As Dialog()
        Public chats As Dictionary(Of Long, ChatBase)
        Public users As Dictionary(Of Long, User)
    End Class

    Public Class Message
        Public id As Integer
        Public message As String
        Public media As MessageMedia
    End Class

    ' A photo, document or other attachment; type names which.
    Public Class MessageMedia
        Public type As String
    End Class

    Public Class Messages_Messages
        Public messages As Message()
    End Class

    ' A chat folder of the account.
    Public MustInherit Class InputChatlist
    End Class

    Public Class InputChatlistDialogFilter
        Inherits InputChatlist
        Public filter_id As Integer
    End Class

    ' What checking a folder invite link answers, with the chats and users of its peers.
    Public MustInherit Class Chatlists_ChatlistInviteBase
        Public chats As Dictionary(Of Long, ChatBase)
        Public users As Dictionary(Of Long, User)
    End Class

    ' The folder is not joined yet.
    Public Class Chatlists_ChatlistInvite
        Inherits Chatlists_ChatlistInviteBase
        Public title As String
        Public peers As Peer()
    End Class

    ' The folder is joined as filter_id; missing_peers are its rooms that the account has not joined.
    Public Class Chatlists_ChatlistInviteAlready
        Inherits Chatlists_ChatlistInviteBase
        Public filter_id As Integer
        Public missing_peers As Peer()
        Public already_peers As Peer()
    End Class

    Public Class InputNotifyPeer
        Public peer As InputPeer
    End Class

    Public Class InputPeerNotifySettings
        Public mute_until As Integer
    End Class

End Namespace
