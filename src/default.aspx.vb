Imports System.Data.SqlClient
Imports Telerik.Web.UI


Partial Class admin_powershellscripts_resets_default
    Inherits System.Web.UI.Page

    ''' <summary>Runs a statement with its parameters; a query's rows come back in the table.</summary>
    Private Function Execute(sql As String, ParamArray parameters As SqlParameter()) As DataTable
        ' Each call opens its own connection from the ResetScripts connection string and disposes
        ' the connection, the command and the adapter on exit. Fill opens and closes the
        ' connection itself. Statements that return no rows, such as the DELETE and UPDATE calls,
        ' come back as an empty table.
        Using connection As New SqlConnection(ConfigurationManager.ConnectionStrings("ResetScripts").ConnectionString),
              command As New SqlCommand(sql, connection),
              adapter As New SqlDataAdapter(command)
            ' With no parameters passed, the ParamArray is an empty array and nothing is added.
            command.Parameters.AddRange(parameters)
            Dim table As New DataTable()
            adapter.Fill(table)
            Return table
        End Using
    End Function

    ''' <summary>Applies the grid layout saved for the signed-in user on this page when the page first opens.</summary>
    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The saved layout is applied only on the first request; on postbacks the grid keeps its
        ' own state, so applying it again would undo changes the user has just made.
        If IsPostBack Then Return
        Dim layout = Execute("SELECT PageSize, AllowPaging, SortExpression FROM GridLayouts WHERE UserName = @UserName AND PagePath = @PagePath",
                             New SqlParameter("@UserName", User.Identity.Name), New SqlParameter("@PagePath", AppRelativeVirtualPath))
        ' With no saved row, the grid keeps the settings it was built with: a page size of 10 and
        ' paging on.
        If layout.Rows.Count = 0 Then Return
        RadGrid1.PageSize = layout.Rows(0)("PageSize")
        RadGrid1.AllowPaging = layout.Rows(0)("AllowPaging")
        ' An empty saved sort string means no sort; otherwise the string stored by GetSortString
        ' at save time is replayed.
        If layout.Rows(0)("SortExpression") <> "" Then RadGrid1.MasterTableView.SortExpressions.AddSortExpression(layout.Rows(0)("SortExpression"))
    End Sub

    Protected Sub RadGrid1_NeedDataSource(sender As Object, e As GridNeedDataSourceEventArgs) Handles RadGrid1.NeedDataSource
        Dim sql = "SELECT ScriptID, ScriptName, ScriptDescription, Author, UpdatedBy, LastUpdated, UsageCount, Inbuilt FROM ResetScripts"
        ' The value must match the radio item's value exactly; any other selection lists every
        ' script.
        If ShowScripts.SelectedValue = "InbuitScripts" Then sql &= " WHERE Inbuilt = 1"
        RadGrid1.DataSource = Execute(sql)
    End Sub

    Protected Sub ShowScripts_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ShowScripts.SelectedIndexChanged
        ' Returning to page one means a shorter, filtered list never leaves the grid past its last
        ' page.
        RadGrid1.CurrentPageIndex = 0
        RadGrid1.Rebind()
    End Sub

    Protected Sub RadGrid1_ItemCommand(sender As Object, e As GridCommandEventArgs) Handles RadGrid1.ItemCommand
        If e.CommandName = "EditScript" Then
            ' Splits on the same ¿ separator used when the link's CommandArgument was bound:
            ' values(0) is ScriptID and values(1) is Inbuilt.
            Dim values = e.CommandArgument.ToString().Split("¿"c)
            OpenSettings(values(0), values(1))
        End If
    End Sub

    ''' <summary>The script's settings page, in this folder.</summary>
    Private Sub OpenSettings(scriptID As Object, inbuilt As Object)
        Response.Redirect(String.Format("edit.aspx?ScriptID={0}&Inbuilt={1}", scriptID, inbuilt))
    End Sub

    ''' <summary>The row menu of a script: the row that holds the menu keys the script.</summary>
    Protected Sub RadMenu1_ItemClick(sender As Object, e As RadMenuEventArgs)
        ' The menu sits in a row template, so its naming container is that row's GridDataItem, and
        ' the row's data keys identify the script.
        Dim row = CType(CType(sender, RadMenu).NamingContainer, GridDataItem)
        Dim scriptID As New SqlParameter("@ScriptID", row.GetDataKeyValue("ScriptID"))
        ' The cases match the items' display text, so these strings must equal the menu item
        ' labels.
        Select Case e.Item.Text
            Case "Delete"
                Execute("DELETE FROM ResetScripts WHERE ScriptID = @ScriptID", scriptID)
                RadGrid1.Rebind()
            Case "Edit Script Settings"
                OpenSettings(scriptID.Value, row.GetDataKeyValue("Inbuilt"))
            Case "Restore Default Script"
                ' Only in-built scripts with a stored default are restored. For any other row the
                ' WHERE clause matches nothing and no data changes, although the grid still
                ' rebinds.
                Execute("UPDATE ResetScripts SET ScriptBody = DefaultScriptBody, UpdatedBy = @UpdatedBy, LastUpdated = @LastUpdated " &
                        "WHERE ScriptID = @ScriptID AND Inbuilt = 1 AND DefaultScriptBody IS NOT NULL",
                        scriptID, New SqlParameter("@UpdatedBy", User.Identity.Name), New SqlParameter("@LastUpdated", DateTime.Now))
                RadGrid1.Rebind()
            Case "Test Script Manually"
                Response.Redirect("test.aspx?ScriptID=" & scriptID.Value)
        End Select
    End Sub

    ''' <summary>The layout box: a page size (paging on), 0 for all records (paging off), or Save the layout.</summary>
    Protected Sub GridActionsComboBox_SelectedIndexChanged(sender As Object, e As RadComboBoxSelectedIndexChangedEventArgs) Handles GridActionsComboBox.SelectedIndexChanged
        Select Case e.Value
            Case "Save"
                ' Deleting before inserting keeps at most one layout row per user and page, which
                ' is why Page_Load reads only the first row.
                Execute("DELETE FROM GridLayouts WHERE UserName = @UserName AND PagePath = @PagePath; " &
                        "INSERT INTO GridLayouts (UserName, PagePath, PageSize, AllowPaging, SortExpression) VALUES (@UserName, @PagePath, @PageSize, @AllowPaging, @SortExpression)",
                        New SqlParameter("@UserName", User.Identity.Name), New SqlParameter("@PagePath", AppRelativeVirtualPath),
                        New SqlParameter("@PageSize", RadGrid1.PageSize), New SqlParameter("@AllowPaging", RadGrid1.AllowPaging),
                        New SqlParameter("@SortExpression", RadGrid1.MasterTableView.SortExpressions.GetSortString()))
            Case "0"
                RadGrid1.AllowPaging = False
            Case Else
                RadGrid1.PageSize = CInt(e.Value)
                RadGrid1.AllowPaging = True
        End Select
        ' Save leaves the grid as it is; size changes start again at page one and rebind so they
        ' take effect.
        If e.Value <> "Save" Then
            RadGrid1.CurrentPageIndex = 0
            RadGrid1.Rebind()
        End If
        ' Returning to the header item lets the same choice raise a change event the next time it
        ' is picked.
        GridActionsComboBox.SelectedIndex = 0
    End Sub

    Protected Sub ReturnButton_Click(sender As Object, e As EventArgs) Handles ReturnButton.Click
        Response.Redirect("~/admin/powershellscripts/default.aspx")
    End Sub

    Protected Sub AddButton_Click(sender As Object, e As EventArgs) Handles AddButton.Click
        Response.Redirect("edit.aspx")
    End Sub

    ''' <summary>Shows the ScriptID column if hidden, hides it if shown; the grid keeps it so.</summary>
    Protected Sub ToggleAPIIDsButton_Click(sender As Object, e As EventArgs) Handles ToggleAPIIDsButton.Click
        Dim column = RadGrid1.MasterTableView.GetColumn("ScriptID")
        column.Visible = Not column.Visible
    End Sub
End Class
