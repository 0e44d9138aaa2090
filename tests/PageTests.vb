''' <summary>
''' One test a job of the Password Validation Scripts page, through the host that tests/run
''' starts. Each test starts with the inbuilt scripts alone and no saved grid layout.
''' </summary>
Public Class PageTests

    ''' <summary>
    ''' Climbs four folders up from the test binaries, so the tests set up and check rows in
    ''' src/App_Data/App.db directly rather than through the page.
    ''' </summary>
    Private Shared ReadOnly DatabasePath As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../src/App_Data/App.db")

    ''' <summary>
    ''' xUnit makes a new instance for each test method, so this cleanup runs before every test.
    ''' Inbuilt rows are kept because only rows with Inbuilt false are deleted.
    ''' </summary>
    Public Sub New()
        Sql("DELETE FROM ValidationScripts WHERE NOT Inbuilt; DELETE FROM GridSettings")
    End Sub

    ''' <summary>
    ''' Parameters are name, value pairs as in Database.Prepare. All statements in Text run, and
    ''' ExecuteScalar returns the first column of the first row produced, or Nothing when no
    ''' statement yields a row.
    ''' </summary>
    Private Shared Function Sql(ByVal Text As String, ByVal ParamArray Parameters() As Object) As Object
        Using Connection As New SqliteConnection("Data Source=" & DatabasePath), Command As New SqliteCommand(Text, Connection)
            Connection.Open()
            For i As Integer = 0 To Parameters.Length - 1 Step 2
                Command.Parameters.AddWithValue(Parameters(i), Parameters(i + 1))
            Next
            Return Command.ExecuteScalar()
        End Using
    End Function

    ''' <summary>
    ''' The INSERT yields no rows, so the scalar comes from last_insert_rowid: the new ScriptID,
    ''' returned as an Object. Inbuilt is 0, so the constructor of the next test removes the row.
    ''' </summary>
    Private Shared Function AddCustomScript(ByVal ScriptName As String) As Object
        Return Sql("INSERT INTO ValidationScripts (ScriptName, Author, UpdatedBy, LastUpdated, Inbuilt, Script, DefaultScript) " &
            "VALUES (@ScriptName, 'tester', 'tester', '2026-12-01 00:00:00', 0, 'Write-Output 1', 'Write-Output 1'); SELECT last_insert_rowid()", "@ScriptName", ScriptName)
    End Function

    <Fact>
    Public Sub OpensForSecurityAdminsOnly()
        Dim Admin As New Browser()
        Assert.Equal(HttpStatusCode.OK, Admin.Open())
        Assert.Contains("Validate Active Directory Account", Admin.Html)
        Assert.Contains("Validate Windows Local Account", Admin.Html)
        Assert.DoesNotContain("ValidationScriptID", Admin.Html)

        Dim User As New Browser("user", "user")
        Assert.Equal(HttpStatusCode.Found, User.Open())
        Assert.EndsWith("/error/nonsecurityadmin.aspx", User.Location)

        Assert.Equal(HttpStatusCode.Unauthorized, New Browser("admin", "wrong").Open())
    End Sub

    <Fact>
    Public Sub FiltersInbuiltScripts()
        AddCustomScript("Custom Script")
        Dim Admin As New Browser()
        Admin.Open()
        Assert.Contains("Custom Script", Admin.Html)

        ' The event target is the option control and the posted ShowScripts value picks the
        ' filter. With only inbuilt scripts shown, the custom row goes and an inbuilt one stays.
        Admin.Post("ShowScripts$1", "", "ShowScripts", "InbuitScripts")
        Assert.DoesNotContain("Custom Script", Admin.Html)
        Assert.Contains("Validate Linux Account", Admin.Html)

        Admin.Post("ShowScripts$0", "", "ShowScripts", "ShowAllScripts")
        Assert.Contains("Custom Script", Admin.Html)
    End Sub

    <Fact>
    Public Sub GridLayoutActionsPageAndSaveTheLayout()
        ' Eight custom scripts plus the inbuilt ones make 12 rows, as checked once paging is off.
        ' With the default page size of 10, page one shows 10 rows and page two shows 2.
        For i As Integer = 1 To 8
            AddCustomScript("Custom Script " & i)
        Next
        Dim Admin As New Browser()
        Admin.Open()
        Assert.Equal(10, Admin.Rows())
        ' The pager's postback argument is the zero-based page index, so "1" opens the second
        ' page.
        Admin.Post("RadGrid1", "1")
        Assert.Equal(2, Admin.Rows())

        ' Value "0" saves page size 0, meaning all records, so all 12 rows show and the combo
        ' resets to its placeholder. A new Browser gets a new session, so its 12 rows prove the
        ' size was stored in the database.
        Admin.Post("GridActionsComboBox", "", "GridActionsComboBox", "0")
        Assert.Equal(12, Admin.Rows())
        Assert.Contains("displayPopupMessage('Grid Settings Successfully Saved.');", Admin.Html)
        Assert.Contains("<option selected=""selected"" value=""Grid Layout Actions..."">", Admin.Html)
        Dim Later As New Browser()
        Later.Open()
        Assert.Equal(12, Later.Rows())

        ' Saving 10 turns paging back on, so the pager returns and a new session also sees 10
        ' rows.
        Admin.Post("GridActionsComboBox", "", "GridActionsComboBox", "10")
        Assert.Equal(10, Admin.Rows())
        Assert.Contains("rgPager", Admin.Html)
        Later = New Browser()
        Later.Open()
        Assert.Equal(10, Later.Rows())
    End Sub

    <Fact>
    Public Sub ScriptNameOpensItsWindow()
        Dim Admin As New Browser()
        Admin.Open()
        ' Row gives the naming prefix of the matching row, such as RadGrid1$i2. Appending
        ' $LinkButton1 targets that row's Script Name link.
        Admin.Post(Admin.Row("Validate Linux Account") & "$LinkButton1", "")
        Dim ScriptID As Object = Sql("SELECT ScriptID FROM ValidationScripts WHERE ScriptName = 'Validate Linux Account'")
        ' The inbuilt script is expected with 'True' here, while the custom script in the row-menu
        ' test is expected with 'False'.
        Assert.Contains("OpenScriptWindow('" & ScriptID & "','True');", Admin.Html)
    End Sub

    <Fact>
    Public Sub RowMenuTestsRestoresDeletesAndEdits()
        Dim CustomID As Object = AddCustomScript("Custom Script")
        ' Changing the inbuilt script and its UpdatedBy makes the restore below visible in both
        ' the Script column and the grid.
        Sql("UPDATE ValidationScripts SET Script = 'changed', UpdatedBy = 'someone' WHERE ScriptName = 'Validate Linux Account'")
        Dim Admin As New Browser()
        Admin.Open()

        ' "0:j" picks child j of root item 0, as the RadMenu stub decodes it. The test expects 3
        ' to test manually, 2 to restore, 0 to delete and 1 to edit.
        Admin.Post(Admin.Row("Custom Script") & "$RadMenu1", "0:3")
        Assert.Contains("TestScriptManually('" & CustomID & "','False');", Admin.Html)

        Admin.Post(Admin.Row("Validate Linux Account") & "$RadMenu1", "0:2")
        ' After the restore, Script must equal DefaultScript again.
        Assert.Equal(Sql("SELECT DefaultScript FROM ValidationScripts WHERE ScriptName = 'Validate Linux Account'"),
            Sql("SELECT Script FROM ValidationScripts WHERE ScriptName = 'Validate Linux Account'"))

        ' After the delete, the grid shows admin, the Basic user that signed in, as UpdatedBy
        ' instead of someone, which proves the restore also stamped the user.
        Admin.Post(Admin.Row("Custom Script") & "$RadMenu1", "0:0")
        Assert.DoesNotContain("Custom Script", Admin.Html)
        Assert.Contains("<td>admin</td>", Admin.Html)
        Assert.DoesNotContain("someone", Admin.Html)

        Dim ScriptID As Object = Sql("SELECT ScriptID FROM ValidationScripts WHERE ScriptName = 'Validate Linux Account'")
        ' Edit answers with a redirect instead of a page, carrying the ScriptID and the InBuilt
        ' flag in the query string.
        Assert.Equal(HttpStatusCode.Found, Admin.Post(Admin.Row("Validate Linux Account") & "$RadMenu1", "0:1"))
        Assert.EndsWith("edit.aspx?ScriptID=" & ScriptID & "&InBuilt=True", Admin.Location)
    End Sub

    <Fact>
    Public Sub ToggleShowsAndHidesTheWebAPIIDs()
        Dim Admin As New Browser()
        Admin.Open()
        ' The button toggles, so the first post adds the ValidationScriptID column and the second
        ' removes it.
        Admin.Post("ToggleAPIIDsButton", "")
        Assert.Contains("<th>ValidationScriptID</th>", Admin.Html)
        Admin.Post("ToggleAPIIDsButton", "")
        Assert.DoesNotContain("ValidationScriptID", Admin.Html)
    End Sub

    <Fact>
    Public Sub ReturnAndAddRedirect()
        Dim Admin As New Browser()
        Admin.Open()
        Assert.Equal(HttpStatusCode.Found, Admin.Post("ReturnButton", ""))
        Assert.EndsWith("/admin/powershellscripts/default.aspx", Admin.Location)
        ' Post takes its hidden fields from the last response. After the redirect that body holds
        ' no form, so the page is opened again before the next post.
        Admin.Open()
        Admin.Post("AddButton", "")
        Assert.EndsWith("/admin/powershellscripts/validation/add.aspx", Admin.Location)
    End Sub

End Class
