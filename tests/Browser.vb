Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions

''' <summary>
''' Drives the running site as a browser does: GET the page, then post it back with its hidden fields, the form's
''' chosen values and __EVENTTARGET/__EVENTARGUMENT. The site's address comes from SITE (./test sets it).
''' </summary>
Public Class Browser
    Public Const PagePath = "/admin/powershellscripts/resets/default.aspx"
    Private ReadOnly _client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False}) With {
        .BaseAddress = New Uri(If(Environment.GetEnvironmentVariable("SITE"), "http://127.0.0.1:8080"))}

    Public Property Html As String
    Public Property Response As HttpResponseMessage

    Public Function Open() As Browser
        Return Receive(_client.GetAsync(PagePath).Result)
    End Function

    ''' <summary>Posts back as the control named by target does (its name in the markup), with the form's other fields.</summary>
    Public Function PostBack(target As String, Optional argument As String = "", Optional fields As Dictionary(Of String, String) = Nothing) As Browser
        Dim form As New Dictionary(Of String, String) From {{"__EVENTTARGET", target}, {"__EVENTARGUMENT", argument}}
        For Each hidden As Match In Regex.Matches(Html, "<input type=""hidden"" name=""(__\w+)"" id=""\w+"" value=""([^""]*)""")
            If Not form.ContainsKey(hidden.Groups(1).Value) Then form(hidden.Groups(1).Value) = WebUtility.HtmlDecode(hidden.Groups(2).Value)
        Next
        form("ShowScripts") = Regex.Match(Html, "name=""ShowScripts"" value=""(\w+)"" checked").Groups(1).Value
        form("GridActionsComboBox") = Regex.Match(Html, "<option value=""(\w*)"" selected").Groups(1).Value
        For Each field In If(fields, New Dictionary(Of String, String))
            form(field.Key) = field.Value
        Next
        Return Receive(_client.PostAsync(PagePath, New FormUrlEncodedContent(form)).Result)
    End Function

    Private Function Receive(answer As HttpResponseMessage) As Browser
        Response = answer
        Html = answer.Content.ReadAsStringAsync().Result
        Return Me
    End Function

    ''' <summary>The markup, with character references such as &amp;#39; decoded.</summary>
    Public ReadOnly Property Text As String
        Get
            Return WebUtility.HtmlDecode(Html)
        End Get
    End Property
End Class
