Imports System.Reflection
Imports Newtonsoft.Json.Linq

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives Form1 as a user does, on the test's own thread: opens it behind the licence check,
''' answers the MessageBoxes and InputBoxes that a click opens, and lets its timers run.
''' </summary>
Friend Module Ui

    ''' <summary>The MessageBox texts and InputBox prompts answered so far.</summary>
    Friend ReadOnly Shown As New List(Of String)
    ''' <summary>What the next InputBoxes are answered with, in order; "" when empty.</summary>
    Friend ReadOnly Answers As New Queue(Of String)
    Private WithEvents Watcher As New Timer With {.Interval = 20}

    Private Sub Watcher_Tick(sender As Object, e As EventArgs) Handles Watcher.Tick
        For Each dialog In Application.OpenForms.Cast(Of Form).Where(Function(f) TypeOf f IsNot Form1).ToList()
            Dim message = dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            Dim input = dialog.Controls.OfType(Of TextBox).FirstOrDefault()
            If message IsNot Nothing Then
                Shown.Add(CStr(message.GetValue(dialog)))
                dialog.Close()
            ElseIf input IsNot Nothing Then
                Shown.Add(dialog.Controls.OfType(Of Label).First().Text)
                input.Text = If(Answers.Count > 0, Answers.Dequeue(), "")
                dialog.AcceptButton.PerformClick()
            End If
        Next
    End Sub

    Friend ReadOnly Property Dir As String = Application.StartupPath

    ''' <summary>A fresh example account, no session file and no plans file.</summary>
    Friend Sub Reset()
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "telegram-account.example.json"),
                  Path.Combine(Dir, "telegram-account.json"), True)
        File.Delete(Path.Combine(Dir, "wtelegram.session"))
        File.Delete(Path.Combine(Dir, "SendPlans.json"))
        Shown.Clear()
        Answers.Clear()
    End Sub

    ''' <summary>Shows a new Form1 and stops its licence check once it has loaded.</summary>
    Friend Function Open() As Form1
        Dim form As New Form1()
        form.Show()
        form.Timer1.Stop()
        Watcher.Stop()
        Watcher.Start()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>Resets the files, opens Form1 and signs in.</summary>
    Friend Function SignedIn() As Form1
        Reset()
        Return SignIn(Open())
    End Function

    ''' <summary>Signs in with Button10 as the example account, answering the code (the account's by default).</summary>
    Friend Function SignIn(form As Form1, Optional code As String = Nothing) As Form1
        Dim acc = Account()
        form.TextBox4.Text = CStr(acc("api_id"))
        form.TextBox5.Text = CStr(acc("api_hash"))
        form.TextBox13.Text = CStr(acc("phone_number"))
        Answers.Enqueue(If(code, CStr(acc("code"))))
        form.Button10.PerformClick()
        Return form
    End Function

    ''' <summary>The account file as the Telegram stand-in has it now.</summary>
    Friend Function Account() As JObject
        Return JObject.Parse(File.ReadAllText(Path.Combine(Dir, "telegram-account.json")))
    End Function

    ''' <summary>The texts of the messages of one entry of the account file's list.</summary>
    Friend Function Sent(list As String, index As Integer) As String()
        Return Account()(list)(index)("messages").Select(Function(m) CStr(m("text"))).ToArray()
    End Function

    Friend Function Texts(items As IEnumerable) As String()
        Return items.Cast(Of Object).Select(Function(x) x.ToString()).ToArray()
    End Function

    ''' <summary>Lets the form's timers and events run until done holds, for 10 seconds at most.</summary>
    Friend Function Until(done As Func(Of Boolean)) As Boolean
        Dim limit = Date.Now.AddSeconds(10)
        While Not done() AndAlso Date.Now < limit
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        Return done()
    End Function

    ''' <summary>Calls one of Form1's private methods, as its own handlers do.</summary>
    Friend Function CallPrivate(form As Form1, name As String, ParamArray args As Object()) As Object
        Return GetType(Form1).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, args)
    End Function
End Module
