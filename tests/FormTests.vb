
' The start, the menu and the language switch.
Public Class FormTests

    ''' <summary>
    ''' Where Form1 puts the panel in front. Tests tell which panel shows by comparing each panel's
    ''' Location with this point.
    ''' </summary>
    Private Shared ReadOnly Active As New Point(185, 12)

    <Fact>
    Public Sub StartRestoresTheSavedInputsAndShowsHome()
        ' These are written before Open, which builds a new Form1 that is expected to fill the
        ' boxes from these settings. Reset does not touch them.
        Dim saved = telegram_autopost.My.MySettings.Default
        saved.textbox4 = "1234567"
        saved.textbox5 = "hash"
        saved.textbox10 = "@notice_channel"
        saved.textbox11 = "42"
        saved.textbox13 = "+821012345678"
        Ui.Reset()
        Dim form = Ui.Open()
        Assert.Equal({"1234567", "hash", "@notice_channel", "42", "+821012345678"},
                     {form.TextBox4.Text, form.TextBox5.Text, form.TextBox10.Text, form.TextBox11.Text, form.TextBox13.Text})
        Assert.Equal(Active, form.Panel_Home.Location)
        Assert.NotEqual(Active, form.Panel_Setting.Location)
    End Sub

    <Fact>
    Public Sub MenuBringsEachPanelForward()
        Ui.Reset()
        Dim form = Ui.Open()
        Dim panels = {form.Panel_Home, form.Panel_Setting, form.Panel_Sending}
        Dim radios = {form.RadioButton1, form.RadioButton2, form.RadioButton3}
        ' The order 1, 2, 0 makes each step change the panel in front, starting from Home and
        ' ending on it.
        For Each i In {1, 2, 0}
            radios(i).Checked = True
            For j = 0 To 2
                Assert.Equal(i = j, panels(j).Location = Active)
            Next
        Next
    End Sub

    <Fact>
    Public Sub LanguageSwitchAppliesEnglishAndKorean()
        Ui.Reset()
        Dim form = Ui.Open()
        form.RadioButton2.Checked = True
        ' Index 1 gives English and 0 gives Korean, as the Button11 texts after each Button7 click
        ' show. Applying the language also brings Home forward.
        form.ComboBox1.SelectedIndex = 1
        form.Button7.PerformClick()
        Assert.Equal("Start", form.Button11.Text)
        Assert.Equal(Active, form.Panel_Home.Location)
        Assert.NotEqual(Active, form.Panel_Setting.Location)
        form.ComboBox1.SelectedIndex = 0
        form.Button7.PerformClick()
        Assert.Equal("작업시작", form.Button11.Text)
    End Sub
End Class
