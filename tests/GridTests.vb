Imports System.Globalization
Imports Xunit

Public Class GridTests
    <Fact>
    Public Sub ListsEachScriptWithItsValues()
        Scripts.Reset("Reset Passwords", "Reset Mailbox")
        Dim rows = New Browser().Open().Rows
        Assert.Equal(2, rows.Length)
        For index = 0 To 1
            Dim name = If(index = 0, "Reset Passwords", "Reset Mailbox")
            ' Skip(1) drops the Actions cell; the name cell is its icon address and then the name,
            ' the date must match the site's rendering in the invariant culture, and only index 0
            ' is inbuilt.
            Assert.Equal({"../../../images/black-powershell-16.png " & name, "Resets " & name, "author" & index, "admin",
                          New DateTime(2026, 3, 4, 5, 6, index).ToString(CultureInfo.InvariantCulture), index.ToString(),
                          If(index = 0, "/images/yes.png", "/images/no.png")}, rows(index).Skip(1))
        Next
    End Sub

    <Fact>
    Public Sub FilterShowsOnlyInbuiltScriptsThenAllAgain()
        Scripts.Reset(4)
        Dim page = New Browser().Open()
        ' Reset(4) makes Script 01 and Script 04 inbuilt; the value keeps the page's own spelling.
        page.PostBack("ShowScripts$1", fields:=New Dictionary(Of String, String) From {{"ShowScripts", "InbuitScripts"}})
        Assert.Equal({"Script 01", "Script 04"}, page.Names)
        page.PostBack("ShowScripts$0", fields:=New Dictionary(Of String, String) From {{"ShowScripts", "ShowAllScripts"}})
        Assert.Equal({"Script 01", "Script 02", "Script 03", "Script 04"}, page.Names)
    End Sub

    <Fact>
    Public Sub HeaderSortsAscendingThenDescending()
        Scripts.Reset("Beta", "Gamma", "Alpha")
        Dim page = New Browser().Open()
        ' The first header click sorts ascending, the second flips to descending.
        Assert.Equal({"Alpha", "Beta", "Gamma"}, page.Click("Script Name").Names)
        Assert.Equal({"Gamma", "Beta", "Alpha"}, page.Click("Script Name").Names)
    End Sub

    <Fact>
    Public Sub PagerShowsTenRowsThenTheRest()
        Scripts.Reset(12)
        Dim page = New Browser().Open()
        Assert.Equal(10, page.Rows.Length)
        ' At ten rows a page, ">" shows the last two, and the pager link "1" goes back to the
        ' first ten.
        Assert.Equal({"Script 11", "Script 12"}, page.Click(">").Names)
        Assert.Equal(10, page.Click("1").Rows.Length)
    End Sub
End Class
