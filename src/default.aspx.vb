Imports System.Data.SqlClient
Imports Telerik.Web.UI


Partial Class admin_powershellscripts_resets_default
    Inherits System.Web.UI.Page

    ''' <summary>Runs a statement with its parameters; a query's rows come back in the table.</summary>
    Private Function Execute(sql As String, ParamArray parameters As SqlParameter()) As DataTable
        Using connection As New SqlConnection(ConfigurationManager.ConnectionStrings("ResetScripts").ConnectionString),
              command As New SqlCommand(sql, connection),
              adapter As New SqlDataAdapter(command)
            command.Parameters.AddRange(parameters)
            Dim table As New DataTable()
            adapter.Fill(table)
            Return table
        End Using
    End Function

    Protected Sub RadGrid1_NeedDataSource(sender As Object, e As GridNeedDataSourceEventArgs) Handles RadGrid1.NeedDataSource
        Dim sql = "SELECT ScriptID, ScriptName, ScriptDescription, Author, UpdatedBy, LastUpdated, UsageCount, Inbuilt FROM ResetScripts"
        If ShowScripts.SelectedValue = "InbuitScripts" Then sql &= " WHERE Inbuilt = 1"
        RadGrid1.DataSource = Execute(sql)
    End Sub

    Protected Sub ShowScripts_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ShowScripts.SelectedIndexChanged
        RadGrid1.CurrentPageIndex = 0
        RadGrid1.Rebind()
    End Sub

    Protected Sub RadMenu1_ItemClick(sender As Object, e As RadMenuEventArgs)
    End Sub
End Class
