' Stand-in for the WTelegramClient package's TL types and for Telegram's servers behind them:
' only the types and members that this project uses, as public fields. Client.vb fills them from
' the account file.
Namespace TL

    ' 채팅방 지정 (보낼 곳)
    Public MustInherit Class InputPeer
    End Class

    Public Class InputPeerSelf
        Inherits InputPeer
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

    ' 대화 목록의 채팅방
    Public MustInherit Class Peer
    End Class

    Public Class PeerChannel
        Inherits Peer
        Public channel_id As Long
    End Class

    Public Class PeerChat
        Inherits Peer
        Public chat_id As Long
    End Class

    Public Class PeerUser
        Inherits Peer
        Public user_id As Long
    End Class

    Public MustInherit Class ChatBase
        Public id As Long
        Public title As String
    End Class

    Public Class Channel
        Inherits ChatBase
        Public access_hash As Long
        Public username As String
    End Class

    Public Class Chat
        Inherits ChatBase
    End Class

    Public Class User
        Public id As Long
        Public access_hash As Long
        Public username As String
        Public first_name As String
    End Class

    Public Class Dialog
        Public peer As Peer
    End Class

    Public Class Messages_Dialogs
        Public dialogs As Dialog()
        Public chats As Dictionary(Of Long, ChatBase)
        Public users As Dictionary(Of Long, User)
    End Class

    Public Class Messages_Messages
        Public messages As Message()
    End Class

    Public Class Contacts_ResolvedPeer
        Public chats As Dictionary(Of Long, ChatBase)
        Public users As Dictionary(Of Long, User)
    End Class

    Public Class Message
        Public id As Integer
        Public message As String
        Public media As MessageMedia
    End Class

    ''' <summary>
    ''' Here this is one concrete class with a name, while the library's MessageMedia is an abstract
    ''' base of kinds such as photo and document.
    ''' </summary>
    Public Class MessageMedia
        Public name As String
    End Class

    ' 서버가 거절한 요청: Message는 텔레그램 오류 이름 (예: PHONE_CODE_INVALID)
    Public Class RpcException
        Inherits Exception
        ''' <summary>
        ''' Holds only the error name, while the library's RpcException also carries a numeric Code.
        ''' </summary>
        Public Sub New(errorName As String)
            MyBase.New(errorName)
        End Sub
    End Class
End Namespace
