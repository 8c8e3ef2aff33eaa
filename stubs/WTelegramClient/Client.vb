' Stand-in for the WTelegramClient package and Telegram's servers: a Client with only the calls
' that this project makes, answered from one account file, telegram-account.json, kept in the
' folder of the session file. Errors are thrown as TL.RpcException with Telegram's error name.
Imports System.IO
Imports Newtonsoft.Json.Linq
Imports TL

Namespace WTelegram

    Public Class Client
        Implements IDisposable

        Public Enum LinkPreview
            BelowText
        End Enum

        Private ReadOnly _config As Func(Of String, String)
        Private _accountPath As String
        Private _account As JObject
        Private _signedIn As Boolean
        Private ReadOnly _session As FileStream

        ''' <summary>
        ''' config answers each setting the client asks for: api_id, phone_number, … The session
        ''' file stays open, readable by others only, until Dispose.
        ''' </summary>
        Public Sub New(config As Func(Of String, String), sessionStore As Stream)
            _config = config
            ' sessionStore is ignored here and the session always lives in the session_pathname
            ' file, whereas the library uses a given stream in place of that file.
            _session = New FileStream(config("session_pathname"), FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.Read)
        End Sub

        ''' <summary>
        ''' Resumes when the session file names this account; else asks the config for each sign-in
        ''' value in turn, on the caller's thread, checks it against the account and writes the
        ''' session file.
        ''' </summary>
        Public Function LoginUserIfNeeded(codeSettings As Object, reloginOnFailedResume As Boolean) As Task
            ' codeSettings and reloginOnFailedResume are ignored, and the Task yields no User,
            ' unlike the library's, which returns the signed-in user.
            _accountPath = Path.Combine(Path.GetDirectoryName(_session.Name), "telegram-account.json")
            _account = JObject.Parse(File.ReadAllText(_accountPath))
            Dim phone = CStr(_account("phone_number"))
            _session.Position = 0
            ' Here the session file holds only the phone number as plain UTF-8, not the library's
            ' session state, and that number alone counts as a resumable session.
            If New StreamReader(_session, Text.Encoding.UTF8, False, 1024, True).ReadToEnd() <> phone Then
                If _config("api_id") <> CStr(_account("api_id")) OrElse _config("api_hash") <> CStr(_account("api_hash")) Then
                    Throw New RpcException("API_ID_INVALID")
                End If
                If _config("phone_number") <> phone Then Throw New RpcException("PHONE_NUMBER_INVALID")
                Dim code = _config("verification_code")
                If String.IsNullOrEmpty(code) Then Throw New RpcException("PHONE_CODE_EMPTY")
                If code <> CStr(_account("code")) Then Throw New RpcException("PHONE_CODE_INVALID")
                Dim password = CStr(_account("password"))
                If Not String.IsNullOrEmpty(password) AndAlso _config("password") <> password Then
                    Throw New RpcException("PASSWORD_HASH_INVALID")
                End If
                Dim saved = Text.Encoding.UTF8.GetBytes(phone)
                _session.SetLength(0)
                _session.Write(saved, 0, saved.Length)
                _session.Flush()
            End If
            _signedIn = True
            Return Task.CompletedTask
        End Function

        ''' <summary>One dialog per channel, group and user of the account, in the file's order.</summary>
        Public Function Messages_GetAllDialogs(folder_id As Integer?) As Task(Of Messages_Dialogs)
            RequireSignIn()
            ' folder_id is ignored here.
            Dim result As New Messages_Dialogs With {.chats = New Dictionary(Of Long, ChatBase), .users = New Dictionary(Of Long, User)}
            Dim dialogs As New List(Of Dialog)
            For Each entry In Entries("channels")
                Dim chn = ToChannel(entry)
                result.chats(chn.id) = chn
                dialogs.Add(New Dialog With {.peer = New PeerChannel With {.channel_id = chn.id}})
            Next
            For Each entry In Entries("groups")
                Dim grp As New Chat With {.id = CLng(entry("id")), .title = CStr(entry("title"))}
                result.chats(grp.id) = grp
                dialogs.Add(New Dialog With {.peer = New PeerChat With {.chat_id = grp.id}})
            Next
            For Each entry In Entries("users")
                Dim usr = ToUser(entry)
                result.users(usr.id) = usr
                dialogs.Add(New Dialog With {.peer = New PeerUser With {.user_id = usr.id}})
            Next
            result.dialogs = dialogs.ToArray()
            Return Task.FromResult(result)
        End Function

        ''' <summary>The peer's messages, newest first, at most limit.</summary>
        Public Function Messages_GetHistory(peer As InputPeer, offset_id As Integer, offset_date As DateTime, add_offset As Integer,
                                            limit As Integer, max_id As Integer, min_id As Integer, hash As Long) As Task(Of Messages_Messages)
            ' Only limit is used here. The offsets, id bounds and hash are ignored, unlike the
            ' library, which pages and filters by them.
            Dim newestFirst = MessagesOf(peer).OrderByDescending(Function(m) CInt(m("id"))).Take(limit)
            Return Task.FromResult(New Messages_Messages With {.messages = newestFirst.Select(AddressOf ToMessage).ToArray()})
        End Function

        ''' <summary>The channel or user whose username this is.</summary>
        Public Function Contacts_ResolveUsername(username As String, referer As String) As Task(Of Contacts_ResolvedPeer)
            RequireSignIn()
            Dim result As New Contacts_ResolvedPeer With {.chats = New Dictionary(Of Long, ChatBase), .users = New Dictionary(Of Long, User)}
            ' referer is ignored, and every matching channel and user lands in the result, while
            ' the library resolves a username to one peer.
            For Each entry In Entries("channels").Where(Function(e) HasUsername(e, username))
                result.chats(CLng(entry("id"))) = ToChannel(entry)
            Next
            For Each entry In Entries("users").Where(Function(e) HasUsername(e, username))
                result.users(CLng(entry("id"))) = ToUser(entry)
            Next
            If result.chats.Count = 0 AndAlso result.users.Count = 0 Then Throw New RpcException("USERNAME_NOT_OCCUPIED")
            Return Task.FromResult(result)
        End Function

        ''' <summary>Appends the text to the peer's messages.</summary>
        Public Function SendMessageAsync(peer As InputPeer, text As String, media As Object, reply_to_msg_id As Integer,
                                         entities As Object, schedule_date As DateTime, preview As LinkPreview) As Task(Of Message)
            Dim target = MessagesOf(peer)
            ' Text is required even when media is given, and media, reply, entities, schedule date
            ' and preview are ignored, while the library sends media with an empty caption.
            If String.IsNullOrEmpty(text) Then Throw New RpcException("MESSAGE_EMPTY")
            Dim sent = Append(target, text, Nothing)
            Save()
            Return Task.FromResult(ToMessage(sent))
        End Function

        ''' <summary>Copies the from_peer's messages with these ids to the to_peer.</summary>
        Public Function Messages_ForwardMessages(from_peer As InputPeer, id As Integer(), random_id As Long(), to_peer As InputPeer) As Task
            Dim source = MessagesOf(from_peer)
            Dim target = MessagesOf(to_peer)
            ' random_id is ignored here.
            Dim originals = id.Select(Function(msgId) source.FirstOrDefault(Function(m) CInt(m("id")) = msgId)).ToList()
            If originals.Contains(Nothing) Then Throw New RpcException("MESSAGE_ID_INVALID")
            For Each original In originals
                Append(target, original("text"), original("media"))
            Next
            Save()
            Return Task.CompletedTask
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            _signedIn = False
            _session.Dispose()
        End Sub

        Private Sub RequireSignIn()
            If Not _signedIn Then Throw New RpcException("AUTH_KEY_UNREGISTERED")
        End Sub

        Private Function Entries(list As String) As JArray
            Return If(TryCast(_account(list), JArray), New JArray())
        End Function

        ' 보낼 곳의 메시지 목록: 채널·사용자는 id와 access_hash가 모두 맞아야 합니다.
        Private Function MessagesOf(peer As InputPeer) As JArray
            RequireSignIn()
            If TypeOf peer Is InputPeerSelf Then Return Entries("saved_messages")
            Dim entry As JToken = Nothing
            Dim failure = "PEER_ID_INVALID"
            If TypeOf peer Is InputPeerChannel Then
                Dim pc = DirectCast(peer, InputPeerChannel)
                entry = Entries("channels").FirstOrDefault(Function(e) CLng(e("id")) = pc.channel_id AndAlso CLng(e("access_hash")) = pc.access_hash)
                failure = "CHANNEL_INVALID"
            ElseIf TypeOf peer Is InputPeerUser Then
                Dim pu = DirectCast(peer, InputPeerUser)
                entry = Entries("users").FirstOrDefault(Function(e) CLng(e("id")) = pu.user_id AndAlso CLng(e("access_hash")) = pu.access_hash)
            ElseIf TypeOf peer Is InputPeerChat Then
                Dim pch = DirectCast(peer, InputPeerChat)
                entry = Entries("groups").FirstOrDefault(Function(e) CLng(e("id")) = pch.chat_id)
            End If
            If entry Is Nothing Then Throw New RpcException(failure)
            If entry("messages") Is Nothing Then entry("messages") = New JArray()
            Return DirectCast(entry("messages"), JArray)
        End Function

        Private Shared Function Append(target As JArray, text As JToken, media As JToken) As JObject
            Dim msg As New JObject()
            msg("id") = If(target.Count = 0, 1, target.Max(Function(m) CInt(m("id"))) + 1)
            msg("text") = text
            If media IsNot Nothing Then msg("media") = media
            target.Add(msg)
            Return msg
        End Function

        Private Sub Save()
            File.WriteAllText(_accountPath, _account.ToString())
        End Sub

        Private Shared Function HasUsername(entry As JToken, username As String) As Boolean
            Return String.Equals(CStr(entry("username")), username, StringComparison.OrdinalIgnoreCase)
        End Function

        Private Shared Function ToChannel(entry As JToken) As Channel
            Return New Channel With {.id = CLng(entry("id")), .access_hash = CLng(entry("access_hash")),
                                     .title = CStr(entry("title")), .username = CStr(entry("username"))}
        End Function

        Private Shared Function ToUser(entry As JToken) As User
            Return New User With {.id = CLng(entry("id")), .access_hash = CLng(entry("access_hash")),
                                  .username = CStr(entry("username")), .first_name = CStr(entry("first_name"))}
        End Function

        Private Shared Function ToMessage(entry As JToken) As Message
            Dim media = CStr(entry("media"))
            Return New Message With {.id = CInt(entry("id")), .message = CStr(entry("text")),
                                     .media = If(String.IsNullOrEmpty(media), Nothing, New MessageMedia With {.name = media})}
        End Function
    End Class
End Namespace
