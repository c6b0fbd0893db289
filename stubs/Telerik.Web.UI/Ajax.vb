' Stand-in for Telerik UI for ASP.NET AJAX (commercial; no registry serves it): the script manager, the AJAX
' manager and panel, the code block and the skin registrar, with only the members that the page calls.
' Here every postback is a whole one, so the AJAX settings are kept and do nothing.
Namespace Telerik.Web.UI

    ''' <summary>Renders its children (the page's head blocks) as they stand.</summary>
    Public Class RadCodeBlock
        Inherits Control
    End Class

    Public Class RadScriptManager
        Inherits Control

        Public Property AsyncPostBackTimeout As Integer
    End Class

    Public Class AjaxUpdatedControl
        Public Property ControlID As String
    End Class

    Public Class AjaxUpdatedControlsCollection
        Inherits List(Of AjaxUpdatedControl)
    End Class

    Public Class AjaxSetting
        Public Property AjaxControlID As String
        Public ReadOnly Property UpdatedControls As New AjaxUpdatedControlsCollection
    End Class

    Public Class AjaxSettingsCollection
        Inherits List(Of AjaxSetting)
    End Class

    Public Class RadAjaxManager
        Inherits WebControl

        Public ReadOnly Property AjaxSettings As New AjaxSettingsCollection

        Protected Overrides Sub Render(writer As HtmlTextWriter)
        End Sub
    End Class

    ''' <summary>A div with the panel's size and class.</summary>
    Public Class RadAjaxPanel
        Inherits Panel
    End Class

    Public Enum AnimationType
        OutQuint
    End Enum

    Public Class AnimationSettings
        Public Property Type As AnimationType
        Public Property Duration As Integer
    End Class

    Friend Module ClientEvents
        ''' <summary>
        ''' Registers RadClientEvent(handler, sender, text, value): calls the page's client handler by name with
        ''' (sender, args), where args.get_item() answers get_text() and get_value() and args.set_cancel(true)
        ''' cancels; returns whether the action goes on.
        ''' </summary>
        Public Sub Register(page As Page)
            page.ClientScript.RegisterClientScriptBlock(GetType(ClientEvents), "RadClientEvent",
                "function RadClientEvent(handler, sender, text, value) {" & vbLf &
                "    var cancel = false, item = { get_text: function () { return text; }, get_value: function () { return value; } };" & vbLf &
                "    if (handler) window[handler](sender, { get_item: function () { return item; }, set_cancel: function (c) { cancel = c; } });" & vbLf &
                "    return !cancel;" & vbLf & "}", True)
        End Sub
    End Module
End Namespace

Namespace Telerik.Web
    Public NotInheritable Class SkinRegistrar
        Public Shared Function GetWebResourceUrl(page As Page, type As Type, name As String) As String
            Return page.ClientScript.GetWebResourceUrl(type, name)
        End Function
    End Class
End Namespace
