' Plain stand-in for the Telerik.Web.UI control suite (commercial, served by no registry):
' the script manager, AJAX manager and panel, code block, animations and skin registrar that the
' page calls. AJAX is not rebuilt: every postback is a full one.

Namespace Telerik.Web.UI

    Public Class RadScriptManager
        Inherits ScriptManager
    End Class

    ''' <summary>Holds its settings and renders nothing.</summary>
    Public Class RadAjaxManager
        Inherits WebControl

        Public ReadOnly Property AjaxSettings As New List(Of AjaxSetting)

        Protected Overrides Sub Render(writer As HtmlTextWriter)
        End Sub
    End Class

    Public Class AjaxSetting
        Public Property AjaxControlID As String
        Public ReadOnly Property UpdatedControls As New List(Of AjaxUpdatedControl)
    End Class

    Public Class AjaxUpdatedControl
        Public Property ControlID As String
    End Class

    Public Class RadAjaxPanel
        Inherits Panel
    End Class

    Public Class RadCodeBlock
        Inherits Control
    End Class

    Public Enum AnimationType
        OutQuint
    End Enum

    Public Class AnimationSettings
        Public Property Type As AnimationType
        Public Property Duration As Integer
    End Class

End Namespace

Namespace Telerik.Web

    Public Class SkinRegistrar
        Public Shared Function GetWebResourceUrl(page As Page, type As Type, name As String) As String
            Return page.ClientScript.GetWebResourceUrl(type, name)
        End Function
    End Class

End Namespace
