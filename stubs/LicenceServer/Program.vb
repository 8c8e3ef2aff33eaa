' Stand-in for the vendor's licence server, for runs on this machine: it listens on loopback at
' the address of the program's ApiBaseUrl setting, prints each request, and refuses every one.
' Nothing makes it answer true.
Imports System.IO
Imports System.Net
Imports System.Text

Module Program

    ' 프로그램의 ApiBaseUrl 설정과 같은 주소
    Const Prefix As String = "http://127.0.0.1:5080/api/"

    Sub Main()
        Dim listener As New HttpListener()
        listener.Prefixes.Add(Prefix)
        listener.Start()
        Console.WriteLine("licence server stand-in listening on " & Prefix)
        Do
            Dim ctx = listener.GetContext()
            Dim body As String
            Using reader As New StreamReader(ctx.Request.InputStream, Encoding.UTF8)
                body = reader.ReadToEnd()
            End Using
            Console.WriteLine(ctx.Request.Url.AbsolutePath.Substring(New Uri(Prefix).AbsolutePath.Length) & " " & body)
            Dim reply = Encoding.UTF8.GetBytes("false｜msg(licence server stand-in: no session is valid here)")
            ctx.Response.ContentType = "text/plain; charset=utf-8"
            ctx.Response.OutputStream.Write(reply, 0, reply.Length)
            ctx.Response.Close()
        Loop
    End Sub
End Module
