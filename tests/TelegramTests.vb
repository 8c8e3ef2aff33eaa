' Sign-in, the chat list, Saved Messages and the test send, through the WTelegramClient stand-in.
Public Class TelegramTests

    <Fact>
    Public Sub SignInListsTheAccountsChats()
        Dim form = Ui.SignedIn()
        ' SignIn queues the code, which Ui answers at this InputBox prompt.
        Assert.Contains("SMS 인증코드 입력", Ui.Shown)
        Assert.Equal({"[채널/그룹] 공지 채널 (ID:1001)", "[구형그룹] 동호회 그룹 (ID:2001)", "[개인] friend_min (ID:3001)"},
                     Ui.Texts(form.ComboBox3.Items))
    End Sub

    <Fact>
    Public Sub WrongCodeLeavesNoChatListAndARetrySignsIn()
        Ui.Reset()
        Dim form = Ui.SignIn(Ui.Open(), "99999")
        Assert.Contains("로그인 실패: PHONE_CODE_INVALID", Ui.Shown)
        Assert.Empty(form.ComboBox3.Items)
        ' The retry on the same form sends the account's code and signs in.
        Ui.SignIn(form)
        Assert.Contains("로그인 성공!", Ui.Shown)
        Assert.Equal(3, form.ComboBox3.Items.Count)
    End Sub

    <Fact>
    Public Sub SavedMessagesAreListedNewestFirst()
        Dim form = Ui.SignedIn()
        form.Button4.PerformClick()
        Assert.Equal({"[미디어] 미디어", "[미디어] 신제품 사진", "[텍스트] 오늘의 공지: 매일 오전 10시에 새 소식을 올립니다."},
                     Ui.Texts(form.ComboBox2.Items))
        Assert.Equal("불러온 항목: 3개", form.Label5.Text)
    End Sub

    <Fact>
    Public Sub TestSendReachesTheChannelByUsernameAndById()
        Dim form = Ui.SignedIn()
        form.TextBox10.Text = "@notice_channel"
        form.Button8.PerformClick()
        form.TextBox10.Text = "1001"
        form.TextBox11.Text = "5550001"
        form.Button8.PerformClick()
        form.TextBox11.Text = "999"
        form.Button8.PerformClick()
        Assert.Equal({"자동 메시지 테스트", "자동 메시지 테스트"}, Ui.Sent("channels", 0))
        Assert.Equal(2, Ui.Shown.Where(Function(s) s = "메시지 발송 완료!").Count())
        Assert.Contains("발송 실패: CHANNEL_INVALID", Ui.Shown)
    End Sub
End Class
