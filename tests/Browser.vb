Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Xunit

' The tests share the site and its database: one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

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

    ''' <summary>Clicks the link or menu item that shows the text (its given occurrence): posts back what its __doPostBack names.</summary>
    Public Function Click(linkText As String, Optional occurrence As Integer = 0) As Browser
        Dim link = Regex.Matches(Text, "__doPostBack\('([^']*)','([^']*)'\)[^<>]*>(?:<[^>]*>)*" & Regex.Escape(linkText) & "<")(occurrence)
        Return PostBack(link.Groups(1).Value, link.Groups(2).Value)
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

    ''' <summary>The grid's rows, each as its cells' texts; an image stands as its address.</summary>
    Public ReadOnly Property Rows As String()()
        Get
            Dim body = Regex.Match(Text, "<tbody>(.*?)</tbody>", RegexOptions.Singleline).Groups(1).Value
            Return Regex.Matches(body, "<tr>(.*?)</tr>", RegexOptions.Singleline).Select(
                Function(row) Regex.Matches(row.Groups(1).Value, "<td[^>]*>(.*?)</td>", RegexOptions.Singleline).Select(
                    Function(cell) Regex.Replace(Regex.Replace(cell.Groups(1).Value, "<img [^>]*src=""([^""]*)""[^>]*>|<[^>]+>", " $1 "), "\s+", " ").Trim()).ToArray()).ToArray()
        End Get
    End Property

    ''' <summary>The Script Name column of the rows.</summary>
    Public ReadOnly Property Names As String()
        Get
            Return Regex.Matches(Text, "class=""GridHyperlink""[^>]*>([^<]*)<").Select(Function(name) name.Groups(1).Value).ToArray()
        End Get
    End Property
End Class
