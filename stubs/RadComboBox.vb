' Plain stand-in for the Telerik.Web.UI control suite (commercial, served by no registry):
' RadComboBox renders a plain <select> and raises SelectedIndexChanged when the posted value
' differs from the selected one.

Namespace Telerik.Web.UI

    Public Class RadComboBox
        Inherits WebControl
        Implements IPostBackDataHandler

        Public Property Skin As String
        Public Property AutoPostBack As Boolean
        ''' <summary>
        ''' Never called in this stub. Telerik runs this client function before the selection
        ''' changes and lets it cancel the change.
        ''' </summary>
        Public Property OnClientSelectedIndexChanging As String
        Public ReadOnly Property Items As New List(Of RadComboBoxItem)

        Public Event SelectedIndexChanged(sender As Object, e As RadComboBoxSelectedIndexChangedEventArgs)

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Select)
        End Sub

        Private Property SelectedIndex As Integer
            Get
                Return If(ViewState("SelectedIndex"), 0)
            End Get
            Set(value As Integer)
                ViewState("SelectedIndex") = value
            End Set
        End Property

        Public Property SelectedValue As String
            Get
                Return Items(SelectedIndex).Value
            End Get
            Set(value As String)
                SelectedIndex = Items.FindIndex(Function(item) item.Value = value)
            End Set
        End Property

        Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
            writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
            If AutoPostBack Then writer.AddAttribute(HtmlTextWriterAttribute.Onchange, Page.ClientScript.GetPostBackEventReference(Me, ""))
            MyBase.AddAttributesToRender(writer)
        End Sub

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            For i As Integer = 0 To Items.Count - 1
                If i = SelectedIndex Then writer.AddAttribute(HtmlTextWriterAttribute.Selected, "selected")
                writer.AddAttribute(HtmlTextWriterAttribute.Value, Items(i).Value)
                writer.RenderBeginTag(HtmlTextWriterTag.Option)
                writer.WriteEncodedText(Items(i).Text)
                writer.RenderEndTag()
            Next
        End Sub

        Public Function LoadPostData(postDataKey As String, postCollection As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            If postCollection(postDataKey) = SelectedValue Then Return False
            SelectedValue = postCollection(postDataKey)
            Return True
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
            RaiseEvent SelectedIndexChanged(Me, New RadComboBoxSelectedIndexChangedEventArgs)
        End Sub

    End Class

    Public Class RadComboBoxItem
        Inherits WebControl

        Private _value As String

        Public Property Text As String
        ''' <summary>
        ''' Not rendered here, unlike Telerik, which shows the image beside the item's text.
        ''' </summary>
        Public Property ImageUrl As String

        Public Property Value As String
            Get
                Return If(_value, Text)
            End Get
            Set(value As String)
                _value = value
            End Set
        End Property
    End Class

    Public Class RadComboBoxSelectedIndexChangedEventArgs
        Inherits EventArgs
    End Class

End Namespace
