''' <summary>
''' Signs in to the test host with Basic credentials, keeps the session cookie and posts the page
''' back as a browser does.
''' </summary>
Public Class Browser

    Private Const PageUrl As String = "http://127.0.0.1:8081/admin/powershellscripts/validation/default.aspx"

    Private ReadOnly Client As HttpClient

    Public Property Html As String
    Public Property Location As String

    Public Sub New(Optional ByVal UserName As String = "admin", Optional ByVal Password As String = "admin")
        Client = New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False, .CookieContainer = New CookieContainer})
        Client.DefaultRequestHeaders.Authorization = New Headers.AuthenticationHeaderValue("Basic", Convert.ToBase64String(Text.Encoding.ASCII.GetBytes(UserName & ":" & Password)))
    End Sub

    Public Function Open() As HttpStatusCode
        Return Receive(Client.GetAsync(PageUrl).Result)
    End Function

    ''' <summary>
    ''' Posts back every hidden field of the last response, the event target and argument, and
    ''' the fields given as name, value pairs.
    ''' </summary>
    Public Function Post(ByVal Target As String, ByVal Argument As String, ByVal ParamArray Fields() As String) As HttpStatusCode
        Dim Form As New Dictionary(Of String, String)
        For Each Hidden As Match In Regex.Matches(Html, "<input type=""hidden"" name=""([^""]*)"" id=""[^""]*"" value=""([^""]*)"" />")
            Form(Hidden.Groups(1).Value) = WebUtility.HtmlDecode(Hidden.Groups(2).Value)
        Next
        Form("__EVENTTARGET") = Target
        Form("__EVENTARGUMENT") = Argument
        For i As Integer = 0 To Fields.Length - 1 Step 2
            Form(Fields(i)) = Fields(i + 1)
        Next
        Return Receive(Client.PostAsync(PageUrl, New FormUrlEncodedContent(Form)).Result)
    End Function

    ''' <summary>
    ''' The grid row ("RadGrid1$i0") whose Script Name link reads ScriptName.
    ''' </summary>
    Public Function Row(ByVal ScriptName As String) As String
        Return Regex.Match(Html, "(RadGrid1\$i\d+)\$LinkButton1&#39;,&#39;&#39;\)"">" & Regex.Escape(ScriptName) & "<").Groups(1).Value
    End Function

    Public Function Rows() As Integer
        Return Regex.Matches(Html, "\$LinkButton1&#39;").Count
    End Function

    Private Function Receive(ByVal Response As HttpResponseMessage) As HttpStatusCode
        Html = Response.Content.ReadAsStringAsync().Result
        Location = If(Response.Headers.Location Is Nothing, Nothing, Response.Headers.Location.OriginalString)
        Return Response.StatusCode
    End Function

End Class
