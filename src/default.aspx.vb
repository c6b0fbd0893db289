Imports System.Data.SqlClient
Imports Telerik.Web.UI


Partial Class admin_powershellscripts_resets_default
    Inherits System.Web.UI.Page

    Protected Sub RadMenu1_ItemClick(sender As Object, e As RadMenuEventArgs)
    End Sub
End Class
