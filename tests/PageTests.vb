Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit

Public Class PageTests
    <Fact>
    Public Sub PageOpensWithItsHeadTitleFilterGridLinksAndLayoutBox()
        ' There is no Reset: only the page's frame is checked, whatever scripts the database
        ' holds.
        Dim page = New Browser().Open()
        Assert.Equal(HttpStatusCode.OK, page.Response.StatusCode)
        Dim text = page.Text
        ' The skin's stylesheet must come in a style block that takes an image through
        ' WebResource.axd.
        Assert.Matches("<style type=""text/css"">[\s\S]*url\('/WebResource\.axd\?[^']+'\)[\s\S]*</style>", text)
        ' Client handlers for the grid menu, the layout box and the community link must be defined
        ' on the page.
        For Each name In {"onGridMenuClicked(sender, args)", "GridActionsIndexChanging(sender, args)", "OpenCommunityScriptsURL()"}
            Assert.Contains("function " & name, text)
        Next
        Assert.Matches("<img id=""Image2""[^>]*/> PowerShell Reset Scripts</div>", text)
        ' All scripts are shown by default; "InbuitScripts" is the filter's value as the page
        ' spells it.
        Assert.Contains("value=""ShowAllScripts"" checked=""checked""", text)
        Assert.Contains("value=""InbuitScripts""", text)
        ' Each header's text, read past an optional sort link.
        Dim headers = Regex.Matches(Regex.Match(text, "<thead>.*?</thead>").Value, "<th(?: [^>]*)?>(?:<a [^>]*>)?([^<]*)").Select(Function(header) header.Groups(1).Value)
        Assert.Equal({"Actions", "Script Name", "Description", "Author", "Updated By", "Last Updated", "Usage Count", "In-Built Script"}, headers)
        For Each link In {"Return Previous Screen", "Add New Script", "Browse Community Scripts", "Toggle Visibility of Web API IDs"}
            Assert.Matches("<a id=""\w+"" class=""stLink""[^>]*>" & link & "</a>", text)
        Next
        ' The options come in this order, the placeholder first with an empty value.
        Assert.Equal({"Grid Layout Actions...", "Save Grid Layout", "Reset to 10 Records", "Reset to 20 Records", "Reset to 30 Records",
                      "Reset to 40 Records", "Reset to 50 Records", "Reset to All Records"},
                     Regex.Matches(text, "<option value=""\w*""[^>]*>([^<]*)</option>").Select(Function(item) item.Groups(1).Value))
    End Sub
End Class
