' Stand-in for Telerik UI for ASP.NET AJAX (commercial; no registry serves it): RadComboBox as a plain select, with
' only the members that the page calls. Choosing an item first calls OnClientSelectedIndexChanging, then posts back
' (AutoPostBack) unless it cancelled; the postback raises SelectedIndexChanged when the chosen item changed.
Imports System.Collections.Specialized

Namespace Telerik.Web.UI

    Public Class RadComboBoxItem
        Inherits WebControl

        Public Property Text As String = ""
        Public Property Value As String = ""
        ''' <summary>
        ''' ImageUrl is kept but never rendered here, unlike RadComboBox, which shows the image
        ''' beside the item's text.
        ''' </summary>
        Public Property ImageUrl As String
    End Class

    Public Class RadComboBoxItemCollection
        Inherits List(Of RadComboBoxItem)
    End Class

    Public Class RadComboBoxSelectedIndexChangedEventArgs
        Inherits EventArgs

        Public Sub New(text As String, value As String, oldText As String, oldValue As String)
            Me.Text = text
            Me.Value = value
            Me.OldText = oldText
            Me.OldValue = oldValue
        End Sub

        Public ReadOnly Property Text As String
        Public ReadOnly Property Value As String
        Public ReadOnly Property OldText As String
        Public ReadOnly Property OldValue As String
    End Class

    Public Delegate Sub RadComboBoxSelectedIndexChangedEventHandler(sender As Object, e As RadComboBoxSelectedIndexChangedEventArgs)

    Public Class RadComboBox
        Inherits WebControl
        Implements IPostBackDataHandler

        Private _oldIndex As Integer

        Public Property Skin As String
        Public Property AutoPostBack As Boolean
        Public Property OnClientSelectedIndexChanging As String = ""
        Public ReadOnly Property Items As New RadComboBoxItemCollection

        Public Property SelectedIndex As Integer
            Get
                Return If(ViewState("SelectedIndex"), 0)
            End Get
            Set(value As Integer)
                ViewState("SelectedIndex") = value
            End Set
        End Property

        Public Event SelectedIndexChanged As RadComboBoxSelectedIndexChangedEventHandler

        ''' <summary>
        ''' The control renders as a native select element, where RadComboBox renders its own
        ''' dropdown of div and list markup around a text input.
        ''' </summary>
        Protected Overrides ReadOnly Property TagKey As HtmlTextWriterTag
            Get
                Return HtmlTextWriterTag.Select
            End Get
        End Property

        Protected Overrides Sub OnPreRender(e As EventArgs)
            MyBase.OnPreRender(e)
            ClientEvents.Register(Page)
        End Sub

        Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
            writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
            ' Only the skin's class name is written; no skin stylesheet is registered, unlike
            ' RadComboBox, which loads its embedded skin CSS.
            writer.AddAttribute(HtmlTextWriterAttribute.Class, "RadComboBox RadComboBox_" & Skin)
            writer.AddAttribute(HtmlTextWriterAttribute.Onchange, String.Format(
                "var item = this.options[this.selectedIndex]; if (RadClientEvent('{0}', this, item.text, item.value)) {{ {1} }} else {{ this.selectedIndex = {2}; }}",
                OnClientSelectedIndexChanging, If(AutoPostBack, Page.ClientScript.GetPostBackEventReference(Me, "") & ";", ""), SelectedIndex))
            MyBase.AddAttributesToRender(writer)
        End Sub

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            For index = 0 To Items.Count - 1
                writer.Write("<option value=""{0}""{1}>{2}</option>", HttpUtility.HtmlAttributeEncode(Items(index).Value),
                             If(index = SelectedIndex, " selected=""selected""", ""), HttpUtility.HtmlEncode(Items(index).Text))
            Next
        End Sub

        Public Function LoadPostData(postDataKey As String, postCollection As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            _oldIndex = SelectedIndex
            SelectedIndex = Items.FindIndex(Function(item) item.Value = postCollection(postDataKey))
            Return SelectedIndex <> _oldIndex
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
            Dim item = Items(SelectedIndex), oldItem = Items(_oldIndex)
            RaiseEvent SelectedIndexChanged(Me, New RadComboBoxSelectedIndexChangedEventArgs(item.Text, item.Value, oldItem.Text, oldItem.Value))
        End Sub
    End Class
End Namespace
