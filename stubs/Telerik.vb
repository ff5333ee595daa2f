' Stand-in for the Telerik UI for ASP.NET AJAX controls that the bad passwords page uses, with no AJAX.
<Assembly: WebResource("Telerik.Web.UI.Skins.Metro.Common.radActionsSprite.png", "image/png")>

Namespace Telerik.Web
    Public Class SkinRegistrar
        Public Shared Function GetWebResourceUrl(page As Page, type As Type, name As String) As String
            Return page.ClientScript.GetWebResourceUrl(type, name)
        End Function
    End Class
End Namespace

Namespace Telerik.Web.UI

    Public Class RadCodeBlock
        Inherits Control
    End Class

    Public Class RadScriptManager
        Inherits ScriptManager
    End Class

    <ParseChildren(False)>
    Public Class RadAjaxManager
        Inherits WebControl
        ''' <summary>
        ''' Renders nothing, so this stub writes no AJAX script and every control does a full
        ''' postback; Telerik's RadAjaxManager writes client script that turns the postbacks of the
        ''' controls it lists into AJAX requests.
        ''' </summary>
        Protected Overrides Sub Render(writer As HtmlTextWriter)
        End Sub
    End Class

    Public Class RadAjaxPanel
        Inherits Panel
    End Class

    ' radClientEvent(handler, element, text, value) calls the page's client handler as (sender, args) and
    ' answers whether the action goes on.
    Module ClientEvent
        Sub Register(control As Control)
            control.Page.ClientScript.GetPostBackEventReference(control, "")
            ' Sender and args offer only the few client methods written here, a small part of
            ' Telerik's client API for menus and combo boxes.
            control.Page.ClientScript.RegisterClientScriptBlock(GetType(ClientEvent), "radClientEvent",
                "function radClientEvent(f,e,t,v){var c=false;if(f)window[f]({findItemByValue:function(){return{close:function(){e.parentNode.parentNode.style.display='none'}}}}," &
                "{get_item:function(){return{get_text:function(){return t},get_value:function(){return v}}},set_cancel:function(x){c=x}});return !c}", True)
        End Sub
    End Module

    ' Takes the looks-only settings of a settings tag and drops them.
    Public Class GridSettings
        Implements IAttributeAccessor
        Public Function GetAttribute(key As String) As String Implements IAttributeAccessor.GetAttribute
            Return Nothing
        End Function
        Public Sub SetAttribute(key As String, value As String) Implements IAttributeAccessor.SetAttribute
        End Sub
    End Class

    Public Class GridTableView
        Inherits GridSettings
        Public ReadOnly Property Columns As New DataControlFieldCollection
    End Class

    Public Class GridGroupingSettings
        Inherits GridSettings
        Public Property CaseSensitive As Boolean = True
    End Class

    Public Class GridClientSettings
        Inherits GridSettings
        Public ReadOnly Property Selecting As New GridSettings
        Public ReadOnly Property Resizing As New GridSettings
    End Class

    Public Class GridFilterMenu
        Inherits GridSettings
        Public ReadOnly Property CollapseAnimation As New GridSettings
    End Class

    Public Class GridTemplateColumn
        Inherits TemplateField
        Implements IAttributeAccessor
        Public Property DataField As String
        Public Property AllowFiltering As Boolean = True
        Public Property AutoPostBackOnFilter As Boolean
        Public Function GetAttribute(key As String) As String Implements IAttributeAccessor.GetAttribute
            Return Nothing
        End Function
        Public Sub SetAttribute(key As String, value As String) Implements IAttributeAccessor.SetAttribute
        End Sub
    End Class

    Public Class GridNeedDataSourceEventArgs
        Inherits EventArgs
    End Class

    Public Class RadGrid
        Inherits GridView

        Private bound As Boolean
        Public Event NeedDataSource As EventHandler(Of GridNeedDataSourceEventArgs)
        Public ReadOnly Property MasterTableView As New GridTableView
        Public ReadOnly Property GroupingSettings As New GridGroupingSettings
        Public ReadOnly Property ClientSettings As New GridClientSettings
        Public ReadOnly Property FilterMenu As New GridFilterMenu
        Public Property AllowFilteringByColumn As Boolean

        Public Sub New()
            ShowHeaderWhenEmpty = True
        End Sub

        Public Overrides ReadOnly Property Columns As DataControlFieldCollection
            Get
                Return MasterTableView.Columns
            End Get
        End Property

        Public Property CurrentPageIndex As Integer
            Get
                Return PageIndex
            End Get
            Set(value As Integer)
                PageIndex = value
            End Set
        End Property

        ' Asks the page for its data, then sorts and filters it as the grid's header and filter row say.
        Public Sub Rebind()
            bound = True
            RaiseEvent NeedDataSource(Me, New GridNeedDataSourceEventArgs)
            Dim table As DataTable = DataSource
            table.CaseSensitive = GroupingSettings.CaseSensitive
            ' Every filter matches values that contain the typed text, and no filter function can
            ' be chosen; in Telerik's RadGrid, FilterMenu lists the functions, but here it holds
            ' none.
            Dim filters = From column In Columns.OfType(Of GridTemplateColumn)()
                          Where ViewState("Filter" & column.DataField) <> ""
                          Select String.Format("[{0}] LIKE '%{1}%'", column.DataField, Regex.Replace(ViewState("Filter" & column.DataField), "[\[\]*%]", "[$0]").Replace("'", "''"))
            DataSource = New DataView(table) With {.Sort = ViewState("Sort"), .RowFilter = String.Join(" AND ", filters)}
            DataBind()
        End Sub

        Protected Overrides Sub OnPreRender(e As EventArgs)
            If Not bound AndAlso Not Page.IsPostBack Then Rebind()
            MyBase.OnPreRender(e)
        End Sub

        Protected Overrides Sub OnSorting(e As GridViewSortEventArgs)
            ' Clicking one header goes "BadPassword", then "BadPassword DESC", then "BadPassword"
            ' again, so it never goes back to unsorted; Telerik's RadGrid by default goes from
            ' descending back to no sort.
            ViewState("Sort") = If(ViewState("Sort") = e.SortExpression, e.SortExpression & " DESC", e.SortExpression)
            Rebind()
        End Sub

        Protected Overrides Sub OnPageIndexChanging(e As GridViewPageEventArgs)
            PageIndex = e.NewPageIndex
            Rebind()
        End Sub

        ' Adds the filter row under the header: a text box for each column that allows filtering.
        Protected Overrides Function CreateChildControls(data As IEnumerable, dataBinding As Boolean) As Integer
            CreateChildControls = MyBase.CreateChildControls(data, dataBinding)
            If Not AllowFilteringByColumn OrElse HeaderRow Is Nothing Then Exit Function
            Dim row As New GridViewRow(-1, -1, DataControlRowType.Header, DataControlRowState.Normal)
            For Each column As GridTemplateColumn In Columns
                Dim cell As New DataControlFieldCell(column)
                If column.AllowFiltering Then
                    Dim box As New TextBox With {.ID = "Filter" & row.Cells.Count, .Text = ViewState("Filter" & column.DataField), .AutoPostBack = column.AutoPostBackOnFilter}
                    AddHandler box.TextChanged, Sub()
                                                    ViewState("Filter" & column.DataField) = box.Text
                                                    PageIndex = 0
                                                    Rebind()
                                                End Sub
                    cell.Controls.Add(box)
                End If
                row.Cells.Add(cell)
            Next
            HeaderRow.Parent.Controls.AddAt(1, row)
        End Function
    End Class

    Public Class RadMenuItem
        Inherits WebControl
        Public Property Text As String = ""
        Public Property Value As String = ""
        Public Property ImageUrl As String
        Public ReadOnly Property Items As New List(Of RadMenuItem)
    End Class

    Public Class RadMenuEventArgs
        Inherits EventArgs
        Public ReadOnly Property Item As RadMenuItem
        Public Sub New(item As RadMenuItem)
            Me.Item = item
        End Sub
    End Class

    ' Shows each root item by its image; clicking the image opens its child items.
    Public Class RadMenu
        Inherits WebControl
        Implements IPostBackEventHandler

        Public Event ItemClick As EventHandler(Of RadMenuEventArgs)
        Public Property OnClientItemClicking As String
        Public ReadOnly Property Items As New List(Of RadMenuItem)

        Public Sub New()
            CssClass = "RadMenu"
        End Sub

        Private Function AllItems() As List(Of RadMenuItem)
            Return Items.SelectMany(Function(root) {root}.Concat(root.Items)).ToList()
        End Function

        Protected Overrides ReadOnly Property TagKey As HtmlTextWriterTag
            Get
                Return HtmlTextWriterTag.Div
            End Get
        End Property

        Protected Overrides Sub OnDataBinding(e As EventArgs)
            MyBase.OnDataBinding(e)
            AllItems().ForEach(Sub(item) item.DataBind())
        End Sub

        Protected Overrides Sub OnPreRender(e As EventArgs)
            MyBase.OnPreRender(e)
            ViewState("Values") = AllItems().Select(Function(item) item.Value).ToArray()
            ClientEvent.Register(Me)
        End Sub

        Protected Overrides Sub LoadViewState(savedState As Object)
            MyBase.LoadViewState(savedState)
            Dim values As String() = ViewState("Values")
            Dim all = AllItems()
            For i = 0 To values.Length - 1
                all(i).Value = values(i)
            Next
        End Sub

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            Dim all = AllItems()
            For Each root In Items
                ' A root item shows only its image and opens on a click; Telerik's RadMenu shows
                ' the root item's Text and, by default, opens child items on hover.
                writer.Write("<img src=""{0}"" alt="""" style=""cursor:pointer"" onclick=""this.nextSibling.style.display='block'"" /><ul style=""display:none"">", ResolveUrl(root.ImageUrl))
                For Each child In root.Items
                    Dim click = String.Format("if(radClientEvent('{0}',this,{1},{2})){3};return false", OnClientItemClicking, HttpUtility.JavaScriptStringEncode(child.Text, True),
                                              HttpUtility.JavaScriptStringEncode(child.Value, True), Page.ClientScript.GetPostBackEventReference(Me, all.IndexOf(child)))
                    writer.Write("<li><a href=""#"" onclick=""{0}""><img src=""{1}"" alt="""" /> {2}</a></li>", HttpUtility.HtmlAttributeEncode(click), ResolveUrl(child.ImageUrl), HttpUtility.HtmlEncode(child.Text))
                Next
                writer.Write("</ul>")
            Next
        End Sub

        Public Sub RaisePostBackEvent(eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
            RaiseEvent ItemClick(Me, New RadMenuEventArgs(AllItems()(CInt(eventArgument))))
        End Sub
    End Class

    Public Class RadComboBoxItem
        Inherits WebControl
        Private ownValue As String
        Public Property Text As String = ""
        Public Property ImageUrl As String

        ' Falls back to Text when no Value is given, as ASP.NET's ListItem does.
        Public Property Value As String
            Get
                Return If(ownValue, Text)
            End Get
            Set(value As String)
                ownValue = value
            End Set
        End Property
    End Class

    Public Class RadComboBoxSelectedIndexChangedEventArgs
        Inherits EventArgs
    End Class

    ' A drop-down of its items; a change the page's client handler cancels puts the previous choice back.
    Public Class RadComboBox
        Inherits WebControl
        Implements IPostBackDataHandler

        Public Event SelectedIndexChanged As EventHandler(Of RadComboBoxSelectedIndexChangedEventArgs)
        Public Property AutoPostBack As Boolean
        Public Property OnClientSelectedIndexChanging As String
        Public ReadOnly Property Items As New List(Of RadComboBoxItem)

        Public Property SelectedValue As String
            Get
                Return If(ViewState("SelectedValue"), Items(0).Value)
            End Get
            Set(value As String)
                ViewState("SelectedValue") = value
            End Set
        End Property

        Protected Overrides ReadOnly Property TagKey As HtmlTextWriterTag
            Get
                Return HtmlTextWriterTag.Select
            End Get
        End Property

        Public Overrides ReadOnly Property SupportsDisabledAttribute As Boolean
            Get
                Return True
            End Get
        End Property

        Protected Overrides Sub OnPreRender(e As EventArgs)
            MyBase.OnPreRender(e)
            ClientEvent.Register(Me)
        End Sub

        Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
            MyBase.AddAttributesToRender(writer)
            writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
            If AutoPostBack Then
                writer.AddAttribute(HtmlTextWriterAttribute.Onchange, String.Format("if(radClientEvent('{0}',this,this.options[this.selectedIndex].text,this.value)){1};else this.value={2}",
                    OnClientSelectedIndexChanging, Page.ClientScript.GetPostBackEventReference(Me, ""), HttpUtility.JavaScriptStringEncode(SelectedValue, True)))
            End If
        End Sub

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            For Each item In Items
                writer.Write("<option value=""{0}""{1}>{2}</option>", HttpUtility.HtmlAttributeEncode(item.Value), If(item.Value = SelectedValue, " selected=""selected""", ""), HttpUtility.HtmlEncode(item.Text))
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

End Namespace
