Imports Xunit

Public Class LayoutTests
    ''' <summary>
    ''' Posts the combo box's change with the chosen value, then checks that the box is back on its
    ''' placeholder, so each choice acts once.
    ''' </summary>
    Private Shared Function Choose(page As Browser, value As String) As Browser
        page.PostBack("GridActionsComboBox", fields:=New Dictionary(Of String, String) From {{"GridActionsComboBox", value}})
        Assert.Contains("<option value="""" selected=""selected"">Grid Layout Actions...</option>", page.Html)
        Return page
    End Function

    <Fact>
    Public Sub ResetsShowTwentyThenAllThenTenRows()
        Scripts.Reset(25)
        Dim page = Choose(New Browser().Open(), "20")
        Assert.Equal(20, page.Rows.Length)
        ' Value 0 shows all 25 rows and renders no pager.
        Assert.Equal(25, Choose(page, "0").Rows.Length)
        Assert.DoesNotContain("rgPager", page.Html)
        Assert.Equal(10, Choose(page, "10").Rows.Length)
    End Sub

    <Fact>
    Public Sub SavedLayoutReturnsOnANewVisit()
        Scripts.Reset(25)
        Dim page = Choose(New Browser().Open(), "20")
        ' Two Author clicks sort descending; Save then stores that layout with its twenty rows.
        Choose(page.Click("Author").Click("Author"), "Save")
        ' Ordinal descending gives author9, author8 ... author3, author24 ... author20, author2,
        ' author19 ..., of which the first twenty are kept; a fresh Browser still sees them.
        Dim expected = Enumerable.Range(0, 25).Select(Function(index) "author" & index).OrderByDescending(Function(author) author, StringComparer.Ordinal).Take(20)
        Assert.Equal(expected, New Browser().Open().Rows.Select(Function(row) row(3)))
    End Sub
End Class
