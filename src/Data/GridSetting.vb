Namespace Passwordstate

    ''' <summary>
    ''' The page size that each user saved for a grid and screen resolution: 0 is all records.
    ''' </summary>
    Public Class GridSetting

        ''' <summary>
        ''' The lookup key is the signed-in user, the grid name and the resolution. When no row
        ''' matches, the method returns early and the grid keeps its own paging settings.
        ''' </summary>
        Public Shared Sub LoadGridSettings(ByVal GridName As String, ByVal ScreenResolution As String, ByVal Grid As Telerik.Web.UI.RadGrid)

            ' A null resolution becomes "" both here and when saving. In SQL, "= NULL" never
            ' matches, so a null key could never be found again.
            Dim Settings As DataTable = Database.Query("SELECT PageSize FROM GridSettings WHERE UserID = @UserID AND GridName = @GridName AND ScreenResolution = @ScreenResolution",
                "@UserID", Common.UserID, "@GridName", GridName, "@ScreenResolution", If(ScreenResolution, ""))

            If Settings.Rows.Count = 0 Then Exit Sub

            ' A saved 0 turns paging off and leaves PageSize alone, so every row shows on one
            ' page. A saved 20 turns paging on with 20 rows a page.
            Dim PageSize As Integer = Settings.Rows(0)("PageSize")
            Grid.AllowPaging = PageSize <> 0
            If PageSize <> 0 Then Grid.PageSize = PageSize

        End Sub

        Public Shared Sub SaveGridSettings(ByVal GridName As String, ByVal ScreenResolution As String, ByVal Grid As Telerik.Web.UI.RadGrid, ByVal PageSize As Integer)

            ' INSERT OR REPLACE only overwrites a row when the new row clashes with a unique or
            ' primary key on GridSettings. Otherwise it adds another row.
            Database.Execute("INSERT OR REPLACE INTO GridSettings (UserID, GridName, ScreenResolution, PageSize) VALUES (@UserID, @GridName, @ScreenResolution, @PageSize)",
                "@UserID", Common.UserID, "@GridName", GridName, "@ScreenResolution", If(ScreenResolution, ""), "@PageSize", PageSize)

        End Sub

    End Class

End Namespace
