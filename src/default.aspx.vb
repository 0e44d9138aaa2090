' Backs an admin page that lists validation scripts in a RadGrid and lets the user edit, test,
' restore or delete them. Rows come from ShowAppropriateScripts, which both NeedDataSource and the
' filter list call, and which picks a query by the selected filter. During binding each row's menu
' items get a ¿-joined value that RadMenu1_ItemClick splits back into script ID, name and inbuilt
' flag. Session values shared across handlers decide whether the ScriptID column shows and whether
' editing controls are disabled. Client windows are opened by registering startup scripts.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI

Partial Class admin_powershellscripts_validation_default
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Setup runs only on the first request; postbacks keep the state that was set here.
        If Not Page.IsPostBack Then

            Passwordstate.Common.QuerySessionStatus(Page.Request.Url.AbsolutePath)

            litHead.Text = Environment.NewLine & Passwordstate.Common.ReturnCSSStyling()

            Passwordstate.GridSetting.LoadGridSettings("ValidationScripts", Session("ScreenResolution"), RadGrid1)

            ' Redirect with True ends the response, so a user without the role never reaches the
            ' passive-node step below.
            If Passwordstate.SecurityAdmin.QueryIfSecurityAdminRole("PS PowerShell Scripts") = False Then Response.Redirect("/error/nonsecurityadmin.aspx", True)

            ' On a passive node the add button and grid layout actions are turned off, and
            ' clearing OnClientClick stops its client-side handler.
            If Session("PassiveNode") = True Then
                GridActionsComboBox.Enabled = False
                AddButton.Enabled = False
                AddButton.OnClientClick = Nothing
                AddButton.CssClass = "stLink_Disabled"
            End If

        End If

    End Sub


    Protected Sub AddButton_Click(sender As Object, e As System.EventArgs) Handles AddButton.Click

        Response.Redirect("add.aspx")

    End Sub


    Protected Sub RadGrid1_ItemCommand(source As Object, e As Telerik.Web.UI.GridCommandEventArgs) Handles RadGrid1.ItemCommand

        If e.CommandName = "EditScript" Then

            ' CommandArgument holds "ScriptID¿Inbuilt"; for example "7¿True" gives ScriptID "7" and
            ' InBuilt "True".
            Dim SplitArray() As String
            SplitArray = e.CommandArgument.ToString().Split("¿"c)

            Dim ScriptID As String = SplitArray(0)
            Dim InBuilt As String = SplitArray(1)

            ' ScriptID and InBuilt are put inside single quotes in the JavaScript call, so
            ' "7¿True" becomes OpenScriptWindow('7','True');.
            Dim ScriptToRun As String = "OpenScriptWindow('" & ScriptID & "','" & InBuilt & "');"
            ScriptManager.RegisterStartupScript(Me, Me.GetType(), "OpenWindow", ScriptToRun, True)

        End If

    End Sub


    ''' <summary>
    ''' Gives each item of the row's menu the value that RadMenu1_ItemClick splits:
    ''' ScriptID¿ScriptName¿Inbuilt.
    ''' </summary>
    Protected Sub RadGrid1_ItemDataBound(sender As Object, e As Telerik.Web.UI.GridItemEventArgs) Handles RadGrid1.ItemDataBound

        If TypeOf e.Item Is Telerik.Web.UI.GridDataItem Then

            Dim item As Telerik.Web.UI.GridDataItem = e.Item
            Dim Value As String = item.GetDataKeyValue("ScriptID") & "¿" & item.GetDataKeyValue("ScriptName") & "¿" & item.GetDataKeyValue("Inbuilt")
            Dim RadMenu1 As Telerik.Web.UI.RadMenu = item.FindControl("RadMenu1")

            For Each MenuItem As Telerik.Web.UI.RadMenuItem In RadMenu1.Items(0).Items
                MenuItem.Value = Value
            Next

        End If

    End Sub


    Protected Sub GridActionsComboBox_SelectedIndexChanged(sender As Object, e As Telerik.Web.UI.RadComboBoxSelectedIndexChangedEventArgs) Handles GridActionsComboBox.SelectedIndexChanged

        Dim SelectedItem As String = GridActionsComboBox.SelectedValue

        ' The selected value sets both paging and what gets saved. "0" turns paging off and saves
        ' "0". "Save" keeps the current PageSize and saves it, for example 25. Any other value
        ' such as "50" sets PageSize to 50 and saves "50".
        If SelectedItem = "0" Then
            RadGrid1.AllowPaging = False
        ElseIf SelectedItem = "Save" Then
            SelectedItem = RadGrid1.PageSize
        Else
            RadGrid1.AllowPaging = True
            RadGrid1.PageSize = SelectedItem
        End If

        Passwordstate.GridSetting.SaveGridSettings("ValidationScripts", Session("ScreenResolution"), RadGrid1, SelectedItem)

        ' Rebinding starts from the first page so a new page size can't leave the grid on a page
        ' index past its end.
        RadGrid1.CurrentPageIndex = 0
        RadGrid1.Rebind()

        ' The combo box goes back to its placeholder text so the same action can be picked again.
        GridActionsComboBox.SelectedValue = "Grid Layout Actions..."

        Dim ScriptToRun As String = "displayPopupMessage('Grid Settings Successfully Saved.');"
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "runJavaScript", ScriptToRun, True)

    End Sub


    Protected Sub RadMenu1_ItemClick(sender As Object, e As Telerik.Web.UI.RadMenuEventArgs)

        Dim SplitArray() As String
        ' Item values have the form set in RadGrid1_ItemDataBound. For "7¿Check¿True", index 0 is
        ' "7", index 1 is "Check" and index 2 is "True".
        SplitArray = e.Item.Value.Split("¿"c)

        ' The action is chosen by the menu item's display text, so these strings must match the
        ' menu's item text exactly.
        Dim command As String = e.Item.Text

        If command = "Restore Default Script" Then

            ' Restore and Delete pass ID and name (indexes 0 and 1), while Edit and Test pass ID
            ' and inbuilt flag (indexes 0 and 2).
            Passwordstate.Script.RestoreValidationScript(SplitArray(0), SplitArray(1))

        ElseIf command = "Edit Script Settings" Then

            Dim url As String = "edit.aspx?ScriptID=" & SplitArray(0) & "&InBuilt=" & SplitArray(2)
            Response.Redirect(url)

        ElseIf command = "Test Script Manually" Then

            Dim ScriptID As String = SplitArray(0)
            Dim InBuilt As String = SplitArray(2)

            Dim ScriptToRun As String = "TestScriptManually('" & ScriptID & "','" & InBuilt & "');"
            ScriptManager.RegisterStartupScript(Me, Me.GetType(), "OpenWindow", ScriptToRun, True)

        ElseIf command = "Delete" Then

            Passwordstate.Script.DeletePasswordValidationScript(SplitArray(0), SplitArray(1))
            ' Rebinding raises NeedDataSource, which reloads the list without the deleted row.
            RadGrid1.Rebind()

        End If

    End Sub


    Protected Sub RadGrid1_NeedDataSource(ByVal source As Object, ByVal e As Telerik.Web.UI.GridNeedDataSourceEventArgs) Handles RadGrid1.NeedDataSource

        ShowAppropriateScripts()

    End Sub


    Protected Sub ShowScripts_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ShowScripts.SelectedIndexChanged

        ShowAppropriateScripts()
        ' ShowAppropriateScripts sets the DataSource, and then Rebind draws the grid from it.
        RadGrid1.Rebind()

    End Sub


    Public Sub ShowAppropriateScripts()

        ' The chosen filter is stored in the session before any query runs.
        Session("ResetScriptsCustomFilter") = ShowScripts.SelectedValue

        ' Only these two filter values assign a DataSource. Any other value leaves the grid's
        ' DataSource as it was.
        If ShowScripts.SelectedValue = "ShowAllScripts" Then
            RadGrid1.DataSource = Passwordstate.Script.QueryValidationScripts("", True, False, False)
        End If

        If ShowScripts.SelectedValue = "InbuitScripts" Then
            RadGrid1.DataSource = Passwordstate.Script.QueryValidationScripts("", False, True, False)
        End If

    End Sub


    Protected Sub RadGrid1_PreRender(sender As Object, e As EventArgs) Handles RadGrid1.PreRender

        ' Column visibility is applied on every render, so a change made by
        ' ToggleAPIIDsButton_Click shows after its rebind.
        If Session("PG-ShowWebAPIIDs") = True Then
            RadGrid1.MasterTableView.GetColumn("ScriptID").Visible = True
        Else
            RadGrid1.MasterTableView.GetColumn("ScriptID").Visible = False
        End If

    End Sub


    Protected Sub ToggleAPIIDsButton_Click(sender As Object, e As EventArgs) Handles ToggleAPIIDsButton.Click

        ' The toggle flips the session flag, and RadGrid1_PreRender reads it to show or hide the
        ' ScriptID column.
        If Session("PG-ShowWebAPIIDs") = True Then
            Session("PG-ShowWebAPIIDs") = False
            RadGrid1.Rebind()
        Else
            Session("PG-ShowWebAPIIDs") = True
            RadGrid1.Rebind()
        End If

    End Sub


    Protected Sub ReturnButton_Click(sender As Object, e As EventArgs) Handles ReturnButton.Click

        Response.Redirect("/admin/powershellscripts/default.aspx")

    End Sub

End Class
