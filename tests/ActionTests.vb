Imports System.Data
Imports Xunit

Public Class ActionTests
    Private Const Folder = "/admin/powershellscripts/resets/"

    ''' <summary>
    ''' Browser follows no redirects, so an action shows up as a 302 Found, whose Location header is
    ''' returned.
    ''' </summary>
    Private Shared Function Location(page As Browser) As String
        Assert.Equal(Net.HttpStatusCode.Found, page.Response.StatusCode)
        Return page.Response.Headers.Location.ToString()
    End Function

    <Fact>
    Public Sub ScriptNameOpensItsSettings()
        ' Reset makes index 0 inbuilt and index 1 not, hence Inbuilt=False here.
        Scripts.Reset("Inbuilt One", "Own One")
        Assert.Equal(Folder & "edit.aspx?ScriptID=" & Scripts.IdOf("Own One") & "&Inbuilt=False", Location(New Browser().Open().Click("Own One")))
    End Sub

    <Fact>
    Public Sub DeleteAsksFirstThenRemovesThatRowsScriptOnPageTwo()
        Scripts.Reset(12)
        ' Twelve scripts at ten a page leave Script 11 and Script 12 on page two, and Delete
        ' occurrence 0 is then Script 11's.
        Dim page = New Browser().Open().Click(">")
        ' The item calls onGridMenuClicked before posting back; Browser runs no script, so the
        ' postback goes ahead without being asked.
        Assert.Contains("if (RadClientEvent('onGridMenuClicked', this, 'Delete', '')) { __doPostBack(", page.Text)
        Assert.Equal({"Script 12"}, page.Click("Delete", 0).Names)
        Dim names = Scripts.Query("SELECT ScriptName FROM ResetScripts").Rows.Cast(Of DataRow)().Select(Function(row) row(0).ToString())
        Assert.Equal(Enumerable.Range(1, 12).Where(Function(number) number <> 11).Select(Function(number) "Script " & number.ToString("00")), names)
    End Sub

    <Fact>
    Public Sub EditScriptSettingsOpensThatRowsSettings()
        Scripts.Reset("Inbuilt One", "Own One")
        ' Occurrence 0 is the first row, the inbuilt one.
        Assert.Equal(Folder & "edit.aspx?ScriptID=" & Scripts.IdOf("Inbuilt One") & "&Inbuilt=True", Location(New Browser().Open().Click("Edit Script Settings", 0)))
    End Sub

    <Fact>
    Public Sub RestoreDefaultScriptRestoresOnlyThatScript()
        Scripts.Reset("Inbuilt One", "Own One", "Own Two", "Inbuilt Two")
        ' Occurrence 3 is the fourth row, "Inbuilt Two".
        Call New Browser().Open().Click("Restore Default Script", 3)
        Dim rows = Scripts.Query("SELECT ScriptBody, UpdatedBy, LastUpdated FROM ResetScripts ORDER BY ScriptID").Rows
        ' Restoring copies DefaultScriptBody into ScriptBody and changes UpdatedBy and
        ' LastUpdated.
        Assert.Equal("default", rows(3)(0).ToString())
        Assert.NotEqual("admin", rows(3)(1).ToString())
        Assert.NotEqual(New DateTime(2026, 3, 4, 5, 6, 3), CDate(rows(3)(2)))
        ' The other rows keep what Reset inserted, with the second of LastUpdated equal to their
        ' index.
        For index = 0 To 2
            Assert.Equal(New Object() {"changed", "admin", New DateTime(2026, 3, 4, 5, 6, index)}, rows(index).ItemArray)
        Next
    End Sub

    <Fact>
    Public Sub TestScriptManuallyOpensTheTestPage()
        Scripts.Reset("Inbuilt One", "Own One")
        Assert.Equal(Folder & "test.aspx?ScriptID=" & Scripts.IdOf("Own One"), Location(New Browser().Open().Click("Test Script Manually", 1)))
    End Sub

    <Fact>
    Public Sub ReturnPreviousScreenOpensTheScriptsSection()
        Assert.Equal("/admin/powershellscripts/default.aspx", Location(New Browser().Open().Click("Return Previous Screen")))
    End Sub

    <Fact>
    Public Sub AddNewScriptOpensAnEmptySettingsPage()
        Assert.Equal(Folder & "edit.aspx", Location(New Browser().Open().Click("Add New Script")))
    End Sub

    <Fact>
    Public Sub ToggleShowsTheIdsKeepsThemThenHidesThem()
        Scripts.Reset("Beta", "Alpha")
        ' With IDs shown, the Script Name cell holds only the ID, in the default order Beta then
        ' Alpha; the sort that follows keeps them shown.
        Dim page = New Browser().Open().Click("Toggle Visibility of Web API IDs")
        Assert.Equal({Scripts.IdOf("Beta").ToString(), Scripts.IdOf("Alpha").ToString()}, page.Rows.Select(Function(row) row(1)))
        Assert.Equal({Scripts.IdOf("Alpha").ToString(), Scripts.IdOf("Beta").ToString()}, page.Click("Script Name").Rows.Select(Function(row) row(1)))
        ' Hiding them keeps the sort: the second row is Beta, its cell an icon address followed by
        ' the name.
        Assert.Equal("Beta", page.Click("Toggle Visibility of Web API IDs").Rows(1)(1).Split(" ").Last())
    End Sub
End Class
