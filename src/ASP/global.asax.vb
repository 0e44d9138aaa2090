Namespace ASP

    ''' <summary>
    ''' The application class that the page's designer file names.
    ''' </summary>
    Public Class global_asax
        Inherits System.Web.HttpApplication
    End Class

End Namespace
