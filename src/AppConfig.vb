' The program's settings, saved as JSON beside the program.
Public Class AppConfig
    Public Property ApiId As String = ""
    Public Property ApiHash As String = ""
    Public Property Phone As String = ""
    Public Property SendDelaySeconds As Integer = 30
    Public Property GroupDelaySeconds As Integer = 30
    Public Property InfiniteLoop As Boolean = True
    Public Property RepeatCount As Integer = 1

    ' The session file in use and the name it is shown under.
    Public Property ActiveSessionPath As String = ""
    Public Property SessionDisplayName As String = ""
    ' Set when the next login must be a new one with phone and code, whatever session file exists.
    Public Property ForceInteractiveLogin As Boolean

    ' The chat and message that a run forwards.
    Public Property SourcePeer As PeerDto
    Public Property SourceMessageId As Integer
End Class

' A saved InputPeer: Kind is "user", "chat" or "channel".
Public Class PeerDto
    Public Property Kind As String
    Public Property Id As Long
    Public Property AccessHash As Long
End Class

' One folder group: a shared-folder invite link and how a run treats it.
Public Class FolderGroupConfig
    Public Property Id As String
    Public Property Name As String
    Public Property InviteLink As String
    Public Property Enabled As Boolean
    Public Property LeaveOnFailure As Boolean
    Public Property LastRoomCount As Integer
    Public Property LastStatus As String
End Class
