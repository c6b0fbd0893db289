Imports System.Globalization
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Namespace ASP
    Public Class admin_powershellscripts_resets_default_aspx
        Inherits Global.admin_powershellscripts_resets_default

        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object
        Private Shared __fileDependencies As Object

        Public Sub New()
            ' This same path keys saved grid layouts, because Page_Load and the Save action in the
            ' code-behind pass AppRelativeVirtualPath as @PagePath; changing it leaves layouts
            ' already saved under the old path unread.
            Me.AppRelativeVirtualPath = "~/admin/powershellscripts/resets/default.aspx"
            ' Only the first instance to be constructed reads the resource and builds the
            ' dependency list; every later instance reuses the shared values.
            If Not __initialized Then
                ' Read once and kept for all requests, because the head's code block, the skin
                ' style block and the title markup in the main panel all read slices of it by
                ' offset and length.
                __stringResource = Me.ReadStringResource()
                Dim dependencies(1) As String
                dependencies(0) = "~/admin/powershellscripts/resets/default.aspx"
                dependencies(1) = "~/admin/powershellscripts/resets/default.aspx.vb"
                ' The dependency list names the page markup and its code-behind, so a change to
                ' either file invalidates the page.
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
        End Sub

        ''' <summary>
        ''' Returning False turns off name-based wiring of page and control events, so a handler
        ''' runs only when it is attached explicitly: the code-behind uses Handles, and the row menu
        ''' is wired with AddHandler.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        Private Function __BuildControlStyleSheetLink() As HtmlLink
            Dim link As New HtmlLink()
            ' The ~ prefix is resolved against the application root when the link renders inside
            ' the server-side head.
            link.Href = "~/App_Themes/stylesheet-8000.css"
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        Private Function __BuildControlMenuStyleSheetLink() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "~/App_Themes/Menu.Metro.css"
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        Private Function __BuildControlTitle() As HtmlTitle
            Dim title As New HtmlTitle()
            Return title
        End Function

        ''' <summary>
        ''' This empty literal is placed in the head and stored in the litHead field, so page code
        ''' can put extra head markup there before render.
        ''' </summary>
        Private Function __BuildControllitHead() As Literal
            Dim lit As New Literal()
            litHead = lit
            lit.ID = "litHead"
            Return lit
        End Function

        Private Function __BuildControlSkinStyleBlock() As Telerik.Web.UI.RadCodeBlock
            Dim block As New Telerik.Web.UI.RadCodeBlock()
            ' The block renders through a delegate rather than child controls, so the sprite URL
            ' is worked out at render time for the current page.
            block.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderSkinStyleBlock))
            Return block
        End Function

        Private Sub __RenderSkinStyleBlock(writer As HtmlTextWriter, parameterContainer As Control)
            ' Writes one slice of the shared string resource, then the URL of the Metro actions
            ' sprite embedded in the Telerik assembly, then the next slice. The second slice
            ' starts at 349, exactly where the first one ends, so the URL is spliced into one
            ' continuous run of markup.
            Me.WriteUTF8ResourceString(writer, 0, 349, True)
            writer.Write(Telerik.Web.SkinRegistrar.GetWebResourceUrl(Me.Page, GetType(Telerik.Web.UI.RadGrid), "Telerik.Web.UI.Skins.Metro.Common.radActionsSprite.png"))
            Me.WriteUTF8ResourceString(writer, 349, 440, True)
        End Sub

        Private Function __BuildControlRadCodeBlock1() As Telerik.Web.UI.RadCodeBlock
            Dim block As New Telerik.Web.UI.RadCodeBlock()
            ' The block is stored in RadCodeBlock1 so page code can reach it by field.
            RadCodeBlock1 = block
            block.ID = "RadCodeBlock1"
            Dim parser As IParserAccessor = block
            ' The whole content of the block is a single literal taken from the shared string
            ' resource, so its markup is not spelled out here.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(789, 2199, False))
            Return block
        End Function

        ''' <summary>
        ''' Builds the head in output order: the main stylesheet, the menu stylesheet, the jQuery
        ''' and cs_library script tags, the title, litHead, the skin style block and RadCodeBlock1.
        ''' The order in which children are added is the order in which they render.
        ''' </summary>
        Private Function __BuildControlHead1() As HtmlHead
            Dim head As New HtmlHead("head")
            Head1 = head
            head.ID = "Head1"
            Dim styleLink As HtmlLink = __BuildControlStyleSheetLink()
            Dim menuLink As HtmlLink
            Dim title As HtmlTitle
            Dim lit As Literal
            Dim renderBlock, codeBlock As Telerik.Web.UI.RadCodeBlock
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(styleLink)
            menuLink = __BuildControlMenuStyleSheetLink()
            parser.AddParsedSubObject(menuLink)
            ' The script tags use root-relative paths, not ~ paths, so they are emitted as written
            ' and are not resolved against the application root.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<script type=""text/javascript"" src=""/App_JScript/jquery-1.9.1.min.js""></script>" & vbCrLf & "<script type=""text/javascript"" src=""/App_JScript/cs_library-8000.min.js""></script>" & vbCrLf))
            title = __BuildControlTitle()
            parser.AddParsedSubObject(title)
            lit = __BuildControllitHead()
            parser.AddParsedSubObject(lit)
            renderBlock = __BuildControlSkinStyleBlock()
            parser.AddParsedSubObject(renderBlock)
            codeBlock = __BuildControlRadCodeBlock1()
            parser.AddParsedSubObject(codeBlock)
            Return head
        End Function

        Private Function __BuildControlRadScriptManager1() As Telerik.Web.UI.RadScriptManager
            Dim manager As New Telerik.Web.UI.RadScriptManager()
            RadScriptManager1 = manager
            manager.ID = "RadScriptManager1"
            ' The value is in seconds, so a partial postback can run for up to an hour before the
            ' client stops waiting.
            manager.AsyncPostBackTimeout = 3600
            Return manager
        End Function

        Private Function __BuildControlGridUpdatedControl() As Telerik.Web.UI.AjaxUpdatedControl
            Dim updated As New Telerik.Web.UI.AjaxUpdatedControl()
            ' Because the grid is both the source and the target of this setting, postbacks raised
            ' inside the grid are ajaxified and refresh only RadGrid1. That covers paging, sorting
            ' and the row menu actions that rebind it.
            updated.ControlID = "RadGrid1"
            Return updated
        End Function

        Private Sub __BuildControlGridUpdatedControls(collection As Telerik.Web.UI.AjaxUpdatedControlsCollection)
            Dim updated As Telerik.Web.UI.AjaxUpdatedControl = __BuildControlGridUpdatedControl()
            collection.Add(updated)
        End Sub

        Private Function __BuildControlGridAjaxSetting() As Telerik.Web.UI.AjaxSetting
            Dim setting As New Telerik.Web.UI.AjaxSetting()
            setting.AjaxControlID = "RadGrid1"
            __BuildControlGridUpdatedControls(setting.UpdatedControls)
            Return setting
        End Function

        Private Sub __BuildControlAjaxSettings(collection As Telerik.Web.UI.AjaxSettingsCollection)
            Dim setting As Telerik.Web.UI.AjaxSetting = __BuildControlGridAjaxSetting()
            collection.Add(setting)
        End Sub

        Private Function __BuildControlRadAjaxManager1() As Telerik.Web.UI.RadAjaxManager
            Dim manager As New Telerik.Web.UI.RadAjaxManager()
            RadAjaxManager1 = manager
            ' The theme skin is applied before the ID and the other properties are set, so the
            ' values set here win over the skin.
            manager.ApplyStyleSheetSkin(Me)
            manager.ID = "RadAjaxManager1"
            CType(manager, IAttributeAccessor).SetAttribute("AsyncPostBackTimeout", "3600")
            __BuildControlAjaxSettings(manager.AjaxSettings)
            Return manager
        End Function

        Private Function __BuildControlImage2() As Image
            Dim img As New Image()
            Image2 = img
            img.ApplyStyleSheetSkin(Me)
            img.ID = "Image2"
            img.ImageUrl = "~/images/black-powershell-16.png"
            img.ImageAlign = ImageAlign.Baseline
            Return img
        End Function

        Private Function __BuildControlShowAllScriptsItem() As ListItem
            Dim item As New ListItem()
            ' The code-behind compares against the value InbuitScripts exactly as written in
            ' RadGrid1_NeedDataSource, so the two must always be edited together or the filter
            ' never applies.
            item.Value = "ShowAllScripts"
            ' This item is selected by default, so the first load lists every script.
            item.Selected = True
            item.Text = "Show all Scripts"
            Return item
        End Function

        Private Function __BuildControlInbuiltScriptsItem() As ListItem
            Dim item As New ListItem()
            item.Value = "InbuitScripts"
            item.Text = "Show only Inbuilt Scripts"
            Return item
        End Function

        Private Sub __BuildControlShowScriptsItems(collection As ListItemCollection)
            Dim allItem As ListItem = __BuildControlShowAllScriptsItem()
            collection.Add(allItem)
            Dim inbuiltItem As ListItem = __BuildControlInbuiltScriptsItem()
            collection.Add(inbuiltItem)
        End Sub

        Private Function __BuildControlShowScripts() As RadioButtonList
            Dim list As New RadioButtonList()
            ShowScripts = list
            list.ApplyStyleSheetSkin(Me)
            list.ID = "ShowScripts"
            list.RepeatDirection = RepeatDirection.Horizontal
            ' Every change posts back and raises ShowScripts_SelectedIndexChanged, which moves the
            ' grid to page one and rebinds it with the new filter.
            list.AutoPostBack = True
            ' The inline float keeps the radio buttons on the same line as the markup that comes
            ' before them.
            CType(list, IAttributeAccessor).SetAttribute("style", "float: left;")
            __BuildControlShowScriptsItems(list.Items)
            Return list
        End Function

        Private Function __BuildControlDeleteItem() As Telerik.Web.UI.RadMenuItem
            Dim item As New Telerik.Web.UI.RadMenuItem()
            item.ApplyStyleSheetSkin(Me)
            item.FocusedCssClass = "BaseColor"
            ' RadMenu1_ItemClick chooses its action by the item's Text, so renaming Delete, or any
            ' of the other three labels, silently stops that action from running.
            item.Text = "Delete"
            item.ImageUrl = "~/images/black-delete-16.png"
            CType(item, IAttributeAccessor).SetAttribute("style", "cursor: pointer;")
            Return item
        End Function

        Private Function __BuildControlEditSettingsItem() As Telerik.Web.UI.RadMenuItem
            Dim item As New Telerik.Web.UI.RadMenuItem()
            item.ApplyStyleSheetSkin(Me)
            item.FocusedCssClass = "BaseColor"
            item.Text = "Edit Script Settings"
            item.ImageUrl = "~/images/black-scripts-16.png"
            CType(item, IAttributeAccessor).SetAttribute("style", "cursor: pointer;")
            Return item
        End Function

        Private Function __BuildControlRestoreDefaultItem() As Telerik.Web.UI.RadMenuItem
            Dim item As New Telerik.Web.UI.RadMenuItem()
            item.ApplyStyleSheetSkin(Me)
            item.FocusedCssClass = "BaseColor"
            item.Text = "Restore Default Script"
            item.ImageUrl = "~/images/black-change-access-16.png"
            CType(item, IAttributeAccessor).SetAttribute("style", "cursor: pointer;")
            Return item
        End Function

        Private Function __BuildControlTestScriptItem() As Telerik.Web.UI.RadMenuItem
            Dim item As New Telerik.Web.UI.RadMenuItem()
            item.ApplyStyleSheetSkin(Me)
            item.FocusedCssClass = "BaseColor"
            item.Text = "Test Script Manually"
            item.ImageUrl = "~/images/black-run-16.png"
            CType(item, IAttributeAccessor).SetAttribute("style", "cursor: pointer;")
            Return item
        End Function

        ''' <summary>
        ''' Adds the four row actions in display order: delete, edit settings, restore default and
        ''' manual test.
        ''' </summary>
        Private Sub __BuildControlRootMenuItems(collection As Telerik.Web.UI.RadMenuItemCollection)
            Dim deleteItem As Telerik.Web.UI.RadMenuItem = __BuildControlDeleteItem()
            collection.Add(deleteItem)
            Dim editItem As Telerik.Web.UI.RadMenuItem = __BuildControlEditSettingsItem()
            collection.Add(editItem)
            Dim restoreItem As Telerik.Web.UI.RadMenuItem = __BuildControlRestoreDefaultItem()
            collection.Add(restoreItem)
            Dim testItem As Telerik.Web.UI.RadMenuItem = __BuildControlTestScriptItem()
            collection.Add(testItem)
        End Sub

        Private Function __BuildControlRootMenuItem() As Telerik.Web.UI.RadMenuItem
            Dim item As New Telerik.Web.UI.RadMenuItem()
            item.ApplyStyleSheetSkin(Me)
            item.GroupSettings.OffsetY = 2
            item.GroupSettings.OffsetX = 1
            ' Clicking the root icon only opens its submenu (the menu sets ClickToOpen) and causes
            ' no postback; only the four child items post back to RadMenu1_ItemClick.
            item.PostBack = False
            CType(item, IAttributeAccessor).SetAttribute("style", "height:18px; margin-top: -2px; cursor: pointer;")
            item.ImageUrl = "~/images/action3.png"
            ' The three image URLs give the root item its normal, hovered and expanded states.
            item.HoveredImageUrl = "~/images/action3_hover.png"
            item.ExpandedImageUrl = "~/images/action3_expanded.png"
            item.Value = "RootMenu"
            __BuildControlRootMenuItems(item.Items)
            Return item
        End Function

        Private Sub __BuildControlRadMenu1Items(collection As Telerik.Web.UI.RadMenuItemCollection)
            Dim item As Telerik.Web.UI.RadMenuItem = __BuildControlRootMenuItem()
            collection.Add(item)
        End Sub

        ''' <summary>
        ''' This builder runs once per grid row through the Actions template, so every row owns its
        ''' own RadMenu1. The shared ID stays unique because each row is its own naming container,
        ''' and that is how RadMenu1_ItemClick finds its row.
        ''' </summary>
        Private Function __BuildControlRadMenu1() As Telerik.Web.UI.RadMenu
            Dim menu As New Telerik.Web.UI.RadMenu()
            menu.TemplateControl = Me
            menu.ApplyStyleSheetSkin(Me)
            menu.ID = "RadMenu1"
            menu.Skin = "Metro"
            CType(menu, IAttributeAccessor).SetAttribute("style", "padding-left: 15px; z-index: 10;")
            ' Names a client-side function that the browser runs before a clicked item is
            ' processed.
            menu.OnClientItemClicking = "onGridMenuClicked"
            ' The transparent colours leave only the action image visible, so the menu looks like
            ' an icon in the cell.
            menu.BorderColor = System.Drawing.Color.Transparent
            menu.BackColor = System.Drawing.Color.Transparent
            menu.ForeColor = System.Drawing.Color.Transparent
            menu.ClickToOpen = True
            ' One-millisecond animations make the submenu open and close almost at once.
            menu.ExpandAnimation.Duration = 1
            menu.CollapseAnimation.Duration = 1
            __BuildControlRadMenu1Items(menu.Items)
            ' The handler is attached here because automatic event wiring is off; this line is the
            ' only route from a menu click to the code-behind.
            AddHandler menu.ItemClick, AddressOf RadMenu1_ItemClick
            Return menu
        End Function

        ''' <summary>
        ''' The grid runs this for each data row it creates; the whitespace literals around the menu
        ''' only reproduce the spacing of the markup.
        ''' </summary>
        Private Sub __BuildControlActionsTemplate(container As Control)
            Dim menu As Telerik.Web.UI.RadMenu
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            menu = __BuildControlRadMenu1()
            parser.AddParsedSubObject(menu)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
        End Sub

        Private Function __BuildControlActionsColumn() As Telerik.Web.UI.GridTemplateColumn
            Dim column As New Telerik.Web.UI.GridTemplateColumn()
            ' Each time the grid creates an item for this column, the template builder calls
            ' __BuildControlActionsTemplate to fill that item's cell.
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlActionsTemplate), Nothing)
            column.UniqueName = "ActionsColumn"
            column.HeaderText = "Actions"
            ' The actions column never offers a filter, because it has no data field to filter on.
            column.AllowFiltering = False
            column.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            column.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            ' The header and the cells share one 60-pixel width so the column lines up.
            column.HeaderStyle.Width = New Unit(60.0, UnitType.Pixel)
            column.ItemStyle.Width = New Unit(60.0, UnitType.Pixel)
            Return column
        End Function

        Private Function __BuildControlScriptIDLiteral() As DataBoundLiteralControl
            ' The control holds one static slot and one data-bound slot, and it renders the static
            ' text set below before the bound value.
            Dim lit As New DataBoundLiteralControl(1, 1)
            lit.TemplateControl = Me
            lit.SetStaticString(0, vbCrLf & "            ")
            AddHandler lit.DataBinding, AddressOf __DataBindScriptIDLiteral
            Return lit
        End Function

        ''' <summary>
        ''' Evaluates ScriptID against the row currently being bound and formats it with the current
        ''' culture, which InitializeCulture sets before the tree is built.
        ''' </summary>
        Public Sub __DataBindScriptIDLiteral(sender As Object, e As EventArgs)
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            target.SetDataBoundString(0, Convert.ToString(Me.Eval("ScriptID"), CultureInfo.CurrentCulture))
        End Sub

        Private Sub __BuildControlScriptIDTemplate(container As Control)
            Dim lit As DataBoundLiteralControl = __BuildControlScriptIDLiteral()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(lit)
        End Sub

        Private Sub __BuildControlScriptIDItemStyle(style As TableItemStyle)
        End Sub

        Private Function __BuildControlScriptIDColumn() As Telerik.Web.UI.GridTemplateColumn
            Dim column As New Telerik.Web.UI.GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlScriptIDTemplate), Nothing)
            ' SortExpression and DataField match the column name in the query result, so clicking
            ' this header sorts the DataTable by ScriptID.
            column.DataField = "ScriptID"
            column.UniqueName = "ScriptID"
            column.SortExpression = "ScriptID"
            column.HeaderText = "ScriptID"
            ' Declared as Integer, so the grid treats the column's values as numbers.
            column.DataType = GetType(Integer)
            column.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            column.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            ' The header and the cells both use the same colour, 255, 51, 51.
            column.HeaderStyle.ForeColor = System.Drawing.Color.FromArgb(255, 51, 51)
            column.HeaderStyle.Width = New Unit(100.0, UnitType.Pixel)
            column.ItemStyle.Width = New Unit(100.0, UnitType.Pixel)
            column.ItemStyle.ForeColor = System.Drawing.Color.FromArgb(255, 51, 51)
            ' The column starts out hidden; ToggleAPIIDsButton_Click finds it by the UniqueName
            ' ScriptID and flips this flag.
            column.Visible = False
            __BuildControlScriptIDItemStyle(column.ItemStyle)
            Return column
        End Function

        Private Function __BuildControlScriptImage() As Image
            Dim img As New Image()
            img.TemplateControl = Me
            img.ApplyStyleSheetSkin(Me)
            img.ID = "ScriptImage"
            img.BorderWidth = New Unit(0.0, UnitType.Pixel)
            img.ImageUrl = "~/images/black-powershell-16.png"
            ' The inline style shrinks the 16-pixel icon to 14 by 14 and aligns it with the text
            ' of the link that follows it.
            CType(img, IAttributeAccessor).SetAttribute("Style", "vertical-align: middle; margin-top: -2px; width: 14px; height: 14px;")
            Return img
        End Function

        Private Function __BuildControlScriptNameLiteral() As DataBoundLiteralControl
            Dim lit As New DataBoundLiteralControl(1, 1)
            AddHandler lit.DataBinding, AddressOf __DataBindScriptNameLiteral
            Return lit
        End Function

        Public Sub __DataBindScriptNameLiteral(sender As Object, e As EventArgs)
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            ' HTML-encoding makes any markup stored in a script name show as plain text inside the
            ' link.
            target.SetDataBoundString(0, System.Web.HttpUtility.HtmlEncode(Me.Eval("ScriptName")))
        End Sub

        Private Function __BuildControlLinkButton1() As LinkButton
            Dim button As New LinkButton()
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me)
            button.ID = "LinkButton1"
            button.CssClass = "GridHyperlink"
            ' Clicking the name bubbles this command name up to the grid's ItemCommand event, and
            ' RadGrid1_ItemCommand acts only on EditScript.
            button.CommandName = "EditScript"
            Dim lit As DataBoundLiteralControl = __BuildControlScriptNameLiteral()
            Dim parser As IParserAccessor = button
            ' The data-bound name literal is the link's only child, so the link text is the
            ' encoded script name.
            parser.AddParsedSubObject(lit)
            AddHandler button.DataBinding, AddressOf __DataBindingLinkButton1
            Return button
        End Function

        Public Sub __DataBindingLinkButton1(sender As Object, e As EventArgs)
            Dim target As LinkButton = CType(sender, LinkButton)
            ' Packs ScriptID and Inbuilt into one string that RadGrid1_ItemCommand splits on the ¿
            ' character. For ScriptID 7 with Inbuilt True, the argument is 7¿True, and the
            ' redirect goes to edit.aspx?ScriptID=7&Inbuilt=True. The separator must match the one
            ' used in the split.
            target.CommandArgument = String.Format("{0}¿{1}", Me.Eval("ScriptID"), Me.Eval("Inbuilt"))
        End Sub

        ''' <summary>
        ''' Each cell shows the fixed PowerShell icon followed by the name link, with whitespace
        ''' literals between them.
        ''' </summary>
        Private Sub __BuildControlScriptNameTemplate(container As Control)
            Dim img As Image
            Dim button As LinkButton
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
            img = __BuildControlScriptImage()
            parser.AddParsedSubObject(img)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
            button = __BuildControlLinkButton1()
            parser.AddParsedSubObject(button)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
        End Sub

        Private Function __BuildControlScriptNameColumn() As Telerik.Web.UI.GridTemplateColumn
            Dim column As New Telerik.Web.UI.GridTemplateColumn()
            ' The name column is a template column rather than a plain bound one, so that the icon
            ' and the command link can sit in each cell.
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlScriptNameTemplate), Nothing)
            column.UniqueName = "ScriptName"
            column.DataField = "ScriptName"
            column.SortExpression = "ScriptName"
            column.HeaderText = "Script Name"
            column.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            column.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return column
        End Function

        Private Function __BuildControlDescriptionLiteral() As DataBoundLiteralControl
            Dim lit As New DataBoundLiteralControl(1, 1)
            lit.TemplateControl = Me
            AddHandler lit.DataBinding, AddressOf __DataBindDescriptionLiteral
            Return lit
        End Function

        Public Sub __DataBindDescriptionLiteral(sender As Object, e As EventArgs)
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            ' The description is HTML-encoded, so stored markup is shown as text and never
            ' rendered.
            target.SetDataBoundString(0, System.Web.HttpUtility.HtmlEncode(Me.Eval("ScriptDescription")))
        End Sub

        Private Sub __BuildControlDescriptionTemplate(container As Control)
            Dim lit As DataBoundLiteralControl = __BuildControlDescriptionLiteral()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(lit)
        End Sub

        Private Sub __BuildControlDescriptionItemStyle(style As TableItemStyle)
        End Sub

        ''' <summary>
        ''' Without explicit alignment, the description column takes the grid skin's default
        ''' alignment.
        ''' </summary>
        Private Function __BuildControlDescriptionColumn() As Telerik.Web.UI.GridTemplateColumn
            Dim column As New Telerik.Web.UI.GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlDescriptionTemplate), Nothing)
            column.DataField = "ScriptDescription"
            column.UniqueName = "ScriptDescription"
            column.SortExpression = "ScriptDescription"
            column.HeaderText = "Description"
            column.DataType = GetType(String)
            __BuildControlDescriptionItemStyle(column.ItemStyle)
            Return column
        End Function

        Private Function __BuildControlAuthorLiteral() As DataBoundLiteralControl
            Dim lit As New DataBoundLiteralControl(1, 1)
            lit.TemplateControl = Me
            AddHandler lit.DataBinding, AddressOf __DataBindAuthorLiteral
            Return lit
        End Function

        Public Sub __DataBindAuthorLiteral(sender As Object, e As EventArgs)
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            ' The author value is HTML-encoded before output, in the same way as the other text
            ' columns.
            target.SetDataBoundString(0, System.Web.HttpUtility.HtmlEncode(Me.Eval("Author")))
        End Sub

        Private Sub __BuildControlAuthorTemplate(container As Control)
            Dim lit As DataBoundLiteralControl = __BuildControlAuthorLiteral()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(lit)
        End Sub

        Private Sub __BuildControlAuthorItemStyle(style As TableItemStyle)
        End Sub

        Private Function __BuildControlAuthorColumn() As Telerik.Web.UI.GridTemplateColumn
            Dim column As New Telerik.Web.UI.GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlAuthorTemplate), Nothing)
            column.DataField = "Author"
            column.UniqueName = "Author"
            column.SortExpression = "Author"
            column.HeaderText = "Author"
            column.DataType = GetType(String)
            column.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            column.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            __BuildControlAuthorItemStyle(column.ItemStyle)
            Return column
        End Function

        Private Function __BuildControlUpdatedByLiteral() As DataBoundLiteralControl
            Dim lit As New DataBoundLiteralControl(1, 1)
            lit.TemplateControl = Me
            AddHandler lit.DataBinding, AddressOf __DataBindUpdatedByLiteral
            Return lit
        End Function

        Public Sub __DataBindUpdatedByLiteral(sender As Object, e As EventArgs)
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            ' The UpdatedBy value shown here is the user name that the Restore Default action
            ' writes into the row.
            target.SetDataBoundString(0, System.Web.HttpUtility.HtmlEncode(Me.Eval("UpdatedBy")))
        End Sub

        Private Sub __BuildControlUpdatedByTemplate(container As Control)
            Dim lit As DataBoundLiteralControl = __BuildControlUpdatedByLiteral()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(lit)
        End Sub

        Private Sub __BuildControlUpdatedByItemStyle(style As TableItemStyle)
        End Sub

        Private Function __BuildControlUpdatedByColumn() As Telerik.Web.UI.GridTemplateColumn
            Dim column As New Telerik.Web.UI.GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlUpdatedByTemplate), Nothing)
            column.DataField = "UpdatedBy"
            column.UniqueName = "UpdatedBy"
            column.SortExpression = "UpdatedBy"
            column.HeaderText = "Updated By"
            column.DataType = GetType(String)
            column.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            column.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            __BuildControlUpdatedByItemStyle(column.ItemStyle)
            Return column
        End Function

        ''' <summary>
        ''' Unlike the other data columns, this is a bound date column, so the grid formats the
        ''' DateTime value itself and no template method is involved.
        ''' </summary>
        Private Function __BuildControlLastUpdatedColumn() As Telerik.Web.UI.GridDateTimeColumn
            Dim column As New Telerik.Web.UI.GridDateTimeColumn()
            column.DataField = "LastUpdated"
            column.HeaderText = "Last Updated"
            column.SortExpression = "LastUpdated"
            column.UniqueName = "LastUpdated"
            column.DataType = GetType(DateTime)
            ' The 175-pixel width is set on both the header and the cells so the column stays
            ' aligned.
            column.ItemStyle.Width = New Unit(175.0, UnitType.Pixel)
            column.HeaderStyle.Width = New Unit(175.0, UnitType.Pixel)
            column.FilterControlWidth = New Unit(140.0, UnitType.Pixel)
            column.AutoPostBackOnFilter = True
            column.CurrentFilterFunction = Telerik.Web.UI.GridKnownFunction.Contains
            column.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            column.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            Return column
        End Function

        Private Function __BuildControlUsageCountLiteral() As DataBoundLiteralControl
            Dim lit As New DataBoundLiteralControl(1, 1)
            lit.TemplateControl = Me
            AddHandler lit.DataBinding, AddressOf __DataBindUsageCountLiteral
            Return lit
        End Function

        Public Sub __DataBindUsageCountLiteral(sender As Object, e As EventArgs)
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            ' UsageCount goes through HtmlEncode like the text columns; the value is converted to
            ' a string for output.
            target.SetDataBoundString(0, System.Web.HttpUtility.HtmlEncode(Me.Eval("UsageCount")))
        End Sub

        Private Sub __BuildControlUsageCountTemplate(container As Control)
            Dim lit As DataBoundLiteralControl = __BuildControlUsageCountLiteral()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(lit)
        End Sub

        Private Sub __BuildControlUsageCountItemStyle(style As TableItemStyle)
        End Sub

        Private Function __BuildControlUsageCountColumn() As Telerik.Web.UI.GridTemplateColumn
            Dim column As New Telerik.Web.UI.GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlUsageCountTemplate), Nothing)
            column.DataField = "UsageCount"
            column.UniqueName = "UsageCount"
            column.SortExpression = "UsageCount"
            column.HeaderText = "Usage Count"
            column.DataType = GetType(String)
            column.HeaderStyle.Width = New Unit(140.0, UnitType.Pixel)
            column.ItemStyle.Width = New Unit(140.0, UnitType.Pixel)
            column.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            column.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            __BuildControlUsageCountItemStyle(column.ItemStyle)
            Return column
        End Function

        Private Function __BuildControlEnabledImage() As Image
            Dim img As New Image()
            img.TemplateControl = Me
            img.ApplyStyleSheetSkin(Me)
            img.ID = "EnabledImage"
            img.BorderWidth = New Unit(0.0, UnitType.Pixel)
            CType(img, IAttributeAccessor).SetAttribute("Style", "vertical-align: middle;")
            ' The image URL is chosen per row, at data-binding time, because it depends on the
            ' row's Inbuilt value.
            AddHandler img.DataBinding, AddressOf __DataBindingEnabledImage
            Return img
        End Function

        Public Sub __DataBindingEnabledImage(sender As Object, e As EventArgs)
            Dim container As Telerik.Web.UI.GridItem
            Dim target As Image = CType(sender, Image)
            container = CType(target.BindingContainer, Telerik.Web.UI.GridItem)
            ' Reads Inbuilt from the DataItem of the row, found through the binding container,
            ' rather than through the page's Eval. The cell shows yes.png when the value compares
            ' equal to "True", and no.png otherwise.
            target.ImageUrl = Convert.ToString(IIf(DataBinder.Eval(container.DataItem, "Inbuilt") = "True", "/images/yes.png", "/images/no.png"), CultureInfo.CurrentCulture)
        End Sub

        Private Sub __BuildControlInbuiltTemplate(container As Control)
            Dim img As Image = __BuildControlEnabledImage()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(img)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
        End Sub

        Private Sub __BuildControlInbuiltItemStyle(style As TableItemStyle)
        End Sub

        Private Function __BuildControlInbuiltColumn() As Telerik.Web.UI.GridTemplateColumn
            Dim column As New Telerik.Web.UI.GridTemplateColumn()
            ' The column shows the in-built flag as an image, not as text, through the template
            ' built above.
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlInbuiltTemplate), Nothing)
            column.DataField = "Inbuilt"
            column.UniqueName = "Inbuilt"
            column.SortExpression = "Inbuilt"
            column.HeaderText = "In-Built Script"
            column.DataType = GetType(String)
            column.HeaderStyle.Width = New Unit(110.0, UnitType.Pixel)
            column.ItemStyle.Width = New Unit(110.0, UnitType.Pixel)
            column.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            column.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            __BuildControlInbuiltItemStyle(column.ItemStyle)
            Return column
        End Function

        ''' <summary>
        ''' The order of additions is the display order: Actions, hidden ScriptID, name,
        ''' description, author, updater, last-updated date, usage count and the in-built flag, nine
        ''' columns in all.
        ''' </summary>
        Private Sub __BuildControlColumns(columns As Telerik.Web.UI.GridColumnCollection)
            Dim actionsColumn As Telerik.Web.UI.GridTemplateColumn = __BuildControlActionsColumn()
            columns.Add(actionsColumn)
            Dim idColumn As Telerik.Web.UI.GridTemplateColumn = __BuildControlScriptIDColumn()
            columns.Add(idColumn)
            Dim nameColumn As Telerik.Web.UI.GridTemplateColumn = __BuildControlScriptNameColumn()
            columns.Add(nameColumn)
            Dim descriptionColumn As Telerik.Web.UI.GridTemplateColumn = __BuildControlDescriptionColumn()
            columns.Add(descriptionColumn)
            Dim authorColumn As Telerik.Web.UI.GridTemplateColumn = __BuildControlAuthorColumn()
            columns.Add(authorColumn)
            Dim updatedByColumn As Telerik.Web.UI.GridTemplateColumn = __BuildControlUpdatedByColumn()
            columns.Add(updatedByColumn)
            Dim lastUpdatedColumn As Telerik.Web.UI.GridDateTimeColumn = __BuildControlLastUpdatedColumn()
            columns.Add(lastUpdatedColumn)
            Dim usageColumn As Telerik.Web.UI.GridTemplateColumn = __BuildControlUsageCountColumn()
            columns.Add(usageColumn)
            Dim inbuiltColumn As Telerik.Web.UI.GridTemplateColumn = __BuildControlInbuiltColumn()
            columns.Add(inbuiltColumn)
        End Sub

        ''' <summary>
        ''' DataKeyNames lets server code read ScriptID and Inbuilt for each row through
        ''' GetDataKeyValue, as RadMenu1_ItemClick does. ClientDataKeyNames exposes the same three
        ''' keys to client script.
        ''' </summary>
        Private Sub __BuildControlMasterTableView(tableView As Telerik.Web.UI.GridTableView)
            Dim keyNames(2) As String
            keyNames(0) = "ScriptID"
            keyNames(1) = "ScriptName"
            keyNames(2) = "Inbuilt"
            tableView.DataKeyNames = keyNames
            keyNames = New String(2) {}
            keyNames(0) = "ScriptID"
            keyNames(1) = "ScriptName"
            keyNames(2) = "Inbuilt"
            tableView.ClientDataKeyNames = keyNames
            ' Column filtering is switched off for the whole table view, so no filter row is
            ' rendered.
            tableView.AllowFilteringByColumn = False
            tableView.PagerStyle.Mode = Telerik.Web.UI.GridPagerMode.Advanced
            __BuildControlColumns(tableView.Columns)
        End Sub

        Private Sub __BuildControlGroupingSettings(settings As Telerik.Web.UI.GridGroupingSettings)
            ' Grouping compares values without regard to case.
            settings.CaseSensitive = False
        End Sub

        Private Sub __BuildControlSelecting(selecting As Telerik.Web.UI.GridSelecting)
            ' Clicking a row does not select it; row actions go only through the menu and the name
            ' link.
            selecting.AllowRowSelect = False
        End Sub

        Private Sub __BuildControlResizing(resizing As Telerik.Web.UI.GridResizing)
            ' Columns can be resized, or auto-fitted to their content, but rows cannot be resized,
            ' and resizing a column does not change the grid's width.
            resizing.AllowResizeToFit = True
            resizing.AllowColumnResize = True
            resizing.AllowRowResize = False
            resizing.ResizeGridOnColumnResize = False
            resizing.ClipCellContentOnResize = False
            resizing.EnableRealTimeResize = False
        End Sub

        Private Sub __BuildControlClientSettings(settings As Telerik.Web.UI.GridClientSettings)
            ' Users may drag columns into a new order; with ReorderColumnsOnClient off, the new
            ' order is applied by a postback, and the Reorder method moves the column rather than
            ' swapping two columns.
            settings.AllowColumnsReorder = True
            settings.ReorderColumnsOnClient = False
            settings.ColumnsReorderMethod = Telerik.Web.UI.GridClientSettings.GridColumnsReorderMethod.Reorder
            settings.EnableRowHoverStyle = True
            __BuildControlSelecting(settings.Selecting)
            __BuildControlResizing(settings.Resizing)
        End Sub

        Private Sub __BuildControlFilterMenuCollapseAnimation(animation As Telerik.Web.UI.AnimationSettings)
            ' The filter menu collapses with an OutQuint easing over 200 milliseconds.
            animation.Type = Telerik.Web.UI.AnimationType.OutQuint
            animation.Duration = 200
        End Sub

        Private Sub __BuildControlFilterMenu(filterMenu As Telerik.Web.UI.GridFilterMenu)
            filterMenu.Skin = "Metro"
            filterMenu.EnableTheming = True
            __BuildControlFilterMenuCollapseAnimation(filterMenu.CollapseAnimation)
        End Sub

        ''' <summary>
        ''' The grid starts with a page size of 10 and paging on. Page_Load replaces both with any
        ''' saved layout, and the layout combo box changes them on request. AutoGenerateColumns is
        ''' off, so only the columns from __BuildControlColumns appear, even though the query
        ''' returns more fields.
        ''' </summary>
        Private Function __BuildControlRadGrid1() As Telerik.Web.UI.RadGrid
            Dim grid As New Telerik.Web.UI.RadGrid()
            ' Assigned before configuration so code-behind handlers such as
            ' RadGrid1_NeedDataSource and ItemCommand refer to this instance.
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
            __BuildControlMasterTableView(grid.MasterTableView)
            __BuildControlGroupingSettings(grid.GroupingSettings)
            __BuildControlClientSettings(grid.ClientSettings)
            __BuildControlFilterMenu(grid.FilterMenu)
            Return grid
        End Function

        Private Function __BuildControlReturnButton() As LinkButton
            Dim button As New LinkButton()
            ReturnButton = button
            button.ApplyStyleSheetSkin(Me)
            button.ID = "ReturnButton"
            button.CssClass = "stLink"
            ' No validation runs before the Click handlers of these navigation links.
            button.CausesValidation = False
            Dim parser As IParserAccessor = button
            parser.AddParsedSubObject(New LiteralControl("Return Previous Screen"))
            Return button
        End Function

        Private Function __BuildControlAddButton() As LinkButton
            Dim button As New LinkButton()
            AddButton = button
            button.ApplyStyleSheetSkin(Me)
            button.ID = "AddButton"
            button.CssClass = "stLink"
            button.CausesValidation = False
            Dim parser As IParserAccessor = button
            parser.AddParsedSubObject(New LiteralControl("Add New Script"))
            Return button
        End Function

        Private Function __BuildControlCommunityButton() As LinkButton
            Dim button As New LinkButton()
            CommunityButton = button
            button.ApplyStyleSheetSkin(Me)
            button.ID = "CommunityButton"
            button.CssClass = "stLink"
            button.CausesValidation = False
            ' Runs the client function OpenCommunityScriptsURL in the browser before the postback.
            button.OnClientClick = "OpenCommunityScriptsURL()"
            Dim parser As IParserAccessor = button
            parser.AddParsedSubObject(New LiteralControl("Browse Community Scripts"))
            Return button
        End Function

        Private Function __BuildControlToggleAPIIDsButton() As LinkButton
            Dim button As New LinkButton()
            ToggleAPIIDsButton = button
            button.ApplyStyleSheetSkin(Me)
            button.ID = "ToggleAPIIDsButton"
            button.CssClass = "stLink"
            button.CausesValidation = False
            Dim parser As IParserAccessor = button
            parser.AddParsedSubObject(New LiteralControl("Toggle Visibility of Web API IDs"))
            Return button
        End Function

        ''' <summary>
        ''' This header item sits at index 0 and has no Value. After every action,
        ''' GridActionsComboBox_SelectedIndexChanged resets the selection to it, so the same action
        ''' can be picked again.
        ''' </summary>
        Private Function __BuildControlGridActionsHeaderItem() As Telerik.Web.UI.RadComboBoxItem
            Dim item As New Telerik.Web.UI.RadComboBoxItem()
            item.ApplyStyleSheetSkin(Me)
            item.Text = "Grid Layout Actions..."
            item.Font.Italic = True
            Return item
        End Function

        Private Function __BuildControlSaveLayoutItem() As Telerik.Web.UI.RadComboBoxItem
            Dim item As New Telerik.Web.UI.RadComboBoxItem()
            item.ApplyStyleSheetSkin(Me)
            item.Text = "Save Grid Layout"
            ' The value Save tells the handler to store the current layout instead of resizing the
            ' grid.
            item.Value = "Save"
            item.ImageUrl = "/images/black-save-16.png"
            Return item
        End Function

        Private Function __BuildControlReset10Item() As Telerik.Web.UI.RadComboBoxItem
            Dim item As New Telerik.Web.UI.RadComboBoxItem()
            item.ApplyStyleSheetSkin(Me)
            item.Text = "Reset to 10 Records"
            ' The numeric values become RadGrid1.PageSize through CInt in the handler, and paging
            ' is turned back on.
            item.Value = "10"
            item.ImageUrl = "/images/black-bars-10-16.png"
            Return item
        End Function

        Private Function __BuildControlReset20Item() As Telerik.Web.UI.RadComboBoxItem
            Dim item As New Telerik.Web.UI.RadComboBoxItem()
            item.ApplyStyleSheetSkin(Me)
            item.Text = "Reset to 20 Records"
            item.Value = "20"
            item.ImageUrl = "/images/black-bars-20-16.png"
            Return item
        End Function

        Private Function __BuildControlReset30Item() As Telerik.Web.UI.RadComboBoxItem
            Dim item As New Telerik.Web.UI.RadComboBoxItem()
            item.ApplyStyleSheetSkin(Me)
            item.Text = "Reset to 30 Records"
            item.Value = "30"
            item.ImageUrl = "/images/black-bars-30-16.png"
            Return item
        End Function

        Private Function __BuildControlReset40Item() As Telerik.Web.UI.RadComboBoxItem
            Dim item As New Telerik.Web.UI.RadComboBoxItem()
            item.ApplyStyleSheetSkin(Me)
            item.Text = "Reset to 40 Records"
            item.Value = "40"
            item.ImageUrl = "/images/black-bars-40-16.png"
            Return item
        End Function

        Private Function __BuildControlReset50Item() As Telerik.Web.UI.RadComboBoxItem
            Dim item As New Telerik.Web.UI.RadComboBoxItem()
            item.ApplyStyleSheetSkin(Me)
            item.Text = "Reset to 50 Records"
            item.Value = "50"
            item.ImageUrl = "/images/black-bars-50-16.png"
            Return item
        End Function

        Private Function __BuildControlResetAllItem() As Telerik.Web.UI.RadComboBoxItem
            Dim item As New Telerik.Web.UI.RadComboBoxItem()
            item.ApplyStyleSheetSkin(Me)
            item.Text = "Reset to All Records"
            ' Zero means all records: the handler turns paging off instead of setting a page size.
            item.Value = "0"
            item.ImageUrl = "/images/black-bars-all-16.png"
            Return item
        End Function

        Private Sub __BuildControlGridActionsItems(items As Telerik.Web.UI.RadComboBoxItemCollection)
            Dim headerItem As Telerik.Web.UI.RadComboBoxItem = __BuildControlGridActionsHeaderItem()
            items.Add(headerItem)
            Dim saveItem As Telerik.Web.UI.RadComboBoxItem = __BuildControlSaveLayoutItem()
            items.Add(saveItem)
            Dim item10 As Telerik.Web.UI.RadComboBoxItem = __BuildControlReset10Item()
            items.Add(item10)
            Dim item20 As Telerik.Web.UI.RadComboBoxItem = __BuildControlReset20Item()
            items.Add(item20)
            Dim item30 As Telerik.Web.UI.RadComboBoxItem = __BuildControlReset30Item()
            items.Add(item30)
            Dim item40 As Telerik.Web.UI.RadComboBoxItem = __BuildControlReset40Item()
            items.Add(item40)
            Dim item50 As Telerik.Web.UI.RadComboBoxItem = __BuildControlReset50Item()
            items.Add(item50)
            Dim itemAll As Telerik.Web.UI.RadComboBoxItem = __BuildControlResetAllItem()
            items.Add(itemAll)
        End Sub

        Private Function __BuildControlGridActionsComboBox() As Telerik.Web.UI.RadComboBox
            Dim combo As New Telerik.Web.UI.RadComboBox()
            GridActionsComboBox = combo
            combo.ApplyStyleSheetSkin(Me)
            combo.ID = "GridActionsComboBox"
            combo.Skin = "Metro"
            combo.Width = New Unit(160.0, UnitType.Pixel)
            ' Every selection posts back to GridActionsComboBox_SelectedIndexChanged; the client
            ' function named on the next line runs first, as the index is about to change.
            combo.AutoPostBack = True
            combo.OnClientSelectedIndexChanging = "GridActionsIndexChanging"
            __BuildControlGridActionsItems(combo.Items)
            Return combo
        End Function

        Private Function __BuildControlGridActions() As HtmlGenericControl
            Dim div As New HtmlGenericControl("div")
            GridActions = div
            div.ID = "GridActions"
            ' The inline display keeps the combo box on the same line as the pipe-separated links
            ' before it.
            CType(div, IAttributeAccessor).SetAttribute("style", "display:inline;")
            Dim combo As Telerik.Web.UI.RadComboBox
            Dim parser As IParserAccessor = div
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            combo = __BuildControlGridActionsComboBox()
            parser.AddParsedSubObject(combo)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Return div
        End Function

        ''' <summary>
        ''' Everything below the head sits inside one RadAjaxPanel, so postbacks from the controls
        ''' in it update the panel through ajax instead of reloading the whole page.
        ''' </summary>
        Private Function __BuildControlMainPanel() As Telerik.Web.UI.RadAjaxPanel
            Dim panel As New Telerik.Web.UI.RadAjaxPanel()
            MainPanel = panel
            panel.ApplyStyleSheetSkin(Me)
            panel.ID = "MainPanel"
            Dim img As Image
            Dim radioList As RadioButtonList
            Dim grid As Telerik.Web.UI.RadGrid
            Dim returnLink, addLink, communityLink, toggleLink As LinkButton
            Dim actionsDiv As HtmlGenericControl
            Dim parser As IParserAccessor
            ' The panel fills the whole width and height of its container.
            panel.Width = New Unit(100.0, UnitType.Percentage)
            panel.Height = New Unit(100.0, UnitType.Percentage)
            panel.CssClass = "mainPanel"
            parser = panel
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <div id=""innerPageContainer"" class=""innerPageContainer"" style=""overflow: visible;"">" & vbCrLf & "            <div id=""paddingContainer"" class=""paddingContainer"">" & vbCrLf & "         <div class=""title"">"))
            img = __BuildControlImage2()
            parser.AddParsedSubObject(img)
            ' Static markup from the shared string resource sits between the title icon and the
            ' filter radio list.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2988, 400, True))
            radioList = __BuildControlShowScripts()
            parser.AddParsedSubObject(radioList)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        </div>" & vbCrLf & "    </fieldset>" & vbCrLf & "    <br />" & vbCrLf & vbCrLf & "     "))
            grid = __BuildControlRadGrid1()
            parser.AddParsedSubObject(grid)
            ' After the grid comes a row of links: return, add, community scripts, ID toggle and
            ' the layout actions box, separated by pipe characters.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <div style=""margin-top: 8px;"">" & vbCrLf & "    "))
            returnLink = __BuildControlReturnButton()
            parser.AddParsedSubObject(returnLink)
            parser.AddParsedSubObject(New LiteralControl("&nbsp;|&nbsp;" & vbCrLf & "    "))
            addLink = __BuildControlAddButton()
            parser.AddParsedSubObject(addLink)
            parser.AddParsedSubObject(New LiteralControl("&nbsp;|&nbsp;" & vbCrLf & "    "))
            communityLink = __BuildControlCommunityButton()
            parser.AddParsedSubObject(communityLink)
            parser.AddParsedSubObject(New LiteralControl("&nbsp;|&nbsp;" & vbCrLf & "    "))
            toggleLink = __BuildControlToggleAPIIDsButton()
            parser.AddParsedSubObject(toggleLink)
            parser.AddParsedSubObject(New LiteralControl("&nbsp;|&nbsp;" & vbCrLf & "    "))
            actionsDiv = __BuildControlGridActions()
            parser.AddParsedSubObject(actionsDiv)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    </div>" & vbCrLf & "    </div>" & vbCrLf & "            </div>" & vbCrLf & "    "))
            Return panel
        End Function

        ''' <summary>
        ''' The script manager is added first, ahead of the ajax manager and the panel, so the ajax
        ''' controls that come after it find it in the page.
        ''' </summary>
        Private Function __BuildControlform1() As HtmlForm
            Dim form As New HtmlForm()
            form1 = form
            form.ID = "form1"
            Dim scriptManager As Telerik.Web.UI.RadScriptManager
            Dim ajaxManager As Telerik.Web.UI.RadAjaxManager
            Dim panel As Telerik.Web.UI.RadAjaxPanel
            Dim parser As IParserAccessor = form
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            scriptManager = __BuildControlRadScriptManager1()
            parser.AddParsedSubObject(scriptManager)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            ajaxManager = __BuildControlRadAjaxManager1()
            parser.AddParsedSubObject(ajaxManager)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <div id=""outerPageContainer"" class=""outerPageContainer"">" & vbCrLf & "        "))
            panel = __BuildControlMainPanel()
            parser.AddParsedSubObject(panel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    </div>" & vbCrLf & "    " & vbCrLf & "    "))
            Return form
        End Function

        Private Sub __BuildControlTree(page As admin_powershellscripts_resets_default_aspx)
            ' Forces view state encryption for the page, whatever individual controls request.
            page.ViewStateEncryptionMode = ViewStateEncryptionMode.Always
            ' Culture is set before any control is created, so culture-sensitive formatting during
            ' data binding, such as the Convert.ToString in the ScriptID literal, uses it.
            InitializeCulture()
            Dim head As HtmlHead
            Dim form As HtmlForm
            Dim parser As IParserAccessor = page
            ' Top-level output, in order: doctype and html opening tag, head, body with the form,
            ' then the closing tags.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
            head = __BuildControlHead1()
            parser.AddParsedSubObject(head)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
            form = __BuildControlform1()
            parser.AddParsedSubObject(form)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>"))
        End Sub

        ''' <summary>
        ''' The ordering here matters: the string resource pointer must be set before
        ''' __BuildControlTree, because the resource-based literals and the skin block read slices
        ''' of it while the tree is built and rendered.
        ''' </summary>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            ' Registers the page markup and the code-behind as dependencies for this request.
            Me.AddWrappedFileDependencies(__fileDependencies)
            ' Turns on request validation, so values read later from the form, the query string
            ' and cookies are checked when they are first accessed.
            Me.Request.ValidateInput()
        End Sub

        Public Overrides Function GetTypeHashCode() As Integer
            Return 948030237
        End Function

        Public Overrides Sub ProcessRequest(context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
