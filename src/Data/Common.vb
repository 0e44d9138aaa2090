Namespace Passwordstate

    Public Class Common

        ''' <summary>
        ''' The signed-in account that QuerySessionStatus keeps in the session.
        ''' </summary>
        Friend Shared ReadOnly Property UserID As String
            Get
                Return HttpContext.Current.Session("UserID")
            End Get
        End Property

        ''' <summary>
        ''' On the first request of a session, keeps the account that the host signed in and
        ''' whether this server is the passive node of a high-availability pair.
        ''' </summary>
        Public Shared Sub QuerySessionStatus(ByVal PagePath As String)

            Dim Session As SessionState.HttpSessionState = HttpContext.Current.Session

            If Session("UserID") Is Nothing Then
                Session("UserID") = HttpContext.Current.Request.ServerVariables("REMOTE_USER")
                Session("PassiveNode") = CBool(ConfigurationManager.AppSettings("PassiveNode"))
            End If

        End Sub

        ''' <summary>
        ''' The style block for the page's own CSS classes.
        ''' </summary>
        Public Shared Function ReturnCSSStyling() As String

            Return "<style type=""text/css"">" & Environment.NewLine &
                "    .stLink { color: #2a6ebb; text-decoration: none; cursor: pointer; }" & Environment.NewLine &
                "    .stLink_Disabled { color: #a0a0a0; text-decoration: none; cursor: default; }" & Environment.NewLine &
                "    .GridHyperlink { color: #58585B; text-decoration: none; }" & Environment.NewLine &
                "    .BaseColor { background-color: #ed4f4f; color: #ffffff; }" & Environment.NewLine &
                "</style>"

        End Function

    End Class

End Namespace
