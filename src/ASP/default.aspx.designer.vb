Imports System.Globalization
Imports System.Web
Imports System.Web.UI
Imports Telerik.Web.UI

Namespace ASP

    Public Class admin_powershellscripts_validation_default_aspx
        Inherits Global.admin_powershellscripts_validation_default
        Implements Global.System.Web.SessionState.IRequiresSessionState

        Public Sub New()
            Me.AppRelativeVirtualPath = "~/admin/powershellscripts/validation/default.aspx"
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            Request.ValidateInput()
        End Sub

        Private Sub BuildControlTree(target As admin_powershellscripts_validation_default_aspx)
            target.ViewStateEncryptionMode = ViewStateEncryptionMode.Always
            InitializeCulture()
            Dim parser As IParserAccessor = target
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
            parser.AddParsedSubObject(BuildControlHead1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
            parser.AddParsedSubObject(BuildControlform1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>"))
        End Sub

        ' Page head

        Private Function BuildControlHead1() As HtmlControls.HtmlHead
            Dim head As New HtmlControls.HtmlHead("head")
            Head1 = head
            head.ID = "Head1"
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(BuildStylesheetLink("~/App_Themes/stylesheet-8000.css"))
            parser.AddParsedSubObject(BuildStylesheetLink("~/App_Themes/Menu.Metro.css"))
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "<script type=""text/javascript"" src=""/App_JScript/jquery-3.3.1.min.js""></script>" & vbCrLf &
                "<script type=""text/javascript"" src=""/App_JScript/cs_library-8397.min.js""></script>" & vbCrLf))
            parser.AddParsedSubObject(New HtmlControls.HtmlTitle())
            parser.AddParsedSubObject(BuildControllitHead())
            parser.AddParsedSubObject(BuildStyleCodeBlock())
            parser.AddParsedSubObject(BuildControlRadCodeBlock1())
            Return head
        End Function

        Private Function BuildStylesheetLink(href As String) As HtmlControls.HtmlLink
            Dim link As New HtmlControls.HtmlLink()
            link.Href = href
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        Private Function BuildControllitHead() As WebControls.Literal
            Dim literal As New WebControls.Literal()
            litHead = literal
            literal.ID = "litHead"
            Return literal
        End Function

        Private Function BuildStyleCodeBlock() As RadCodeBlock
            Dim block As New RadCodeBlock()
            block.SetRenderMethodDelegate(AddressOf RenderStyleCodeBlock)
            Return block
        End Function

        Private Sub RenderStyleCodeBlock(writer As HtmlTextWriter, container As Control)
            writer.Write(vbCrLf &
                "        <style type=""text/css"">" & vbCrLf &
                "            tr.rgRow a, tr.rgAltRow a { color:#58585B !important; }" & vbCrLf &
                "            .BackgroundColorMetroOrange GridHeaderInfo_Outlook2010Silver { color: #ed4f4f !important; }" & vbCrLf &
                "        </style>" & vbCrLf &
                "        ")
            writer.Write(Telerik.Web.SkinRegistrar.GetWebResourceUrl(Me.Page, GetType(RadGrid), "Telerik.Web.UI.Skins.Metro.Common.radActionsSprite.png"))
            writer.Write(vbCrLf & "    ")
        End Sub

        Private Function BuildControlRadCodeBlock1() As RadCodeBlock
            Dim block As New RadCodeBlock()
            RadCodeBlock1 = block
            block.ID = "RadCodeBlock1"
            Dim script As New LiteralControl(vbCrLf &
                "<script type=""text/javascript"">" & vbCrLf &
                vbCrLf &
                "    function onGridMenuClicked(sender, eventArgs) {" & vbCrLf &
                "        var item = eventArgs.get_item();" & vbCrLf &
                vbCrLf &
                "        // ¿ is used so we can extract multiple values" & vbCrLf &
                "        // Arg(0) = DiscoveryJobID " & vbCrLf &
                "        // Arg(1) = JobName" & vbCrLf &
                "        // Arg(2) = Enabled " & vbCrLf &
                vbCrLf &
                "        if (item.get_text() == 'Delete') {" & vbCrLf &
                "            var alertMessage = ""Are you sure you want to delete the selected Password Validation Script?"";" & vbCrLf &
                "            var proceed = confirm(alertMessage);" & vbCrLf &
                "            if (!proceed) {" & vbCrLf &
                "                eventArgs.set_cancel(true);" & vbCrLf &
                "                sender.findItemByValue(""RootMenu"").close();" & vbCrLf &
                "            }" & vbCrLf &
                "            else" & vbCrLf &
                "                displayPopupMessage('Password Reset Script Successfully Deleted');" & vbCrLf &
                "        }" & vbCrLf &
                vbCrLf &
                "        if (item.get_text() == 'Restore Default Script') {" & vbCrLf &
                "            var alertMessage = ""Are you sure you want to restore the original Password Validation Script?"";" & vbCrLf &
                "            var proceed = confirm(alertMessage);" & vbCrLf &
                "            if (!proceed) {" & vbCrLf &
                "                eventArgs.set_cancel(true);" & vbCrLf &
                "                sender.findItemByValue(""RootMenu"").close();" & vbCrLf &
                "            }" & vbCrLf &
                "            else" & vbCrLf &
                "                displayPopupMessage('Password Validation Script Successfully Restored');" & vbCrLf &
                "        }" & vbCrLf &
                "    }" & vbCrLf &
                vbCrLf &
                "    //Open the Edit Script popup window" & vbCrLf &
                "    function OpenScriptWindow(ScriptID, InBuilt) {" & vbCrLf &
                vbCrLf &
                "        var WindowHeight = parseInt(top.self.innerHeight * .8);" & vbCrLf &
                "        var WindowWidth = parseInt(top.self.innerWidth * .8);" & vbCrLf &
                "        var strURL = '/admin/powershellscripts/validation/editscript.aspx?ScriptID=' + ScriptID;" & vbCrLf &
                "     " & vbCrLf &
                "        top.openMyRadWindow(strURL, WindowWidth, WindowHeight);" & vbCrLf &
                "    }" & vbCrLf &
                vbCrLf &
                "    //Open the Test Script Manually popup window" & vbCrLf &
                "    function TestScriptManually(ScriptID, InBuilt) {" & vbCrLf &
                vbCrLf &
                "        var WindowHeight = parseInt(top.self.innerHeight * .9);" & vbCrLf &
                "        var WindowWidth = parseInt(top.self.innerWidth * .9);" & vbCrLf &
                "        var strURL = '/admin/powershellscripts/validation/testscript.aspx?ScriptID=' + ScriptID;" & vbCrLf &
                vbCrLf &
                "        top.openMyRadWindow(strURL, WindowWidth, WindowHeight);" & vbCrLf &
                "    }" & vbCrLf &
                vbCrLf &
                "</script>" & vbCrLf)
            CType(block, IParserAccessor).AddParsedSubObject(script)
            Return block
        End Function

        ' Page body

        Private Function BuildControlform1() As HtmlControls.HtmlForm
            Dim pageForm As New HtmlControls.HtmlForm()
            form1 = pageForm
            pageForm.ID = "form1"
            Dim parser As IParserAccessor = pageForm
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            parser.AddParsedSubObject(BuildControlRadScriptManager1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            parser.AddParsedSubObject(BuildControlRadAjaxManager1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <div id=""outerPageContainer"" class=""outerPageContainer"">" & vbCrLf & "        "))
            parser.AddParsedSubObject(BuildControlMainPanel())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    </div>" & vbCrLf & "    " & vbCrLf & "    "))
            Return pageForm
        End Function

        Private Function BuildControlRadScriptManager1() As RadScriptManager
            Dim manager As New RadScriptManager()
            RadScriptManager1 = manager
            manager.ID = "RadScriptManager1"
            manager.AsyncPostBackTimeout = 3600
            Return manager
        End Function

        Private Function BuildControlRadAjaxManager1() As RadAjaxManager
            Dim manager As New RadAjaxManager()
            RadAjaxManager1 = manager
            manager.ApplyStyleSheetSkin(Me)
            manager.ID = "RadAjaxManager1"
            CType(manager, IAttributeAccessor).SetAttribute("AsyncPostBackTimeout", "3600")
            Dim setting As New AjaxSetting()
            setting.AjaxControlID = "RadGrid1"
            Dim updated As New AjaxUpdatedControl()
            updated.ControlID = "RadGrid1"
            setting.UpdatedControls.Add(updated)
            manager.AjaxSettings.Add(setting)
            Return manager
        End Function

        Private Function BuildControlMainPanel() As RadAjaxPanel
            Dim panel As New RadAjaxPanel()
            MainPanel = panel
            panel.ApplyStyleSheetSkin(Me)
            panel.ID = "MainPanel"
            panel.Width = WebControls.Unit.Percentage(100)
            panel.Height = WebControls.Unit.Percentage(100)
            panel.CssClass = "mainPanel"
            Dim parser As IParserAccessor = panel
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "        <div id=""innerPageContainer"" class=""innerPageContainer"" style=""overflow: visible;"">" & vbCrLf &
                "            <div id=""paddingContainer"" class=""paddingContainer"">" & vbCrLf &
                "         <div class=""title"">"))
            parser.AddParsedSubObject(BuildControlImage2())
            parser.AddParsedSubObject(New LiteralControl("&nbsp;Password Validation Scripts</div> " & vbCrLf &
                "    <div class=""line"" style=""width: 270px;""></div>  " & vbCrLf &
                "    <div>Below are all the Password Validation Scripts you can use to validate the password stored in Passwordstate, and on the remote system, are correct.<br /><br />" & vbCrLf &
                "     <fieldset style=""height: 50px; width: 320px;"">" & vbCrLf &
                "        <legend>Script Filters</legend>" & vbCrLf &
                "        <div style=""padding: 5px;"">" & vbCrLf &
                vbCrLf &
                "          "))
            parser.AddParsedSubObject(BuildControlShowScripts())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "        </div>" & vbCrLf &
                "    </fieldset>" & vbCrLf &
                "    <br />" & vbCrLf &
                "    </div>" & vbCrLf &
                "    " & vbCrLf &
                "     "))
            parser.AddParsedSubObject(BuildControlRadGrid1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <div style=""margin-top: 8px;"">" & vbCrLf & "    "))
            ReturnButton = BuildActionButton("ReturnButton", "Return Previous Screen")
            parser.AddParsedSubObject(ReturnButton)
            parser.AddParsedSubObject(New LiteralControl("&nbsp;|&nbsp;" & vbCrLf & "    "))
            AddButton = BuildActionButton("AddButton", "Add New Script")
            parser.AddParsedSubObject(AddButton)
            parser.AddParsedSubObject(New LiteralControl("&nbsp;|&nbsp;" & vbCrLf & "    "))
            ToggleAPIIDsButton = BuildActionButton("ToggleAPIIDsButton", "Toggle Visibility of Web API IDs")
            parser.AddParsedSubObject(ToggleAPIIDsButton)
            parser.AddParsedSubObject(New LiteralControl("&nbsp;|&nbsp;" & vbCrLf & "    "))
            parser.AddParsedSubObject(BuildControlGridActions())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    </div>" & vbCrLf & "    </div>" & vbCrLf & "            </div>" & vbCrLf & "    "))
            Return panel
        End Function

        Private Function BuildControlImage2() As WebControls.Image
            Dim image As New WebControls.Image()
            Image2 = image
            image.ApplyStyleSheetSkin(Me)
            image.ID = "Image2"
            image.ImageUrl = "~/images/black-powershell-16.png"
            image.ImageAlign = WebControls.ImageAlign.NotSet
            CType(image, IAttributeAccessor).SetAttribute("style", "margin-bottom: -2px;")
            Return image
        End Function

        Private Function BuildControlShowScripts() As WebControls.RadioButtonList
            Dim list As New WebControls.RadioButtonList()
            ShowScripts = list
            list.ApplyStyleSheetSkin(Me)
            list.ID = "ShowScripts"
            list.RepeatDirection = WebControls.RepeatDirection.Horizontal
            list.AutoPostBack = True
            CType(list, IAttributeAccessor).SetAttribute("style", "float: left;")
            Dim allItem As New WebControls.ListItem()
            allItem.Value = "ShowAllScripts"
            allItem.Selected = True
            allItem.Text = "Show all Scripts"
            list.Items.Add(allItem)
            Dim inbuiltItem As New WebControls.ListItem()
            inbuiltItem.Value = "InbuitScripts"
            inbuiltItem.Text = "Show only Inbuilt Scripts"
            list.Items.Add(inbuiltItem)
            Return list
        End Function

        Private Function BuildActionButton(id As String, text As String) As WebControls.LinkButton
            Dim button As New WebControls.LinkButton()
            button.ApplyStyleSheetSkin(Me)
            button.ID = id
            button.CssClass = "stLink"
            button.CausesValidation = False
            CType(button, IParserAccessor).AddParsedSubObject(New LiteralControl(text))
            Return button
        End Function

        Private Function BuildControlGridActions() As HtmlControls.HtmlGenericControl
            Dim div As New HtmlControls.HtmlGenericControl("div")
            GridActions = div
            div.ID = "GridActions"
            CType(div, IAttributeAccessor).SetAttribute("style", "display:inline;")
            Dim parser As IParserAccessor = div
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(BuildControlGridActionsComboBox())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Return div
        End Function

        Private Function BuildControlGridActionsComboBox() As RadComboBox
            Dim combo As New RadComboBox()
            GridActionsComboBox = combo
            combo.ApplyStyleSheetSkin(Me)
            combo.ID = "GridActionsComboBox"
            combo.Skin = "Metro"
            combo.Width = WebControls.Unit.Pixel(160)
            combo.AutoPostBack = True
            combo.OnClientSelectedIndexChanging = "GridActionsIndexChanging"
            Dim headerItem As New RadComboBoxItem()
            headerItem.ApplyStyleSheetSkin(Me)
            headerItem.Text = "Grid Layout Actions..."
            headerItem.Font.Italic = True
            combo.Items.Add(headerItem)
            combo.Items.Add(BuildComboItem("Save Grid Layout", "Save", "/images/black-save-16.png"))
            combo.Items.Add(BuildComboItem("Reset to 10 Records", "10", "/images/black-bars-10-16.png"))
            combo.Items.Add(BuildComboItem("Reset to 20 Records", "20", "/images/black-bars-20-16.png"))
            combo.Items.Add(BuildComboItem("Reset to 30 Records", "30", "/images/black-bars-30-16.png"))
            combo.Items.Add(BuildComboItem("Reset to 40 Records", "40", "/images/black-bars-40-16.png"))
            combo.Items.Add(BuildComboItem("Reset to 50 Records", "50", "/images/black-bars-50-16.png"))
            combo.Items.Add(BuildComboItem("Reset to All Records", "0", "/images/black-bars-all-16.png"))
            Return combo
        End Function

        Private Function BuildComboItem(text As String, value As String, imageUrl As String) As RadComboBoxItem
            Dim item As New RadComboBoxItem()
            item.ApplyStyleSheetSkin(Me)
            item.Text = text
            item.Value = value
            item.ImageUrl = imageUrl
            Return item
        End Function

        ' Script grid

        Private Function BuildControlRadGrid1() As RadGrid
            Dim grid As New RadGrid()
            RadGrid1 = grid
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = "RadGrid1"
            grid.AllowPaging = True
            grid.AllowSorting = True
            grid.Skin = "Metro"
            grid.AutoGenerateColumns = False
            CType(grid, IAttributeAccessor).SetAttribute("AllowColumnResize", "True")
            grid.PageSize = 10
            grid.ShowStatusBar = True
            grid.EnableLinqExpressions = False

            Dim view As GridTableView = grid.MasterTableView
            view.DataKeyNames = New String() {"ScriptID", "ScriptName", "Inbuilt"}
            view.ClientDataKeyNames = New String() {"ScriptID", "ScriptName", "Inbuilt"}
            view.AllowFilteringByColumn = False
            view.PagerStyle.Mode = GridPagerMode.Advanced
            view.Columns.Add(BuildActionsColumn())
            view.Columns.Add(BuildScriptIDColumn())
            view.Columns.Add(BuildScriptNameColumn())
            view.Columns.Add(BuildDescriptionColumn())
            view.Columns.Add(BuildAuthorColumn())
            view.Columns.Add(BuildUpdatedByColumn())
            view.Columns.Add(BuildLastUpdatedColumn())
            view.Columns.Add(BuildUsageCountColumn())
            view.Columns.Add(BuildInbuiltColumn())

            grid.GroupingSettings.CaseSensitive = False

            grid.ClientSettings.AllowColumnsReorder = True
            grid.ClientSettings.ReorderColumnsOnClient = False
            grid.ClientSettings.ColumnsReorderMethod = GridClientSettings.GridColumnsReorderMethod.Reorder
            grid.ClientSettings.EnableRowHoverStyle = True
            grid.ClientSettings.Selecting.AllowRowSelect = False
            grid.ClientSettings.Resizing.AllowResizeToFit = True
            grid.ClientSettings.Resizing.AllowColumnResize = True
            grid.ClientSettings.Resizing.AllowRowResize = False
            grid.ClientSettings.Resizing.ResizeGridOnColumnResize = False
            grid.ClientSettings.Resizing.ClipCellContentOnResize = False
            grid.ClientSettings.Resizing.EnableRealTimeResize = False

            grid.FilterMenu.Skin = "Metro"
            grid.FilterMenu.EnableTheming = True
            grid.FilterMenu.CollapseAnimation.Type = AnimationType.OutQuint
            grid.FilterMenu.CollapseAnimation.Duration = 200
            Return grid
        End Function

        Private Function BuildTemplateLiteral(text As String) As LiteralControl
            Dim literal As New LiteralControl(text)
            literal.TemplateControl = Me
            Return literal
        End Function

        Private Function BuildBoundLiteral(handler As EventHandler) As DataBoundLiteralControl
            Dim literal As New DataBoundLiteralControl(1, 1)
            literal.TemplateControl = Me
            AddHandler literal.DataBinding, handler
            Return literal
        End Function

        ' Actions column

        Private Function BuildActionsColumn() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildActionsTemplate, Nothing)
            column.UniqueName = "ActionsColumn"
            column.HeaderText = "Actions"
            column.AllowFiltering = False
            column.HeaderStyle.HorizontalAlign = WebControls.HorizontalAlign.Center
            column.ItemStyle.HorizontalAlign = WebControls.HorizontalAlign.Left
            column.HeaderStyle.Width = WebControls.Unit.Pixel(60)
            column.ItemStyle.Width = WebControls.Unit.Pixel(60)
            Return column
        End Function

        Private Sub BuildActionsTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(BuildTemplateLiteral(vbCrLf & "        "))
            parser.AddParsedSubObject(BuildActionsMenu())
            parser.AddParsedSubObject(BuildTemplateLiteral(vbCrLf & "                    "))
        End Sub

        Private Function BuildActionsMenu() As RadMenu
            Dim menu As New RadMenu()
            menu.TemplateControl = Me
            menu.ApplyStyleSheetSkin(Me)
            menu.ID = "RadMenu1"
            menu.Skin = "Metro"
            CType(menu, IAttributeAccessor).SetAttribute("style", "padding-left: 15px; z-index: 10;")
            menu.OnClientItemClicking = "onGridMenuClicked"
            menu.BorderColor = System.Drawing.Color.Transparent
            menu.BackColor = System.Drawing.Color.Transparent
            menu.ForeColor = System.Drawing.Color.Transparent
            menu.ClickToOpen = True
            menu.ExpandAnimation.Duration = 1
            menu.CollapseAnimation.Duration = 1

            Dim rootItem As New RadMenuItem()
            rootItem.ApplyStyleSheetSkin(Me)
            rootItem.GroupSettings.OffsetY = 2
            rootItem.GroupSettings.OffsetX = 1
            rootItem.PostBack = False
            CType(rootItem, IAttributeAccessor).SetAttribute("style", "height:18px; margin-top: -2px; cursor: pointer;")
            rootItem.ImageUrl = "~/images/action3.png"
            rootItem.HoveredImageUrl = "~/images/action3_hover.png"
            rootItem.ExpandedImageUrl = "~/images/action3_expanded.png"
            rootItem.Value = "RootMenu"
            rootItem.Items.Add(BuildMenuItem("Delete", "~/images/black-delete-16.png"))
            rootItem.Items.Add(BuildMenuItem("Edit Script Settings", "~/images/black-scripts-16.png"))
            rootItem.Items.Add(BuildMenuItem("Restore Default Script", "~/images/black-change-access-16.png"))
            rootItem.Items.Add(BuildMenuItem("Test Script Manually", "~/images/black-run-16.png"))
            menu.Items.Add(rootItem)

            AddHandler menu.ItemClick, AddressOf RadMenu1_ItemClick
            Return menu
        End Function

        Private Function BuildMenuItem(text As String, imageUrl As String) As RadMenuItem
            Dim item As New RadMenuItem()
            item.ApplyStyleSheetSkin(Me)
            item.FocusedCssClass = "BaseColor"
            item.Text = text
            item.ImageUrl = imageUrl
            CType(item, IAttributeAccessor).SetAttribute("style", "cursor: pointer;")
            Return item
        End Function

        ' ScriptID column

        Private Function BuildScriptIDColumn() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildScriptIDTemplate, Nothing)
            column.DataField = "ScriptID"
            column.UniqueName = "ScriptID"
            column.SortExpression = "ScriptID"
            column.HeaderText = "ValidationScriptID"
            column.DataType = GetType(Integer)
            column.HeaderStyle.HorizontalAlign = WebControls.HorizontalAlign.Center
            column.ItemStyle.HorizontalAlign = WebControls.HorizontalAlign.Center
            column.HeaderStyle.ForeColor = System.Drawing.Color.FromArgb(255, 51, 51)
            column.HeaderStyle.Width = WebControls.Unit.Pixel(100)
            column.ItemStyle.Width = WebControls.Unit.Pixel(100)
            column.ItemStyle.ForeColor = System.Drawing.Color.FromArgb(255, 51, 51)
            column.Visible = False
            Return column
        End Function

        Private Sub BuildScriptIDTemplate(container As Control)
            Dim literal As New DataBoundLiteralControl(1, 1)
            literal.TemplateControl = Me
            literal.SetStaticString(0, vbCrLf & "            ")
            AddHandler literal.DataBinding, AddressOf BindScriptID
            CType(container, IParserAccessor).AddParsedSubObject(literal)
        End Sub

        Public Sub BindScriptID(sender As Object, e As EventArgs)
            Dim literal As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            literal.SetDataBoundString(0, Convert.ToString(Me.Eval("ScriptID"), CultureInfo.CurrentCulture))
        End Sub

        ' ScriptName column

        Private Function BuildScriptNameColumn() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildScriptNameTemplate, Nothing)
            column.UniqueName = "ScriptName"
            column.DataField = "ScriptName"
            column.SortExpression = "ScriptName"
            column.HeaderText = "Script Name"
            column.HeaderStyle.HorizontalAlign = WebControls.HorizontalAlign.Left
            column.ItemStyle.HorizontalAlign = WebControls.HorizontalAlign.Left
            Return column
        End Function

        Private Sub BuildScriptNameTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(BuildTemplateLiteral(vbCrLf & "                "))
            parser.AddParsedSubObject(BuildScriptImage())
            parser.AddParsedSubObject(BuildTemplateLiteral(vbCrLf & "                "))
            parser.AddParsedSubObject(BuildScriptLinkButton())
            parser.AddParsedSubObject(BuildTemplateLiteral(vbCrLf & "            "))
        End Sub

        Private Function BuildScriptImage() As WebControls.Image
            Dim image As New WebControls.Image()
            image.TemplateControl = Me
            image.ApplyStyleSheetSkin(Me)
            image.ID = "ScriptImage"
            image.BorderWidth = WebControls.Unit.Pixel(0)
            image.ImageUrl = "~/images/black-powershell-16.png"
            CType(image, IAttributeAccessor).SetAttribute("Style", "vertical-align: middle; margin-top: -2px; width: 14px; height: 14px;")
            Return image
        End Function

        Private Function BuildScriptLinkButton() As WebControls.LinkButton
            Dim button As New WebControls.LinkButton()
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me)
            button.ID = "LinkButton1"
            button.CssClass = "GridHyperlink"
            button.CommandName = "EditScript"
            Dim text As New DataBoundLiteralControl(1, 1)
            AddHandler text.DataBinding, AddressOf BindScriptName
            CType(button, IParserAccessor).AddParsedSubObject(text)
            AddHandler button.DataBinding, AddressOf BindScriptCommand
            Return button
        End Function

        Public Sub BindScriptName(sender As Object, e As EventArgs)
            Dim literal As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            literal.SetDataBoundString(0, HttpUtility.HtmlEncode(Me.Eval("ScriptName")))
        End Sub

        Public Sub BindScriptCommand(sender As Object, e As EventArgs)
            Dim button As WebControls.LinkButton = CType(sender, WebControls.LinkButton)
            button.CommandArgument = String.Format("{0}¿{1}", Me.Eval("ScriptID"), Me.Eval("Inbuilt"))
        End Sub

        ' ScriptDescription column

        Private Function BuildDescriptionColumn() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildDescriptionTemplate, Nothing)
            column.DataField = "ScriptDescription"
            column.UniqueName = "ScriptDescription"
            column.SortExpression = "ScriptDescription"
            column.HeaderText = "Description"
            column.DataType = GetType(String)
            Return column
        End Function

        Private Sub BuildDescriptionTemplate(container As Control)
            CType(container, IParserAccessor).AddParsedSubObject(BuildBoundLiteral(AddressOf BindDescription))
        End Sub

        Public Sub BindDescription(sender As Object, e As EventArgs)
            Dim literal As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            literal.SetDataBoundString(0, HttpUtility.HtmlEncode(Me.Eval("ScriptDescription")))
        End Sub

        ' Author column

        Private Function BuildAuthorColumn() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildAuthorTemplate, Nothing)
            column.DataField = "Author"
            column.UniqueName = "Author"
            column.SortExpression = "Author"
            column.HeaderText = "Author"
            column.DataType = GetType(String)
            column.HeaderStyle.HorizontalAlign = WebControls.HorizontalAlign.Center
            column.ItemStyle.HorizontalAlign = WebControls.HorizontalAlign.Center
            Return column
        End Function

        Private Sub BuildAuthorTemplate(container As Control)
            CType(container, IParserAccessor).AddParsedSubObject(BuildBoundLiteral(AddressOf BindAuthor))
        End Sub

        Public Sub BindAuthor(sender As Object, e As EventArgs)
            Dim literal As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            literal.SetDataBoundString(0, HttpUtility.HtmlEncode(Me.Eval("Author")))
        End Sub

        ' UpdatedBy column

        Private Function BuildUpdatedByColumn() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildUpdatedByTemplate, Nothing)
            column.DataField = "UpdatedBy"
            column.UniqueName = "UpdatedBy"
            column.SortExpression = "UpdatedBy"
            column.HeaderText = "Updated By"
            column.DataType = GetType(String)
            column.HeaderStyle.HorizontalAlign = WebControls.HorizontalAlign.Center
            column.ItemStyle.HorizontalAlign = WebControls.HorizontalAlign.Center
            Return column
        End Function

        Private Sub BuildUpdatedByTemplate(container As Control)
            CType(container, IParserAccessor).AddParsedSubObject(BuildBoundLiteral(AddressOf BindUpdatedBy))
        End Sub

        Public Sub BindUpdatedBy(sender As Object, e As EventArgs)
            Dim literal As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            literal.SetDataBoundString(0, HttpUtility.HtmlEncode(Me.Eval("UpdatedBy")))
        End Sub

        ' LastUpdated column

        Private Function BuildLastUpdatedColumn() As GridDateTimeColumn
            Dim column As New GridDateTimeColumn()
            column.DataField = "LastUpdated"
            column.HeaderText = "Last Updated"
            column.SortExpression = "LastUpdated"
            column.UniqueName = "LastUpdated"
            column.DataType = GetType(DateTime)
            column.ItemStyle.Width = WebControls.Unit.Pixel(175)
            column.HeaderStyle.Width = WebControls.Unit.Pixel(175)
            column.FilterControlWidth = WebControls.Unit.Pixel(140)
            column.AutoPostBackOnFilter = True
            column.CurrentFilterFunction = GridKnownFunction.Contains
            column.HeaderStyle.HorizontalAlign = WebControls.HorizontalAlign.Center
            column.ItemStyle.HorizontalAlign = WebControls.HorizontalAlign.Center
            Return column
        End Function

        ' UsageCount column

        Private Function BuildUsageCountColumn() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildUsageCountTemplate, Nothing)
            column.DataField = "UsageCount"
            column.UniqueName = "UsageCount"
            column.SortExpression = "UsageCount"
            column.HeaderText = "Usage Count"
            column.DataType = GetType(String)
            column.HeaderStyle.Width = WebControls.Unit.Pixel(140)
            column.ItemStyle.Width = WebControls.Unit.Pixel(140)
            column.HeaderStyle.HorizontalAlign = WebControls.HorizontalAlign.Center
            column.ItemStyle.HorizontalAlign = WebControls.HorizontalAlign.Center
            Return column
        End Function

        Private Sub BuildUsageCountTemplate(container As Control)
            CType(container, IParserAccessor).AddParsedSubObject(BuildBoundLiteral(AddressOf BindUsageCount))
        End Sub

        Public Sub BindUsageCount(sender As Object, e As EventArgs)
            Dim literal As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            literal.SetDataBoundString(0, HttpUtility.HtmlEncode(Me.Eval("UsageCount")))
        End Sub

        ' Inbuilt column

        Private Function BuildInbuiltColumn() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildInbuiltTemplate, Nothing)
            column.DataField = "Inbuilt"
            column.UniqueName = "Inbuilt"
            column.SortExpression = "Inbuilt"
            column.HeaderText = "In-Built Script"
            column.DataType = GetType(String)
            column.HeaderStyle.Width = WebControls.Unit.Pixel(110)
            column.ItemStyle.Width = WebControls.Unit.Pixel(110)
            column.HeaderStyle.HorizontalAlign = WebControls.HorizontalAlign.Center
            column.ItemStyle.HorizontalAlign = WebControls.HorizontalAlign.Center
            Return column
        End Function

        Private Sub BuildInbuiltTemplate(container As Control)
            Dim parser As IParserAccessor = container
            Dim image As New WebControls.Image()
            image.TemplateControl = Me
            image.ApplyStyleSheetSkin(Me)
            image.ID = "EnabledImage"
            image.BorderWidth = WebControls.Unit.Pixel(0)
            CType(image, IAttributeAccessor).SetAttribute("Style", "vertical-align: middle;")
            AddHandler image.DataBinding, AddressOf BindInbuiltImage
            parser.AddParsedSubObject(image)
            parser.AddParsedSubObject(BuildTemplateLiteral(vbCrLf & "        "))
        End Sub

        Public Sub BindInbuiltImage(sender As Object, e As EventArgs)
            Dim image As WebControls.Image = CType(sender, WebControls.Image)
            Dim item As GridItem = CType(image.BindingContainer, GridItem)
            image.ImageUrl = Convert.ToString(IIf(DataBinder.Eval(item.DataItem, "Inbuilt") = "True", "/images/yes.png", "/images/no.png"), CultureInfo.CurrentCulture)
        End Sub

    End Class

End Namespace
