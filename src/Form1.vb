Imports System.Threading
Imports System.IO
Imports Newtonsoft.Json
Imports TL
Imports WTelegram

''' <summary>
''' Form1 holds all of the program's state: the Telegram client, the list of send plans and the
''' licence session values. Form1_Load restores saved inputs, starts the session check and loads
''' plans from disk. Button10 signs in and fills ComboBox3 with chats. Button4 fills ComboBox2 with
''' saved messages, Button3 copies a chosen one into ListView1, and Button6 turns the checked
''' ListView1 rows and the chosen chat into a SendPlan. FormClosing writes settings and plans back
''' to disk.
''' </summary>
Public Class Form1


    ''' <summary>
    ''' Stays Nothing until Button10 builds it, and every Telegram handler checks this first. It is
    ''' assigned before the login await, so it is already non-Nothing if that login then throws.
    ''' </summary>
    Private _client As Client
    ''' <summary>
    ''' Set by Button10 to a file beside the executable and handed to WTelegram through the
    ''' "session_pathname" config key, so the sign-in persists between runs.
    ''' </summary>
    Private _sessionPath As String

    ''' <summary>
    ''' One generator, seeded once when the form is built, and shared by every RandLong call.
    ''' </summary>
    Private ReadOnly _rand As New Random()

    ''' <summary>
    ''' Reads the "id" member late-bound through CallByName, so the same helper serves the Channel,
    ''' Chat and User objects passed to it. It converts the result to Long and throws if the member
    ''' is absent.
    ''' </summary>
    Private Function GetId(obj As Object) As Long
        Return CallByName(obj, "id", CallType.Get)
    End Function

    ''' <summary>
    ''' Same late-bound read as GetId, for "access_hash". It is only called on Channel and User
    ''' objects, because basic Chat peers carry no hash.
    ''' </summary>
    Private Function GetAccessHash(obj As Object) As Long
        Return CallByName(obj, "access_hash", CallType.Get)
    End Function

    ''' <summary>
    ''' Returns "" for Nothing, the string unchanged when it fits, and otherwise the first n
    ''' characters with no ellipsis. For example, a 50-character text with n = 40 gives its first 40
    ''' characters.
    ''' </summary>
    Private Function Trunc(s As String, n As Integer) As String
        If s Is Nothing Then Return ""
        If s.Length <= n Then Return s
        Return s.Substring(0, n)
    End Function

    ''' <summary>
    ''' Fills 8 random bytes and reinterprets them as an Int64 in machine byte order, so any value
    ''' in the full signed range can come back, negatives included.
    ''' </summary>
    Private Function RandLong() As Long
        Dim buf(7) As Byte
        _rand.NextBytes(buf)
        Return BitConverter.ToInt64(buf, 0)
    End Function

    ''' <summary>
    ''' A Windows Forms timer, so its ticks run on the UI thread. Button11 starts and stops it, and
    ''' its Enabled flag is what Button11 checks to avoid starting it twice.
    ''' </summary>
    Private WithEvents _sendTimer As New System.Windows.Forms.Timer() With {.Interval = 1000} ' 1초마다 체크
    ''' <summary>
    ''' In-memory schedules. Each ListView2 row's Tag points at the same SendPlan instance, which is
    ''' how Button5 finds the plan to remove by reference.
    ''' </summary>
    Private _plans As New List(Of SendPlan)


#Region "프로그램 로그인"

    ' 프로그램 실행 전, 로그인 시 프로퍼티에 값 반영
    Public Property [LoginId] As String
    Public Property [ProgramId] As Integer
    Public Property [SessionToken] As String
    ''' <summary>
    ''' Nothing means Form1_Load shows "만료일 없음". CheckSession overwrites it whenever the server
    ''' returns a date it can parse.
    ''' </summary>
    Public Property [ExpireDate] As DateTime?
    ''' <summary>
    ''' Set True only when a session check fails, so FormClosing knows Timer1 has already been
    ''' disabled.
    ''' </summary>
    Private _closing As Boolean = False

    ''' <summary>
    ''' Runs every 15 seconds. On failure it disables Timer1 before closing, so no further check can
    ''' fire while the form shuts down.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Dim Mes = ""
        Dim CheckResult As Boolean = CheckSession(Mes)
        If CheckResult = False Then
            Timer1.Enabled = False
            _closing = True
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Posts a "Session" request and reads a reply of the form "true｜&lt;date&gt;" or
    ''' "false｜&lt;reason&gt;", split on the full-width vertical bar. It returns True only when the
    ''' first segment is "true". Any exception also yields False, which makes Timer1_Tick close the
    ''' form.
    ''' </summary>
    Private Function CheckSession(ByRef [message] As String) As Boolean
        Try
            Dim req As New ApiClient.UserApiRequest() With {
            .type = "Session",
            .id = Me.LoginId,
            .programId = Me.ProgramId,
            .sessionToken = Me.SessionToken
        }

            Dim response As String = ApiClient.PostJson("Session", req)
            ' Removes every double quote after trimming, so a reply wrapped in quotes as a JSON
            ' string is reduced to bare text before splitting.
            response = response.Trim().Replace("""", "")

            Dim segments() As String = response.Split("｜"c)

            If segments.Length = 0 Then
                [message] = "서버 응답이 올바르지 않습니다."
                Return False
            End If

            ' The comparison ignores case, so "TRUE" passes. Any other first segment, including
            ' "1" or an empty one, counts as failure.
            Dim success As Boolean = segments(0).Equals("true", StringComparison.OrdinalIgnoreCase)

            If Not success Then
                ' Unwraps a "msg(...)" reason: for "msg(abc)", of length 8, Substring(4, 3) gives
                ' "abc". A second segment in any other shape is used as is, and with no second
                ' segment a fixed text is used.
                If segments.Length >= 2 AndAlso segments(1).StartsWith("msg(") AndAlso segments(1).EndsWith(")") Then
                    [message] = segments(1).Substring(4, segments(1).Length - 5)
                ElseIf segments.Length >= 2 Then
                    [message] = segments(1)
                Else
                    [message] = "세션이 유효하지 않습니다."
                End If
                Return False
            End If

            ' 2) 인증 성공 → 만료일 있으면 저장 후 표시
            If segments.Length >= 2 Then
                ' A second segment on success is optional. If it does not parse with the invariant
                ' culture, ExpireDate and Label4 keep their old values and the check still returns
                ' True.
                Dim rawDatetime As String = segments(1)
                Dim dtValue As DateTime
                If DateTime.TryParse(rawDatetime, System.Globalization.CultureInfo.InvariantCulture, Global.System.Globalization.DateTimeStyles.None, dtValue) Then
                    ExpireDate = dtValue
                    ' Timer1 is a Windows Forms timer, so this runs on the UI thread and can set
                    ' the label directly.
                    Label4.Text = dtValue.ToString("yyyy-MM-dd HH:mm:ss")

                End If
            End If

            Return True

        Catch ex As Exception
            ' Network or server errors end up here and are treated the same as an invalid session.
            [message] = "세션 확인 중 오류가 발생했습니다: " & ex.Message
            Return False
        End Try
    End Function

#End Region

#Region "저장/로드 함수"

    ' Plan 리스트를 실행 폴더의 SendPlans.json 파일로 저장
    Private ReadOnly PlansFilePath As String =
        Path.Combine(Application.StartupPath, "SendPlans.json")

    Private _isSending As Boolean = False

    ' 저장용 Peer 정보
    Private Class PeerDto
        ''' <summary>
        ''' Only the ids that match PeerType are filled. Channel and user entries carry an id plus
        ''' AccessHash, chat entries only ChatId, and "unknown" entries carry none.
        ''' </summary>
        Public Property PeerType As String
        Public Property ChannelId As Long?
        Public Property UserId As Long?
        Public Property ChatId As Long?
        Public Property AccessHash As Long?
    End Class

    ' 저장용 발송 계획
    Private Class SendPlanDto
        ''' <summary>
        ''' Mirrors SendPlan with TargetPeer replaced by the flat PeerDto, so the file holds only
        ''' strings and numbers. BuildPeerFromDto rebuilds the concrete InputPeer on load.
        ''' </summary>
        Public Property Peer As PeerDto
        Public Property TargetTitle As String
        ''' <summary>
        ''' Each SavedItem is stored as Kind, Display and MsgId only, which means the file keeps a
        ''' saved message's id and label, not its content.
        ''' </summary>
        Public Property Items As List(Of SavedItem)
        Public Property IntervalMinutes As Integer
        Public Property Memo As String
        Public Property NextSend As DateTime
    End Class

    ' Plan 리스트를 JSON 직렬화 가능한 DTO로 변환하여 파일에 저장
    Private Sub SavePlans()
        ' Called from Button5 after a deletion and from FormClosing. Button6 does not call it, so
        ' a newly added plan reaches the file only through one of those two.
        Try
            ' 1) DTO 리스트 준비
            Dim plansDto As New List(Of SendPlanDto)
            For Each sp As SendPlan In _plans
                ' 2) Peer 필드를 단순 문자열+숫자로 변환
                Dim peerDto As New PeerDto()
                ' Peer kinds other than these three are stored as "unknown" with no ids, and
                ' BuildPeerFromDto turns them back into Nothing.
                If TypeOf sp.TargetPeer Is InputPeerChannel Then
                    Dim pc = DirectCast(sp.TargetPeer, InputPeerChannel)
                    peerDto.PeerType = "channel"
                    peerDto.ChannelId = pc.channel_id
                    peerDto.AccessHash = pc.access_hash
                ElseIf TypeOf sp.TargetPeer Is InputPeerUser Then
                    Dim pu = DirectCast(sp.TargetPeer, InputPeerUser)
                    peerDto.PeerType = "user"
                    peerDto.UserId = pu.user_id
                    peerDto.AccessHash = pu.access_hash
                ElseIf TypeOf sp.TargetPeer Is InputPeerChat Then
                    Dim pch = DirectCast(sp.TargetPeer, InputPeerChat)
                    peerDto.PeerType = "chat"
                    ' Basic groups have no access hash, so AccessHash stays Nothing for "chat"
                    ' entries.
                    peerDto.ChatId = pch.chat_id
                Else
                    peerDto.PeerType = "unknown"
                End If

                ' 3) DTO에 복사 (항목 리스트 포함)
                Dim dto As New SendPlanDto() With {
                .Peer = peerDto,
                .TargetTitle = sp.TargetTitle,
                .Items = sp.Items,              ' List(Of SavedItem)  ← 저장
                .IntervalMinutes = sp.IntervalMinutes,
                .Memo = sp.Memo,
                .NextSend = sp.NextSend
            }
                plansDto.Add(dto)
            Next

            ' 4) 직렬화 → 파일 쓰기
            Dim json As String = JsonConvert.SerializeObject(plansDto, Formatting.Indented)
            ' Rewrites the whole file on every save. The UTF-8 encoding used here matches the one
            ' LoadPlans reads with.
            File.WriteAllText(PlansFilePath, json, System.Text.Encoding.UTF8)

        Catch ex As Exception
            MessageBox.Show("계획 저장 실패: " & ex.Message)
        End Try
    End Sub

    ' DTO → InputPeer 로 복원
    Private Function BuildPeerFromDto(peerDto As PeerDto) As TL.InputPeer
        ' Returns Nothing for a missing DTO, an unrecognised PeerType, or a missing required id.
        ' For example, {PeerType "user", UserId 5, AccessHash Nothing} gives Nothing. LoadPlans
        ' still adds such a plan, with TargetPeer left Nothing.
        If peerDto Is Nothing Then Return Nothing
        Select Case peerDto.PeerType
            Case "channel"
                If peerDto.ChannelId IsNot Nothing AndAlso peerDto.AccessHash IsNot Nothing Then
                    Return New InputPeerChannel(peerDto.ChannelId.Value, peerDto.AccessHash.Value)
                End If
            Case "user"
                If peerDto.UserId IsNot Nothing AndAlso peerDto.AccessHash IsNot Nothing Then
                    Return New InputPeerUser(peerDto.UserId.Value, peerDto.AccessHash.Value)
                End If
            Case "chat"
                If peerDto.ChatId IsNot Nothing Then
                    Return New InputPeerChat(peerDto.ChatId.Value)
                End If
        End Select
        Return Nothing
    End Function

    ' 파일에서 JSON 역직렬화 후 Plan 리스트를 다시 구성
    Private Sub LoadPlans()
        Try
            ' Clears both the list and the grid first, so calling this again does not duplicate
            ' rows. If the file is absent, the form simply starts with no plans.
            _plans.Clear()
            ListView2.Items.Clear()

            If Not File.Exists(PlansFilePath) Then
                ' 파일 없으면 빈 상태로 시작
                Return
            End If

            ' 1) 파일 읽기
            Dim json As String = File.ReadAllText(PlansFilePath, System.Text.Encoding.UTF8)

            ' 2) DTO 리스트로 역직렬화
            Dim plansDto As List(Of SendPlanDto) = JsonConvert.DeserializeObject(Of List(Of SendPlanDto))(json)
            ' A file whose JSON is the literal null deserialises to Nothing, and no plans are
            ' loaded.
            If plansDto Is Nothing Then Return

            ' 3) DTO → 실제 SendPlan 객체로 변환
            For Each dto As SendPlanDto In plansDto
                Dim peer As TL.InputPeer = BuildPeerFromDto(dto.Peer)

                ' NextSend is restored exactly as stored, so a time that has passed while the
                ' program was closed stays in the past.
                Dim sp As New SendPlan() With {
                .TargetPeer = peer,
                .TargetTitle = dto.TargetTitle,
                .Items = dto.Items,              ' List(Of SavedItem) ← 채워짐
                .IntervalMinutes = dto.IntervalMinutes,
                .Memo = dto.Memo,
                .NextSend = dto.NextSend
            }
                _plans.Add(sp)

                ' 보내는 개수 라벨
                Dim count As Integer = 0
                ' Items can be Nothing when the stored plan lacks that property, and the row then
                ' shows 0 items.
                If sp.Items IsNot Nothing Then count = sp.Items.Count

                ' The row layout matches Button6: a blank checkbox column, then title, item count,
                ' interval and memo, with Tag holding the plan so Button5 can map the row back.
                Dim lvi As New ListViewItem("")
                lvi.SubItems.Add(sp.TargetTitle)
                lvi.SubItems.Add($"항목 {count}개")
                lvi.SubItems.Add(sp.IntervalMinutes.ToString())
                lvi.SubItems.Add(sp.Memo)
                lvi.Tag = sp
                ListView2.Items.Add(lvi)
            Next

        Catch ex As Exception
            ' If a later entry throws, the plans added before the error stay in both _plans and
            ' ListView2.
            MessageBox.Show("계획 불러오기 실패: " & ex.Message)
        End Try
    End Sub

#End Region

#Region "화면 초기화"

    ' 언어 ComboBox에 담을 아이템
    Public Class LanguageItem
        ''' <summary>
        ''' ToString returns DisplayName, so the item reads correctly in any list even without a
        ''' DisplayMember.
        ''' </summary>
        Property DisplayName As String
        Property CultureCode As String
        Public Overrides Function ToString() As String
            Return DisplayName
        End Function
    End Class


    ''' <summary>
    ''' TextBox4, TextBox5 and TextBox13 feed the api_id, api_hash and phone number to Button10.
    ''' TextBox10 and TextBox11 feed the Button8 test send. All five are restored from My.Settings
    ''' here and written back in FormClosing.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TextBox4.Text = My.Settings.textbox4
        TextBox5.Text = My.Settings.textbox5
        TextBox10.Text = My.Settings.textbox10
        TextBox11.Text = My.Settings.textbox11
        TextBox13.Text = My.Settings.textbox13

        Dim langs As New List(Of LanguageItem) From {
        New LanguageItem With {.DisplayName = "한국어", .CultureCode = "ko-KR"},
        New LanguageItem With {.DisplayName = "English", .CultureCode = "en-US"}
    }

        ' Button7 casts SelectedItem back to LanguageItem, so the data source must contain only
        ' LanguageItem objects.
        ComboBox1.DataSource = langs
        ComboBox1.DisplayMember = "DisplayName"
        ComboBox1.ValueMember = "CultureCode"


        ' Panels are switched by moving the inactive ones to (1850, 1200), well outside the form's
        ' area, rather than hiding them. The radio-button handlers follow the same pattern.
        Panel_Home.Location = New Point(185, 12)
        Panel_Setting.Location = New Point(1850, 1200)
        Panel_Sending.Location = New Point(1850, 1200)


        Label4.Text = Date.Now


        With ListView1
            .View = View.Details
            .CheckBoxes = True
            ' Headers are renamed only when the designer created enough columns: ListView1 has 3
            ' and ListView2 has 5.
            If .Columns.Count >= 3 Then
                .Columns(0).Text = ""
                .Columns(1).Text = "내용/이미지"
                .Columns(2).Text = "구분"
            End If
        End With

        With ListView2
            .View = View.Details
            .CheckBoxes = True
            If .Columns.Count >= 5 Then
                .Columns(0).Text = ""
                .Columns(1).Text = "대상 채팅방"
                .Columns(2).Text = "사용할 내용들"
                .Columns(3).Text = "발송주기(분)"
                .Columns(4).Text = "메모"
            End If
        End With

        Label2.Text = LoginId
        If ExpireDate.HasValue Then
            Label4.Text = ExpireDate.Value.ToString("yyyy-MM-dd HH:mm:ss")
        Else
            Label4.Text = "만료일 없음"
        End If


        ' 15000 ms, so the first session check runs 15 seconds after load, not at load.
        Timer1.Interval = 15000
        Timer1.Enabled = True

        ' Runs after ListView2's columns are set up, because it fills rows into that grid.
        LoadPlans()
    End Sub

    ''' <summary>
    ''' Shutdown order: save the inputs, save the plans, dispose the client, stop Timer1 unless the
    ''' failed check already did, tell the server the session is "Closed", then dispose the form and
    ''' end the process.
    ''' </summary>
    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        My.Settings.textbox4 = TextBox4.Text
        My.Settings.textbox5 = TextBox5.Text
        My.Settings.textbox10 = TextBox10.Text
        My.Settings.textbox11 = TextBox11.Text
        My.Settings.textbox13 = TextBox13.Text
        My.Settings.Save()
        SavePlans()

        Try
            ' Disposing closes the Telegram connection. Errors are ignored so the rest of shutdown
            ' still runs.
            _client?.Dispose()
        Catch
        End Try

        If _closing = False Then Timer1.Enabled = False

        Try
            Dim req As New ApiClient.UserApiRequest() With {
            .type = "Closed",
            .id = Me.LoginId,
            .programId = Me.ProgramId,
            .sessionToken = Me.SessionToken
        }
            ' Same endpoint as CheckSession but with type "Closed". The reply and any error are
            ' ignored.
            Dim response As String = ApiClient.PostJson("Session", req)
        Catch ex As Exception
        End Try

        ' Dispose followed by End stops the whole process immediately, so nothing queued after
        ' this handler gets to run.
        Me.Dispose()
        End
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Re-applies the form's resources for the current UI culture. ApplyResources sets every
    ''' property stored under a control's name, not only its text.
    ''' </summary>
    Private Sub UpdateUI()
        ' 현재 Culture로 로드한 리소스를 Form에 적용
        Dim resources As New System.ComponentModel.ComponentResourceManager(Me.GetType())
        resources.ApplyResources(Me, "$this")

        ' Covers the form's direct children here and hands each one to UpdateChildControls, so
        ' nested controls inside panels and group boxes are reached too.
        For Each ctrl As Control In Me.Controls
            resources.ApplyResources(ctrl, ctrl.Name)
            UpdateChildControls(ctrl, resources)
        Next
    End Sub

    ' 자식 컨트롤도 재귀적으로 처리
    Private Sub UpdateChildControls(parent As Control,
                                resources As ComponentModel.ComponentResourceManager)
        ' Walks depth-first, applying a control's resources before descending into its children.
        For Each ctrl As Control In parent.Controls
            resources.ApplyResources(ctrl, ctrl.Name)
            If ctrl.HasChildren Then
                UpdateChildControls(ctrl, resources)
            End If
        Next
    End Sub

    ''' <summary>
    ''' CheckedChanged fires both when a button is checked and when it is unchecked. The checked
    ''' button moves its own panel to (185, 12) and turns bold at 10 pt, while the one losing the
    ''' check returns to 9 pt regular.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        If RadioButton1.Checked = True Then
            Panel_Home.Location = New Point(185, 12)
            Panel_Setting.Location = New Point(1850, 1200)
            Panel_Sending.Location = New Point(1850, 1200)

            RadioButton1.Font = New Font(RadioButton1.Font.FontFamily, 10.0F, System.Drawing.FontStyle.Bold)
        Else
            RadioButton1.Font = New Font(RadioButton1.Font.FontFamily, 9.0F, FontStyle.Regular)
        End If
    End Sub

    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged
        If RadioButton2.Checked = True Then
            Panel_Home.Location = New Point(1850, 1200)
            Panel_Setting.Location = New Point(185, 12)
            Panel_Sending.Location = New Point(1850, 1200)

            RadioButton2.Font = New Font(RadioButton2.Font.FontFamily, 10.0F, System.Drawing.FontStyle.Bold)

        Else
            RadioButton2.Font = New Font(RadioButton2.Font.FontFamily, 9.0F, FontStyle.Regular)
        End If
    End Sub

    Private Sub RadioButton3_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton3.CheckedChanged
        If RadioButton3.Checked = True Then
            Panel_Home.Location = New Point(1850, 1200)
            Panel_Setting.Location = New Point(1850, 1200)
            Panel_Sending.Location = New Point(185, 12)

            RadioButton3.Font = New Font(RadioButton3.Font.FontFamily, 10.0F, System.Drawing.FontStyle.Bold)

        Else
            RadioButton3.Font = New Font(RadioButton2.Font.FontFamily, 9.0F, FontStyle.Regular)
        End If
    End Sub

    ' ListView1 전체에 대해 CheckBox1의 상태와 동일하게 체크 상태를 설정합니다.
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        ' Copies CheckBox1's state onto every current ListView1 row. Rows added afterwards start
        ' unchecked.
        For i As Integer = 0 To ListView1.Items.Count - 1
            ListView1.Items(i).Checked = CheckBox1.Checked
        Next
    End Sub

    ' 선택한 언어로 화면 리소스를 다시 적용
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        ' ComboBox1 always holds the two LanguageItem entries set in Form1_Load, so SelectedItem
        ' is one of them here.
        Dim lang = DirectCast(ComboBox1.SelectedItem, LanguageItem)
        Dim culture As New System.Globalization.CultureInfo(lang.CultureCode)
        ' Only the UI culture of the current UI thread changes, which is the culture the resource
        ' manager in UpdateUI reads.
        Thread.CurrentThread.CurrentUICulture = culture
        UpdateUI()
        If _sendTimer.Enabled Then Button11.Text = If(Button11.Text = "Start", "Stop", "작업중지")
        ' Re-selects the home tab after the resource pass, so the panel-positioning handler runs
        ' again.
        RadioButton1.Checked = True
    End Sub


#End Region

#Region "텔레그램 연결"

    ' 텔레그램 로그인 후 채팅방 목록을 불러옵니다.
    Private Async Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        ' WTelegram calls the config lambda for each setting it needs. The SMS code and the
        ' two-step password are asked for through InputBox only when the server requires them, and
        ' Nothing hands any other key back to the library. After a successful login the chat list
        ' is loaded.
        Try
            Dim apiId = TextBox4.Text.Trim()
            Dim apiHash = TextBox5.Text.Trim()
            Dim phone = TextBox13.Text.Trim()
            ' Because the session file is reused across runs, a later login can complete without
            ' asking for a code again.
            _sessionPath = Path.Combine(Application.StartupPath, "wtelegram.session")

            _client?.Dispose()
            _client = New Client(Function(what As String) As String
                                     Select Case what
                                         Case "api_id" : Return apiId
                                         Case "api_hash" : Return apiHash
                                         Case "phone_number" : Return phone
                                         Case "verification_code" : Return InputBox("SMS 인증코드 입력", "인증코드", "")
                                         Case "password" : Return InputBox("2단계 인증 비밀번호 입력", "비밀번호", "")
                                         Case "session_pathname" : Return _sessionPath
                                         Case Else : Return Nothing
                                     End Select
                                 End Function, Nothing)

            Await _client.LoginUserIfNeeded(Nothing, True)
            MessageBox.Show("로그인 성공!")

            Await LoadDialogsToComboBox3()
        Catch ex As Exception
            MessageBox.Show("로그인 실패: " & ex.Message)
        End Try
    End Sub

    ' 대화방 목록을 ComboBox3에 채웁니다.
    Private Async Function LoadDialogsToComboBox3() As Task
        ' Field values are read by reflection, so the same code handles whichever Messages_Dialogs
        ' shape is returned. Each dialog's peer is looked up by id in the chats or users
        ' dictionary, and its title or name is read late-bound.
        Try
            If _client Is Nothing Then
                MessageBox.Show("먼저 로그인을 하세요!")
                Return
            End If

            ComboBox3.Items.Clear()

            Dim dialogs As Messages_Dialogs = Await _client.Messages_GetAllDialogs(Nothing)
            Dim dialogsType = dialogs.GetType()
            Dim dialogList = DirectCast(dialogsType.GetField("dialogs").GetValue(dialogs), IEnumerable)
            Dim chats = DirectCast(dialogsType.GetField("chats").GetValue(dialogs), IDictionary)
            Dim users = DirectCast(dialogsType.GetField("users").GetValue(dialogs), IDictionary)

            For Each dlg In dialogList
                If dlg Is Nothing Then Continue For

                Dim peerField = dlg.GetType().GetField("peer")
                If peerField Is Nothing Then Continue For

                Dim peer = peerField.GetValue(dlg)
                If peer Is Nothing Then Continue For

                ' A channel peer becomes InputPeerChannel(id, hash), a basic group becomes
                ' InputPeerChat(id), and a user becomes InputPeerUser(id, hash). When the
                ' looked-up entry is missing or of another type, the dialog is skipped.
                If TypeOf peer Is PeerChannel Then
                    Dim channelId As Long = DirectCast(peer, PeerChannel).channel_id
                    Dim chn = TryCast(chats(channelId), Channel)
                    If chn Is Nothing Then Continue For

                    Dim chnPeer As New InputPeerChannel(GetId(chn), GetAccessHash(chn))
                    Dim chnTitle As String = CStr(CallByName(chn, "title", CallType.Get))
                    ComboBox3.Items.Add(New ChatItem With {
                        .Text = $"[채널/그룹] {chnTitle} (ID:{GetId(chn)})",
                        .Peer = chnPeer
                    })
                ElseIf TypeOf peer Is PeerChat Then
                    Dim chatId As Long = DirectCast(peer, PeerChat).chat_id
                    Dim grp = TryCast(chats(chatId), Chat)
                    If grp Is Nothing Then Continue For

                    Dim grpPeer As New InputPeerChat(GetId(grp))
                    Dim grpTitle As String = CStr(CallByName(grp, "title", CallType.Get))
                    ComboBox3.Items.Add(New ChatItem With {
                        .Text = $"[구형그룹] {grpTitle} (ID:{GetId(grp)})",
                        .Peer = grpPeer
                    })
                ElseIf TypeOf peer Is PeerUser Then
                    Dim userId As Long = DirectCast(peer, PeerUser).user_id
                    Dim usr = TryCast(users(userId), User)
                    If usr Is Nothing Then Continue For

                    Dim uname = TryCast(CallByName(usr, "username", CallType.Get), String)
                    Dim firstName = TryCast(CallByName(usr, "first_name", CallType.Get), String)
                    ' Uses the username when it is non-blank, else first_name, else "(이름없음)". For
                    ' example, an empty username with first name "A" shows "A".
                    Dim display As String = If(String.IsNullOrWhiteSpace(uname), If(firstName, "(이름없음)"), uname)

                    Dim usrPeer As New InputPeerUser(GetId(usr), GetAccessHash(usr))
                    ComboBox3.Items.Add(New ChatItem With {
                        .Text = $"[개인] {display} (ID:{GetId(usr)})",
                        .Peer = usrPeer
                    })
                End If
            Next

            ' The placeholder keeps SelectedIndex 0 valid when no dialogs match. Button6 rejects
            ' it because its Peer is Nothing.
            If ComboBox3.Items.Count = 0 Then
                ComboBox3.Items.Add(New ChatItem With {.Text = "대화방 없음", .Peer = Nothing})
            End If
            ComboBox3.SelectedIndex = 0
        Catch ex As Exception
            ' ex.ToString includes the stack trace, not just the message.
            MessageBox.Show("목록 불러오기 실패: " & ex.ToString())
        End Try
    End Function

    ' 테스트 메시지 발송
    Private Async Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        ' Sends to the target in TextBox10, with TextBox11 as its access hash. If TextBox12 is
        ' blank, a fixed test text is sent instead.
        Try
            If _client Is Nothing Then
                MessageBox.Show("먼저 로그인을 하세요!")
                Return
            End If

            Dim target = TextBox10.Text.Trim()
            Dim hash = TextBox11.Text.Trim()
            Dim msg = TextBox12.Text.Trim()
            If String.IsNullOrWhiteSpace(msg) Then msg = "자동 메시지 테스트"

            Dim ok As Boolean = Await SendTelegramText(target, hash, msg)
            If ok Then MessageBox.Show("메시지 발송 완료!")
        Catch ex As Exception
            MessageBox.Show("발송 실패: " & ex.Message)
        End Try
    End Sub

    ' @username 또는 숫자 id(+access_hash)로 텍스트 메시지를 보냅니다.
    Private Async Function SendTelegramText(targetInput As String, accessHash As String, message As String) As Task(Of Boolean)
        ' "@name" is resolved through Contacts_ResolveUsername, and the first Channel among the
        ' returned chats becomes the target. A numeric input is always treated as a channel id
        ' paired with the given hash. Returns True only after SendMessageAsync completes.
        Try
            If _client Is Nothing Then Return False

            Dim target As InputPeer = Nothing

            If targetInput.StartsWith("@") Then
                Dim resolved = Await _client.Contacts_ResolveUsername(targetInput.Substring(1), Nothing)
                Dim chn = TryCast(resolved.chats?.Values.FirstOrDefault(Function(x) TypeOf x Is Channel), Channel)
                If chn Is Nothing Then
                    MessageBox.Show("채널/그룹을 찾지 못했습니다.")
                    Return False
                End If
                target = New InputPeerChannel(GetId(chn), GetAccessHash(chn))
            ElseIf IsNumeric(targetInput) Then
                If String.IsNullOrWhiteSpace(accessHash) Then
                    MessageBox.Show("id 입력 시 access_hash도 필요합니다.")
                    Return False
                End If
                ' For example, "12345" with hash "678" becomes InputPeerChannel(12345, 678). A
                ' non-numeric hash makes CLng throw, which the Catch below reports.
                target = New InputPeerChannel(CLng(targetInput), CLng(accessHash))
            Else
                MessageBox.Show("username은 @, id는 숫자.")
                Return False
            End If

            Await _client.SendMessageAsync(target, message, Nothing, 0, Nothing, Date.MinValue, Client.LinkPreview.BelowText)
            Return True
        Catch ex As Exception
            MessageBox.Show("발송 실패: " & ex.Message)
            Return False
        End Try
    End Function

    ' 저장된 메시지(Saved Messages)에서 최근 200개를 불러와 ComboBox2에 채웁니다.
    Private Async Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ' Reads the newest 200 messages of InputPeerSelf, the account's own Saved Messages. The
        ' messages field is read by reflection so any returned history shape works.
        Try
            If _client Is Nothing Then
                MessageBox.Show("먼저 로그인을 하세요!")
                Return
            End If

            ComboBox2.Items.Clear()

            Dim hist = Await _client.Messages_GetHistory(New InputPeerSelf(), 0, Date.MinValue, 0, 200, 0, 0, 0)
            Dim msgs = DirectCast(hist.GetType().GetField("messages").GetValue(hist), IEnumerable)

            For Each obj In msgs
                Dim bm = TryCast(obj, TL.Message)
                ' Entries that are not TL.Message, such as service messages, are skipped.
                If bm Is Nothing Then Continue For

                Dim txt = If(bm.message, "").Trim()
                Dim msgId As Integer = CInt(CallByName(bm, "id", CallType.Get))

                ' Text-only messages with empty text are skipped. Media messages are always
                ' listed, captioned with their first 40 characters or "미디어".
                If bm.media Is Nothing Then
                    ' 순수 텍스트
                    If txt <> "" Then
                        ComboBox2.Items.Add(New SavedItem With {
                            .Kind = SavedKind.Text,
                            .Display = $"[텍스트] {Trunc(txt, 40)}",
                            .MsgId = msgId
                        })
                    End If
                Else
                    ' 미디어(이미지·파일 등)
                    Dim caption = If(txt <> "", Trunc(txt, 40), "미디어")
                    ComboBox2.Items.Add(New SavedItem With {
                        .Kind = SavedKind.Media,
                        .Display = $"[미디어] {caption}",
                        .MsgId = msgId
                    })
                End If
            Next

            If ComboBox2.Items.Count > 0 Then ComboBox2.SelectedIndex = 0
            Label5.Text = $"불러온 항목: {ComboBox2.Items.Count}개"
        Catch ex As Exception
            MessageBox.Show("불러오기 실패: " & ex.Message)
        End Try
    End Sub

#End Region

#Region "내용작성 (Sending)"

    ' ComboBox2에 담을 아이템: 텍스트 또는 미디어
    Private Enum SavedKind
        ''' <summary>
        ''' Stored as numbers in the plans file (Text = 0, Media = 1), so reordering these members
        ''' changes the meaning of plans already saved.
        ''' </summary>
        Text
        Media
    End Enum

    ' ComboBox2에 담을 아이템 클래스
    Private Class SavedItem
        ''' <summary>
        ''' One instance travels from ComboBox2 into a ListView1 row's Tag and from there into
        ''' SendPlan.Items, so all three places share the same object.
        ''' </summary>
        Property Kind As SavedKind
        Property Display As String
        Property MsgId As Integer
        Public Overrides Function ToString() As String
            Return Display
        End Function
    End Class

    ' 채팅방 콤보박스 아이템
    Private Class ChatItem
        ''' <summary>
        ''' Text doubles as the plan's TargetTitle, including the kind prefix and ID.
        ''' </summary>
        Property Text As String
        Property Peer As TL.InputPeer
        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    ' 자동발송 계획 모델
    Private Class SendPlan
        ''' <summary>타깃 채팅방</summary>
        Public Property TargetPeer As TL.InputPeer

        ''' <summary>타깃 제목 (표시용)</summary>
        Public Property TargetTitle As String

        ''' <summary>발송할 항목 목록</summary>
        Public Property Items As List(Of SavedItem)

        Public Property IntervalMinutes As Integer
        Public Property Memo As String
        ''' <summary>
        ''' Button6 sets this to the creation time, so a new plan is due at once. LoadPlans restores
        ''' it from the file.
        ''' </summary>
        Public Property NextSend As DateTime
    End Class


    ' ComboBox2에서 선택된 항목을 ListView1에 추가
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' No duplicate check: the same SavedItem can be added to ListView1 more than once.
        Dim sel = TryCast(ComboBox2.SelectedItem, SavedItem)
        If sel Is Nothing Then
            MessageBox.Show("추가할 항목이 없습니다.")
            Return
        End If
        Dim lvi As New ListViewItem("")
        lvi.SubItems.Add(sel.Display)
        lvi.SubItems.Add(If(sel.Kind = SavedKind.Text, "텍스트", "이미지/미디어"))
        lvi.Tag = sel
        ListView1.Items.Add(lvi)
    End Sub


    ' ListView1에서 체크된 항목 삭제
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' The checked rows are gathered into a separate list first, so removing them does not
        ' disturb the enumeration of Items.
        Dim toRemove = ListView1.Items.Cast(Of ListViewItem).
                       Where(Function(x) x.Checked).ToList()
        For Each itm In toRemove
            ListView1.Items.Remove(itm)
        Next
    End Sub

#Region "발송 계획 추가 (ComboBox3 + NumericUpDown1)"

    ''' <summary>
    ''' Requires a client, a chat with a real peer, an interval above zero and at least one checked
    ''' ListView1 row. The plan goes into memory and onto ListView2 only.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Try
            If _client Is Nothing Then
                MessageBox.Show("먼저 로그인을 하세요!")
                Return
            End If

            ' 1) 선택된 채팅방
            Dim chatSel = TryCast(ComboBox3.SelectedItem, ChatItem)
            If chatSel Is Nothing OrElse chatSel.Peer Is Nothing Then
                MessageBox.Show("대상 채팅방을 선택하세요.")
                Return
            End If

            ' 2) 발송주기(분) - NumericUpDown
            Dim intervalMin = CInt(NumericUpDown1.Value)
            ' NumericUpDown1 has a minimum of 1 and a maximum of 100000, so this guard normally
            ' passes.
            If intervalMin <= 0 Then
                MessageBox.Show("발송주기(분) 확인.")
                Return
            End If

            ' 3) 메모
            Dim memo = TextBox9.Text.Trim()

            ' 4) 체크된 SavedItem 수집
            Dim selectedSaved = ListView1.Items.Cast(Of ListViewItem).
            Where(Function(x) x.Checked).
            Select(Function(x) DirectCast(x.Tag, SavedItem)).ToList()
            ' Every ListView1 row comes from Button3, so each Tag holds a SavedItem.
            If selectedSaved.Count = 0 Then
                MessageBox.Show("내용작성에서 보낼 항목을 체크하세요.")
                Return
            End If

            ' 5) 계획 생성
            Dim plan As New SendPlan() With {
                    .TargetPeer = chatSel.Peer,
                    .TargetTitle = chatSel.Text,
                    .Items = selectedSaved,
                    .IntervalMinutes = intervalMin,
                    .Memo = memo,
                    .NextSend = Date.Now()
                }
            ' The ListView2 row built below uses the same column layout as LoadPlans.
            _plans.Add(plan)

            ' 6) ListView2에 표시
            Dim lvi As New ListViewItem("")
            lvi.SubItems.Add(plan.TargetTitle)
            lvi.SubItems.Add($"항목 {selectedSaved.Count}개")
            lvi.SubItems.Add(intervalMin.ToString())
            lvi.SubItems.Add(memo)
            lvi.Tag = plan
            ListView2.Items.Add(lvi)

            MessageBox.Show("발송 계획이 추가되었습니다.")
        Catch ex As Exception
            MessageBox.Show("계획 추가 실패: " & ex.Message)
        End Try
    End Sub

#End Region

#Region "자동발송 사용 시작 (ComboBox2 + NumericUpDown1)"

    ' 메시지에서 마지막 밑줄 뒤의 숫자를 초로 파싱하는 유틸
    Private Function ParseFloodWaitSeconds(message As String) As Integer
        ' 1) 마지막 밑줄 위치
        Dim underscoreIndex = message.LastIndexOf("_"c)
        ' Takes the digits after the last underscore. "FLOOD_WAIT_35" gives 35, while a trailing
        ' underscore, no underscore at all, or a non-integer tail gives 60.
        If underscoreIndex >= 0 AndAlso underscoreIndex + 1 < message.Length Then
            Dim tail = message.Substring(underscoreIndex + 1)
            Dim sec As Integer
            If Integer.TryParse(tail, sec) Then
                Return sec
            End If
        End If
        ' 실패 시 default 60초
        Return 60
    End Function

    ''' <summary>
    ''' Runs every second while Button11 has _sendTimer started. Each due plan copies its saved
    ''' messages to its chat and then waits its interval; FLOOD_WAIT puts that plan off by the
    ''' seconds the server asks for. One plan's error does not stop the others.
    ''' </summary>
    Private Async Sub _sendTimer_Tick(sender As Object, e As EventArgs) Handles _sendTimer.Tick
        ' 이전 발송이 아직 진행 중이거나 로그인 전이면 건너뜀
        If _isSending OrElse _client Is Nothing Then Return
        _isSending = True
        Try
            For Each plan In _plans.ToList()
                If plan.NextSend > Date.Now OrElse plan.TargetPeer Is Nothing OrElse plan.Items Is Nothing Then Continue For
                Try
                    For Each item In plan.Items
                        ' 저장된 메시지(Saved Messages)를 대상 채팅방으로 복사
                        Await _client.Messages_ForwardMessages(New InputPeerSelf(), {item.MsgId}, {RandLong()}, plan.TargetPeer)
                        LOG($"발송: {plan.TargetTitle} ← {Trunc(item.Display, 40)}")
                    Next
                    plan.NextSend = Date.Now.AddMinutes(plan.IntervalMinutes)
                Catch ex As Exception
                    If ex.Message.Contains("FLOOD_WAIT") Then
                        Dim sec = ParseFloodWaitSeconds(ex.Message)
                        plan.NextSend = Date.Now.AddSeconds(sec)
                        LOG($"FLOOD_WAIT: {plan.TargetTitle} {sec}초 후 재시도")
                    Else
                        plan.NextSend = Date.Now.AddMinutes(plan.IntervalMinutes)
                        LOG($"발송 실패: {plan.TargetTitle} - {ex.Message}")
                    End If
                End Try
            Next
        Finally
            _isSending = False
        End Try
    End Sub

    ''' <summary>
    ''' Opens the vendor's web page in the default browser through the shell.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        System.Diagnostics.Process.Start("https://shop.example/Default.aspx?pid=2")
    End Sub

    Private Sub GroupBox5_Enter(sender As Object, e As EventArgs) Handles GroupBox5.Enter

    End Sub

    ''' <summary>
    ''' Opens Telegram's developer sign-in page, where the api_id and api_hash used by Button10 are
    ''' issued.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        System.Diagnostics.Process.Start("https://my.telegram.org/auth")
    End Sub

    ''' <summary>
    ''' The state is read from the button's own caption, in either language. Any caption other than
    ''' "Start" or "작업시작" takes the stop branch, and an unrecognised caption is then left unchanged.
    ''' </summary>
    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click

        If Button11.Text = "Start" Or Button11.Text = "작업시작" Then
            If Not _sendTimer.Enabled Then
                LOG("Start")

                If Button11.Text = "Start" Then
                    Button11.Text = "Stop"
                ElseIf Button11.Text = "작업시작" Then
                    Button11.Text = "작업중지"
                End If

                _sendTimer.Start()
            End If
        Else
            _sendTimer.Stop()

            If Button11.Text = "Stop" Then
                Button11.Text = "Start"
            ElseIf Button11.Text = "작업중지" Then
                Button11.Text = "작업시작"
            End If

        End If
    End Sub

    ''' <summary>
    ''' Keeps LOG_LIST at 2000 lines or fewer before adding, so it holds at most 2001 entries.
    ''' Selecting the last line scrolls it into view, and DoEvents lets the window repaint between
    ''' steps.
    ''' </summary>
    Public Sub LOG(ByVal message As String)
        Try
            Application.DoEvents()
            While LOG_LIST.Items.Count > 2000
                LOG_LIST.Items.Remove(LOG_LIST.Items.Item(0))
                Application.DoEvents()
            End While

            LOG_LIST.Items.Add("[" & Date.Now & "] " & message)
            LOG_LIST.SelectedIndex = LOG_LIST.Items.Count - 1
            Application.DoEvents()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

#End Region

#End Region

#Region "선택 삭제 버튼"

    ''' <summary>
    ''' Maps the checked rows to their plans before removing anything. It then removes the rows and
    ''' the plans by reference and rewrites the file. With nothing checked it returns silently.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Try
            ' 1) ListView2에서 체크된 아이템들 찾기
            Dim checkedItems = ListView2.Items.Cast(Of ListViewItem).
                               Where(Function(x) x.Checked).
                               ToList()

            If checkedItems.Count = 0 Then
                Return
            End If

            ' 2) 체크된 아이템에 매핑된 SendPlan 객체 리스트 생성
            Dim plansToRemove = New List(Of SendPlan)()
            For Each itm In checkedItems
                Dim sp = TryCast(itm.Tag, SendPlan)
                If sp IsNot Nothing Then
                    plansToRemove.Add(sp)
                End If
            Next

            ' 3) ListView2에서 체크된 아이템 제거
            For Each itm In checkedItems
                ListView2.Items.Remove(itm)
            Next

            ' 4) _plans 리스트에서도 제거
            For Each sp In plansToRemove
                _plans.Remove(sp)
            Next

            ' 5) 변경된 계획 리스트를 JSON 파일로 다시 저장
            SavePlans()

            MessageBox.Show("선택한 계획이 삭제되었습니다.")
        Catch ex As Exception
            MessageBox.Show("계획 삭제 실패: " & ex.Message)
        End Try
    End Sub

#End Region

    ' 문의하기 클릭 시 메일 클라이언트를 엽니다.
    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        ' Shell execution hands the mailto: address to the system's registered mail handler.
        Try
            Dim psi As New System.Diagnostics.ProcessStartInfo() With {
            .FileName = "mailto:support@shop.example",
            .UseShellExecute = True
        }
            System.Diagnostics.Process.Start(psi)
        Catch ex As Exception
            MessageBox.Show("메일 앱을 열 수 없습니다: " & ex.Message)
        End Try
    End Sub
End Class
