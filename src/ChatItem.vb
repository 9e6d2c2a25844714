Imports TL

' A chat in the source list: its label and the peer it addresses.
Public Class ChatItem
    Public Property Text As String
    Public Property Peer As InputPeer

    Public Overrides Function ToString() As String
        Return Text
    End Function
End Class

Public Enum SavedKind
    Text
    Media
End Enum

' A message in the source message list.
Public Class SavedItem
    Public Property Kind As SavedKind
    Public Property Display As String
    Public Property MsgId As Integer

    Public Overrides Function ToString() As String
        Return Display
    End Function
End Class
