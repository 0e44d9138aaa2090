' Plain stand-in for the Telerik.Web.UI control suite (commercial, served by no registry):
' RadGrid binds its DataSource into one GridDataItem a row, renders a plain table with a plain
' pager, and bubbles its rows' commands up as ItemCommand. Settings of the look and the client
' side are kept as plain properties and otherwise unused.

Namespace Telerik.Web.UI

    Public Class RadGrid
        Inherits WebControl
        Implements INamingContainer, IPostBackEventHandler

        Private _bound As Boolean
        Private _pageCount As Integer

        Public Property Skin As String
        ''' <summary>
        ''' Only stored: headers render as plain text, unlike Telerik, where AllowSorting makes each
        ''' header a link that sorts the grid.
        ''' </summary>
        Public Property AllowSorting As Boolean
        Public Property AutoGenerateColumns As Boolean
        Public Property ShowStatusBar As Boolean
        Public Property EnableLinqExpressions As Boolean
        Public Property DataSource As Object
        Public ReadOnly Property MasterTableView As New GridTableView
        Public ReadOnly Property GroupingSettings As New GridGroupingSettings
        Public ReadOnly Property ClientSettings As New GridClientSettings
        Public ReadOnly Property FilterMenu As New GridFilterMenu

        Public Event NeedDataSource(source As Object, e As GridNeedDataSourceEventArgs)
        Public Event ItemDataBound(sender As Object, e As GridItemEventArgs)
        Public Event ItemCommand(source As Object, e As GridCommandEventArgs)

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Table)
        End Sub

        Public Property AllowPaging As Boolean
            Get
                Return If(ViewState("AllowPaging"), False)
            End Get
            Set(value As Boolean)
                ViewState("AllowPaging") = value
            End Set
        End Property

        Public Property PageSize As Integer
            Get
                Return If(ViewState("PageSize"), 10)
            End Get
            Set(value As Integer)
                ViewState("PageSize") = value
            End Set
        End Property

        Public Property CurrentPageIndex As Integer
            Get
                Return If(ViewState("CurrentPageIndex"), 0)
            End Get
            Set(value As Integer)
                ViewState("CurrentPageIndex") = value
            End Set
        End Property

        ''' <summary>Asks for the data and makes the items of the current page anew.</summary>
        Public Sub Rebind()
            RaiseEvent NeedDataSource(Me, New GridNeedDataSourceEventArgs)
            Dim source As Object = DataSource
            If TypeOf source Is IListSource Then source = CType(source, IListSource).GetList()
            Dim rows As New List(Of Object)
            For Each row As Object In CType(source, IEnumerable)
                rows.Add(row)
            Next
            Dim first As Integer = 0
            Dim count As Integer = rows.Count
            _pageCount = 1
            If AllowPaging Then
                _pageCount = Math.Max(1, CInt(Math.Ceiling(rows.Count / PageSize)))
                CurrentPageIndex = Math.Min(CurrentPageIndex, _pageCount - 1)
                first = CurrentPageIndex * PageSize
                count = Math.Min(PageSize, rows.Count - first)
            End If
            Controls.Clear()
            For i As Integer = 0 To count - 1
                ' Items get the IDs i0, i1 and so on directly under the grid, so a row's controls
                ' post as RadGrid1$i0$... Telerik nests items under the table view with generated
                ' ctl IDs instead.
                Dim item As New GridDataItem(rows(first + i), first + i, i) With {.ID = "i" & i}
                For Each column As GridColumn In MasterTableView.Columns
                    Dim cell As New PlaceHolder
                    column.InitializeCell(cell, item.DataItem)
                    item.Controls.Add(cell)
                Next
                Controls.Add(item)
                item.DataBind()
                RaiseEvent ItemDataBound(Me, New GridItemEventArgs With {.Item = item})
            Next
            _bound = True
        End Sub

        ' A postback makes the items again before their own postback events are raised.
        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            ' NeedDataSource fires on every postback here, unlike Telerik, which rebuilds the
            ' items from view state and raises it only when a rebind is needed.
            If Page.IsPostBack Then Rebind()
        End Sub

        Protected Overrides Sub OnPreRender(e As EventArgs)
            If Not _bound Then Rebind()
            MyBase.OnPreRender(e)
        End Sub

        Protected Overrides Function OnBubbleEvent(source As Object, args As EventArgs) As Boolean
            If Not TypeOf args Is CommandEventArgs Then Return False
            RaiseEvent ItemCommand(Me, New GridCommandEventArgs(CType(args, CommandEventArgs)))
            Return True
        End Function

        ''' <summary>
        ''' A page link changes CurrentPageIndex without raising ItemCommand or PageIndexChanged,
        ''' unlike Telerik, which raises both for the Page command.
        ''' </summary>
        Public Sub RaisePostBackEvent(eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
            CurrentPageIndex = CInt(eventArgument)
            Rebind()
        End Sub

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            Dim columns As List(Of GridColumn) = MasterTableView.Columns
            writer.RenderBeginTag(HtmlTextWriterTag.Tr)
            For Each column As GridColumn In columns.FindAll(Function(c) c.Visible)
                writer.RenderBeginTag(HtmlTextWriterTag.Th)
                writer.WriteEncodedText(column.HeaderText)
                writer.RenderEndTag()
            Next
            writer.RenderEndTag()
            For Each item As Control In Controls
                writer.RenderBeginTag(HtmlTextWriterTag.Tr)
                For i As Integer = 0 To columns.Count - 1
                    If columns(i).Visible Then
                        writer.RenderBeginTag(HtmlTextWriterTag.Td)
                        item.Controls(i).RenderControl(writer)
                        writer.RenderEndTag()
                    End If
                Next
                writer.RenderEndTag()
            Next
            If _pageCount < 2 Then Return
            writer.RenderBeginTag(HtmlTextWriterTag.Tr)
            writer.AddAttribute(HtmlTextWriterAttribute.Colspan, columns.FindAll(Function(c) c.Visible).Count.ToString())
            writer.AddAttribute(HtmlTextWriterAttribute.Class, "rgPager")
            writer.RenderBeginTag(HtmlTextWriterTag.Td)
            For index As Integer = 0 To _pageCount - 1
                If index <> CurrentPageIndex Then writer.AddAttribute(HtmlTextWriterAttribute.Href, Page.ClientScript.GetPostBackClientHyperlink(Me, index.ToString(), True))
                writer.RenderBeginTag(If(index = CurrentPageIndex, HtmlTextWriterTag.Span, HtmlTextWriterTag.A))
                writer.Write(index + 1)
                writer.RenderEndTag()
                writer.Write(" ")
            Next
            writer.RenderEndTag()
            writer.RenderEndTag()
        End Sub

    End Class

    Public Class GridTableView
        Public Property DataKeyNames As String()
        Public Property ClientDataKeyNames As String()
        ''' <summary>
        ''' Only stored, and no filter row is rendered, unlike Telerik, where it adds a row of
        ''' filter boxes under the headers.
        ''' </summary>
        Public Property AllowFilteringByColumn As Boolean
        Public ReadOnly Property PagerStyle As New GridPagerStyle
        Public ReadOnly Property Columns As New List(Of GridColumn)

        Public Function GetColumn(uniqueName As String) As GridColumn
            Return Columns.Find(Function(column) column.UniqueName = uniqueName)
        End Function
    End Class

    Public MustInherit Class GridColumn
        Public Property UniqueName As String
        Public Property DataField As String
        Public Property SortExpression As String
        Public Property HeaderText As String
        Public Property DataType As Type
        Public Property AllowFiltering As Boolean = True
        Public Property Visible As Boolean = True
        Public ReadOnly Property HeaderStyle As New TableItemStyle
        Public ReadOnly Property ItemStyle As New TableItemStyle

        Friend MustOverride Sub InitializeCell(cell As Control, dataItem As Object)
    End Class

    Public Class GridTemplateColumn
        Inherits GridColumn

        Public Property ItemTemplate As ITemplate

        Friend Overrides Sub InitializeCell(cell As Control, dataItem As Object)
            ItemTemplate.InstantiateIn(cell)
        End Sub
    End Class

    Public Class GridDateTimeColumn
        Inherits GridColumn

        Public Property FilterControlWidth As Unit
        Public Property AutoPostBackOnFilter As Boolean
        Public Property CurrentFilterFunction As GridKnownFunction

        Friend Overrides Sub InitializeCell(cell As Control, dataItem As Object)
            cell.Controls.Add(New LiteralControl(HttpUtility.HtmlEncode(DataBinder.Eval(dataItem, DataField))))
        End Sub
    End Class

    Public Class GridItem
        Inherits Control
        Implements INamingContainer, IDataItemContainer

        Public Sub New(dataItem As Object, dataItemIndex As Integer, displayIndex As Integer)
            Me.DataItem = dataItem
            Me.DataItemIndex = dataItemIndex
            Me.DisplayIndex = displayIndex
        End Sub

        Public ReadOnly Property DataItem As Object Implements IDataItemContainer.DataItem
        Public ReadOnly Property DataItemIndex As Integer Implements IDataItemContainer.DataItemIndex
        Public ReadOnly Property DisplayIndex As Integer Implements IDataItemContainer.DisplayIndex
    End Class

    Public Class GridDataItem
        Inherits GridItem

        Public Sub New(dataItem As Object, dataItemIndex As Integer, displayIndex As Integer)
            MyBase.New(dataItem, dataItemIndex, displayIndex)
        End Sub

        ''' <summary>
        ''' Reads the field straight from the bound row, so the name need not be listed in
        ''' DataKeyNames, unlike Telerik, which looks the value up among the keys listed there.
        ''' </summary>
        Public Function GetDataKeyValue(keyName As String) As Object
            Return DataBinder.Eval(DataItem, keyName)
        End Function
    End Class

    Public Class GridNeedDataSourceEventArgs
        Inherits EventArgs
    End Class

    Public Class GridItemEventArgs
        Inherits EventArgs

        Public Property Item As GridItem
    End Class

    Public Class GridCommandEventArgs
        Inherits CommandEventArgs

        Public Sub New(e As CommandEventArgs)
            MyBase.New(e)
        End Sub
    End Class

    Public Enum GridPagerMode
        Advanced
    End Enum

    Public Enum GridKnownFunction
        Contains
    End Enum

    Public Class GridPagerStyle
        Public Property Mode As GridPagerMode
    End Class

    Public Class GridGroupingSettings
        Public Property CaseSensitive As Boolean
    End Class

    Public Class GridClientSettings
        Public Enum GridColumnsReorderMethod
            Reorder
        End Enum

        Public Property AllowColumnsReorder As Boolean
        Public Property ReorderColumnsOnClient As Boolean
        Public Property ColumnsReorderMethod As GridColumnsReorderMethod
        Public Property EnableRowHoverStyle As Boolean
        Public ReadOnly Property Selecting As New GridSelecting
        Public ReadOnly Property Resizing As New GridResizing
    End Class

    Public Class GridSelecting
        Public Property AllowRowSelect As Boolean
    End Class

    Public Class GridResizing
        Public Property AllowResizeToFit As Boolean
        Public Property AllowColumnResize As Boolean
        Public Property AllowRowResize As Boolean
        Public Property ResizeGridOnColumnResize As Boolean
        Public Property ClipCellContentOnResize As Boolean
        Public Property EnableRealTimeResize As Boolean
    End Class

    Public Class GridFilterMenu
        Public Property Skin As String
        Public Property EnableTheming As Boolean
        Public ReadOnly Property CollapseAnimation As New AnimationSettings
    End Class

End Namespace
