' Plain stand-in for the Telerik.Web.UI control suite (commercial, served by no registry):
' RadMenu renders its root item and that item's children as plain links; a child posts back and
' raises ItemClick.

Namespace Telerik.Web.UI

    Public Class RadMenu
        Inherits WebControl
        Implements IPostBackEventHandler

        Public Property Skin As String
        ''' <summary>
        ''' Never called here. Telerik runs this client function before ItemClick and lets it cancel
        ''' the click.
        ''' </summary>
        Public Property OnClientItemClicking As String
        Public Property ClickToOpen As Boolean
        Public ReadOnly Property ExpandAnimation As New AnimationSettings
        Public ReadOnly Property CollapseAnimation As New AnimationSettings
        Public ReadOnly Property Items As New List(Of RadMenuItem)

        Public Event ItemClick(sender As Object, e As RadMenuEventArgs)

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            For i As Integer = 0 To Items.Count - 1
                writer.Write(HttpUtility.HtmlEncode(Items(i).Text))
                For j As Integer = 0 To Items(i).Items.Count - 1
                    writer.Write(" ")
                    writer.AddAttribute(HtmlTextWriterAttribute.Href, Page.ClientScript.GetPostBackClientHyperlink(Me, i & ":" & j, True))
                    writer.RenderBeginTag(HtmlTextWriterTag.A)
                    writer.Write(HttpUtility.HtmlEncode(Items(i).Items(j).Text))
                    writer.RenderEndTag()
                Next
            Next
        End Sub

        Public Sub RaisePostBackEvent(eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
            Dim path() As String = eventArgument.Split(":"c)
            RaiseEvent ItemClick(Me, New RadMenuEventArgs With {.Item = Items(CInt(path(0))).Items(CInt(path(1)))})
        End Sub

    End Class

    Public Class RadMenuItem
        Inherits WebControl

        Public Property Text As String
        Public Property Value As String
        ''' <summary>
        ''' Ignored: every child renders as a postback link, unlike Telerik, where False keeps the
        ''' click on the client.
        ''' </summary>
        Public Property PostBack As Boolean = True
        Public Property ImageUrl As String
        Public Property HoveredImageUrl As String
        Public Property ExpandedImageUrl As String
        Public Property FocusedCssClass As String
        Public ReadOnly Property GroupSettings As New MenuItemGroupSettings
        Public ReadOnly Property Items As New List(Of RadMenuItem)
    End Class

    Public Class MenuItemGroupSettings
        Public Property OffsetX As Integer
        Public Property OffsetY As Integer
    End Class

    Public Class RadMenuEventArgs
        Inherits EventArgs

        Public Property Item As RadMenuItem
    End Class

End Namespace
