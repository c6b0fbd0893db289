' Stand-in for Telerik UI for ASP.NET AJAX (commercial; no registry serves it): RadMenu and its items, with only the
' members that the page calls. An item with sub-items opens them on click; an item that posts back first calls the
' menu's OnClientItemClicking function, then posts back unless it cancelled, and the menu raises ItemClick.
Namespace Telerik.Web.UI

    Public Class MenuItemGroupSettings
        Public Property OffsetX As Integer
        Public Property OffsetY As Integer
    End Class

    Public Class RadMenuItem
        Inherits WebControl

        Public Property Text As String = ""
        Public Property Value As String = ""
        Public Property ImageUrl As String = ""
        ''' <summary>
        ''' Kept but never rendered in this stub, like the next two; Telerik's RadMenuItem shows
        ''' these images and applies the class.
        ''' </summary>
        Public Property HoveredImageUrl As String
        Public Property ExpandedImageUrl As String
        Public Property FocusedCssClass As String
        Public Property PostBack As Boolean = True
        Public ReadOnly Property GroupSettings As New MenuItemGroupSettings
        Public ReadOnly Property Items As New RadMenuItemCollection
    End Class

    Public Class RadMenuItemCollection
        Inherits List(Of RadMenuItem)
    End Class

    Public Class RadMenuEventArgs
        Inherits EventArgs

        Public Sub New(item As RadMenuItem)
            Me.Item = item
        End Sub

        Public ReadOnly Property Item As RadMenuItem
    End Class

    Public Delegate Sub RadMenuEventHandler(sender As Object, e As RadMenuEventArgs)

    Public Class RadMenu
        Inherits WebControl
        Implements IPostBackEventHandler

        Public Property Skin As String
        Public Property OnClientItemClicking As String = ""
        ''' <summary>
        ''' Never read here: sub-items always open on click, whereas Telerik's RadMenu opens them on
        ''' hover unless ClickToOpen is True.
        ''' </summary>
        Public Property ClickToOpen As Boolean
        ''' <summary>
        ''' Both animations are never used: this stub shows or hides a group at once, while
        ''' Telerik's RadMenu animates it by these settings.
        ''' </summary>
        Public ReadOnly Property ExpandAnimation As New AnimationSettings
        Public ReadOnly Property CollapseAnimation As New AnimationSettings
        Public ReadOnly Property Items As New RadMenuItemCollection

        Public Event ItemClick As RadMenuEventHandler

        Protected Overrides ReadOnly Property TagKey As HtmlTextWriterTag
            Get
                Return HtmlTextWriterTag.Div
            End Get
        End Property

        Protected Overrides Sub OnPreRender(e As EventArgs)
            MyBase.OnPreRender(e)
            ClientEvents.Register(Page)
        End Sub

        Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
            writer.AddAttribute(HtmlTextWriterAttribute.Class, "RadMenu RadMenu_" & Skin)
            MyBase.AddAttributesToRender(writer)
        End Sub

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            RenderItems(writer, Items, "", "rmRootGroup")
        End Sub

        ''' <summary>Each item's postback argument is its path of indexes, such as "0:2".</summary>
        Private Sub RenderItems(writer As HtmlTextWriter, items As RadMenuItemCollection, path As String, cssClass As String)
            writer.Write("<ul class=""{0}""{1}>", cssClass, If(path = "", "", " style=""display: none;"""))
            For index = 0 To items.Count - 1
                Dim item = items(index), itemPath = path & index
                Dim action = If(item.Items.Count > 0, "var group = this.nextSibling; group.style.display = group.style.display ? '' : 'none';",
                                If(item.PostBack, Page.ClientScript.GetPostBackEventReference(Me, itemPath) & ";", ""))
                writer.Write("<li class=""rmItem"" style=""{0}""><a href=""#"" class=""rmLink"" onclick=""{1}"">", item.Attributes("style"),
                             HttpUtility.HtmlAttributeEncode(String.Format("if (RadClientEvent('{0}', this, '{1}', '{2}')) {{ {3} }} return false;",
                                 OnClientItemClicking, HttpUtility.JavaScriptStringEncode(item.Text), HttpUtility.JavaScriptStringEncode(item.Value), action)))
                If item.ImageUrl <> "" Then writer.Write("<img src=""{0}"" alt="""" />", ResolveUrl(item.ImageUrl))
                writer.Write("<span class=""rmText"">{0}</span></a>", HttpUtility.HtmlEncode(item.Text))
                If item.Items.Count > 0 Then RenderItems(writer, item.Items, itemPath & ":", "rmGroup")
                writer.Write("</li>")
            Next
            writer.Write("</ul>")
        End Sub

        Public Sub RaisePostBackEvent(eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
            Dim item As RadMenuItem = Nothing, items = Me.Items
            For Each index In eventArgument.Split(":"c)
                item = items(CInt(index))
                items = item.Items
            Next
            RaiseEvent ItemClick(Me, New RadMenuEventArgs(item))
        End Sub
    End Class
End Namespace
