Imports Newtonsoft.Json.Linq

' The sending panel: content list, plans, plans on disk and auto-posting.
Public Class SendingTests

    ''' <summary>Signs in, loads the Saved Messages and adds the first two to ListView1.</summary>
    Private Shared Function WithTwoItems() As Form1
        Dim form = Ui.SignedIn()
        form.RadioButton3.Checked = True
        ' Button4 loads the Saved Messages into ComboBox2, newest first. Each Button3 click adds
        ' the selected one, so rows 0 and 1 of ListView1 are the two newest.
        form.Button4.PerformClick()
        For Each index In {0, 1}
            form.ComboBox2.SelectedIndex = index
            form.Button3.PerformClick()
        Next
        Return form
    End Function

    ''' <summary>Checks every content row and adds a plan for ComboBox3's chat at this index.</summary>
    Private Shared Sub AddPlan(form As Form1, chat As Integer)
        ' Unchecking first makes the next line a real change, so the check-all handler runs even
        ' if CheckBox1 was already checked.
        form.CheckBox1.Checked = False
        form.CheckBox1.Checked = True
        form.ComboBox3.SelectedIndex = chat
        form.NumericUpDown1.Value = 5
        form.TextBox9.Text = "memo " & chat
        form.Button6.PerformClick()
    End Sub

    <Fact>
    Public Sub PlanIsPostedAutomaticallyUntilStopped()
        Dim form = WithTwoItems()
        AddPlan(form, 0)
        ' The columns are the check box, target, item count, interval in minutes and memo.
        Assert.Equal({"", "[채널/그룹] 공지 채널 (ID:1001)", "항목 2개", "5", "memo 0"},
                     form.ListView2.Items(0).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))
        form.RadioButton1.Checked = True
        form.Button11.PerformClick()
        Assert.Equal("작업중지", form.Button11.Text)
        ' Posting happens while events run, so the test waits until both items reach channel 0.
        ' The first of them has empty text.
        Assert.True(Ui.Until(Function() Ui.Sent("channels", 0).Length = 2))
        Assert.Equal({"", "신제품 사진"}, Ui.Sent("channels", 0))
        ' Two matching log lines, one for each message that arrived.
        Assert.Equal(2, Ui.Texts(form.LOG_LIST.Items).Where(Function(l) l.Contains("발송: [채널/그룹] 공지 채널")).Count())
        form.Button11.PerformClick()
        Assert.Equal("작업시작", form.Button11.Text)
    End Sub

    <Fact>
    Public Sub CheckAllAndRemoveCheckedRows()
        Dim form = WithTwoItems()
        form.CheckBox1.Checked = True
        Assert.All(form.ListView1.Items.Cast(Of ListViewItem), Sub(row) Assert.True(row.Checked))
        form.ListView1.Items(1).Checked = False
        form.Button2.PerformClick()
        Assert.Equal({"[미디어] 신제품 사진"}, form.ListView1.Items.Cast(Of ListViewItem).Select(Function(r) r.SubItems(1).Text))
    End Sub

    <Fact>
    Public Sub NoCheckedRowAddsNoPlan()
        Dim form = WithTwoItems()
        form.ComboBox3.SelectedIndex = 0
        form.Button6.PerformClick()
        Assert.Contains("내용작성에서 보낼 항목을 체크하세요.", Ui.Shown)
        Assert.Empty(form.ListView2.Items)
    End Sub

    <Fact>
    Public Sub DeletedPlanIsGoneFromTheNextStart()
        Dim form = WithTwoItems()
        AddPlan(form, 0)
        AddPlan(form, 1)
        form.ListView2.Items(0).Checked = True
        ' Button5 deletes the checked plan. Open without Reset keeps SendPlans.json, so the
        ' reopened form shows only the group plan left on disk.
        form.Button5.PerformClick()
        Dim reopened = Ui.Open()
        Assert.Equal({"[구형그룹] 동호회 그룹 (ID:2001)"}, reopened.ListView2.Items.Cast(Of ListViewItem).Select(Function(r) r.SubItems(1).Text))
    End Sub

    <Fact>
    Public Sub RefusedTargetIsLoggedAndTheNextPlanStillPosts()
        Ui.Reset()
        ' This plan file is written by hand. NextSend lies in the past, so both plans are due at
        ' Start, and each holds one text item with MsgId 1.
        Dim item = New JObject From {{"Kind", 0}, {"Display", "[텍스트] 공지"}, {"MsgId", 1}}
        Dim plan = Function(peer As JObject, title As String) New JObject From {
            {"Peer", peer}, {"TargetTitle", title}, {"Items", New JArray(item)}, {"IntervalMinutes", 5}, {"NextSend", "2000-01-01T00:00:00"}}
        Dim plans As New JArray(
            plan(New JObject From {{"PeerType", "channel"}, {"ChannelId", 1001}, {"AccessHash", 1}}, "old channel"),
            plan(New JObject From {{"PeerType", "chat"}, {"ChatId", 2001}}, "group"))
        File.WriteAllText(Path.Combine(Ui.Dir, "SendPlans.json"), plans.ToString())
        ' The file is in place before Open, so the form loads both plans.
        Dim form = Ui.SignIn(Ui.Open())
        Assert.Equal(2, form.ListView2.Items.Count)
        form.Button11.PerformClick()
        Assert.True(Ui.Until(Function() Ui.Sent("groups", 0).Length = 1))
        ' The refused first plan is logged and does not stop the group plan after it.
        Assert.Contains(Ui.Texts(form.LOG_LIST.Items), Function(l) l.Contains("발송 실패: old channel - CHANNEL_INVALID"))
        Assert.Empty(Ui.Sent("channels", 0))
        form.Button11.PerformClick()
    End Sub

    <Fact>
    Public Sub FloodWaitSecondsAreReadFromTheError()
        Ui.Reset()
        Dim form = Ui.Open()
        ' The number after FLOOD_WAIT_ is read as seconds. Without one, 60 is expected.
        Assert.Equal(35, Ui.CallPrivate(form, "ParseFloodWaitSeconds", "FLOOD_WAIT_35"))
        Assert.Equal(60, Ui.CallPrivate(form, "ParseFloodWaitSeconds", "FLOOD_WAIT"))
    End Sub
End Class
