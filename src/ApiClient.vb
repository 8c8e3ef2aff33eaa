Imports System.Net
Imports System.Text
Imports Newtonsoft.Json

''' <summary>
''' The program's client of the vendor's server. The server's address is the ApiBaseUrl setting,
''' and each call names its endpoint below it.
''' </summary>
Public Class ApiClient

    ' 세션 확인/종료 요청 본문
    Public Class UserApiRequest
        Public Property type As String
        Public Property id As String
        Public Property programId As Integer
        Public Property sessionToken As String
    End Class

    ''' <summary>
    ''' Posts the body as UTF-8 JSON to the endpoint and returns the reply body. Errors are thrown
    ''' to the caller.
    ''' </summary>
    Public Shared Function PostJson(endpoint As String, body As Object) As String
        Using wc As New WebClient()
            wc.Encoding = Encoding.UTF8
            wc.Headers(HttpRequestHeader.ContentType) = "application/json"
            Return wc.UploadString(My.Settings.ApiBaseUrl & endpoint, JsonConvert.SerializeObject(body))
        End Using
    End Function
End Class
