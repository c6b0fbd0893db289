Imports System.Data.SqlClient
Imports Telerik.Web.UI


Partial Class admin_powershellscripts_resets_default
    Inherits System.Web.UI.Page

End Class
