' Builds the form's Infragistics toolbars and the explorer bar on the left. CreateStandardToolbar
' first calls ClearToolbars and makes sure the "Toolbar" bar exists. If a database is open it
' loads the full toolbar for the category, and otherwise a skeleton one; in both cases it then
' builds the main menu. CreateContextToolbar adds one popup menu of four class-level button tools
' for a single category, keyed by the same ExGroups values that CreateGroups gives the explorer
' groups. CreateGroups always adds the Companies group, and adds the Customers, Suppliers, Stock,
' Banks and Nominal groups only when it is not told to disable them.
Imports BRAROZO.SME.Financials.Win.Tools

Partial Public Class FinApp
	Inherits System.Windows.Forms.Form

#Region " Toolbars "

	''' <summary>
	''' Creates context sensitive toolbars
	''' </summary>
	''' <param name="Category">Category to create toolbar for</param>
	Private Function CreateContextToolbar(ByVal Category As String)
		' All four popup menus are built on every call, but only the one matching Category is
		' registered and used. Their fixed key strings are what the later AddTool calls look up.
		Dim tToolbar As New Infragistics.Win.UltraWinToolbars.PopupMenuTool("tCustomerMenuTool")
		Dim tSupplierMenu As New Infragistics.Win.UltraWinToolbars.PopupMenuTool("tSupplierMenuTool")
		Dim tStockTool As New Infragistics.Win.UltraWinToolbars.PopupMenuTool("tStockMenuTool")
		Dim tNominalTool As New Infragistics.Win.UltraWinToolbars.PopupMenuTool("tNominalMenuTool")
		' Unlike the "Toolbar" bar in CreateStandardToolbar, this bar is added without an Exists
		' check. The field is what each category branch below adds its popup to.
		tContextFormsMenuBar = UltraToolbarsManager1.Toolbars.AddToolbar("tContextFormsMenuBar")

		UltraToolbarsManager1.ImageListSmall = Me.ilGenImageList

		' Each branch tests Category against an ExGroups key. A Category with no branch here, such
		' as the Banks or Companies keys, still gets the context bar added, but with no tools on
		' it.
		If Category = ExGroups.Customers Then

			' The popup has to be in the manager's Tools collection before tContextFormsMenuBar
			' can add it by its key "tCustomerMenuTool" at the end of this branch.
			Me.UltraToolbarsManager1.Tools.Add(tToolbar)
			tToolbar.SharedProps.Caption = "&Customers"
			tToolbar.SharedProps.DisplayStyle = 4
			tToolbar.Settings.IsSideStripVisible = Infragistics.Win.DefaultableBoolean.False

			' Set the styling of the toolbar
			Dim apr As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
			' The customer popup gets the image twice: once as its tool appearance for the items
			' and once as its own small image. The other categories set only the small image.
			apr.Image = Images.Image(ImageName.CustomerQuestionMark)
			tToolbar.Settings.ToolAppearance = apr
			tToolbar.SharedProps.AppearancesSmall.Appearance.Image = Images.Image(ImageName.CustomerQuestionMark)

			' btCustOption1 to btCustOption4 are class-level tools that are configured and
			' registered here. The popup itself only holds references to them by key.
			btCustOption1.SharedProps.Caption = "&List All Customers"
			btCustOption1.SharedProps.DisplayStyle = 4
			btCustOption1.SharedProps.AppearancesSmall.Appearance.Image = Images.Image(ImageName.CustomerQuestionMark)
			Me.UltraToolbarsManager1.Tools.Add(btCustOption1)

			btCustOption2.SharedProps.Caption = "Add &New Customer"
			btCustOption2.SharedProps.DisplayStyle = 4
			btCustOption2.SharedProps.AppearancesSmall.Appearance.Image = Images.Image(ImageName.CustomerQuestionMark)
			Me.UltraToolbarsManager1.Tools.Add(btCustOption2)

			btCustOption3.SharedProps.Caption = "&Modify Customer"
			btCustOption3.SharedProps.DisplayStyle = 4
			btCustOption3.SharedProps.AppearancesSmall.Appearance.Image = Images.Image(ImageName.CustomerQuestionMark)
			Me.UltraToolbarsManager1.Tools.Add(btCustOption3)

			' The delete option is the only one left without an image, and the same holds in every
			' category branch.
			btCustOption4.SharedProps.Caption = "&Delete Customer"
			btCustOption4.SharedProps.DisplayStyle = 4
			Me.UltraToolbarsManager1.Tools.Add(btCustOption4)

			' AddTool works by key, so these strings must match the keys the btCustOption tools
			' were registered with above. Their order here is the order of the items in the menu.
			tToolbar.Tools.AddTool("btCustOption1")
			tToolbar.Tools.AddTool("btCustOption2")
			tToolbar.Tools.AddTool("btCustOption3")
			tToolbar.Tools.AddTool("btCustOption4")

			' Putting the popup on the context bar by key is what makes the Customers menu
			' visible; the steps above only register and fill it.
			tContextFormsMenuBar.Tools.AddTool("tCustomerMenuTool")

		End If

		' The branches are separate If blocks rather than ElseIf, so each ExGroups key is tested
		' in turn against Category.
		If Category = ExGroups.Suppliers Then

			Me.UltraToolbarsManager1.Tools.Add(tSupplierMenu)
			tSupplierMenu.SharedProps.Caption = "&Suppliers"
			tSupplierMenu.SharedProps.DisplayStyle = 4
			tSupplierMenu.Settings.IsSideStripVisible = Infragistics.Win.DefaultableBoolean.False
			' Unlike the customer branch, no Settings.ToolAppearance is set, so the supplier items
			' show only the images set on their own SharedProps.
			tSupplierMenu.SharedProps.AppearancesSmall.Appearance.Image = Images.Image(ImageName.SupplierQuestionMark)

			btSuppOption1.SharedProps.Caption = "&List All Suppliers"
			btSuppOption1.SharedProps.DisplayStyle = 4
			btSuppOption1.SharedProps.AppearancesSmall.Appearance.Image = Images.Image(ImageName.SupplierQuestionMark)
			Me.UltraToolbarsManager1.Tools.Add(btSuppOption1)

			btSuppOption2.SharedProps.Caption = "Add &New Supplier"
			btSuppOption2.SharedProps.DisplayStyle = 4
			btSuppOption2.SharedProps.AppearancesSmall.Appearance.Image = Images.Image(ImageName.SupplierQuestionMark)
			Me.UltraToolbarsManager1.Tools.Add(btSuppOption2)

			btSuppOption3.SharedProps.Caption = "&Modify Supplier"
			btSuppOption3.SharedProps.DisplayStyle = 4
			btSuppOption3.SharedProps.AppearancesSmall.Appearance.Image = Images.Image(ImageName.SupplierQuestionMark)
			Me.UltraToolbarsManager1.Tools.Add(btSuppOption3)

			btSuppOption4.SharedProps.Caption = "&Delete Supplier"
			btSuppOption4.SharedProps.DisplayStyle = 4
			Me.UltraToolbarsManager1.Tools.Add(btSuppOption4)

			tSupplierMenu.Tools.AddTool("btSuppOption1")
			tSupplierMenu.Tools.AddTool("btSuppOption2")
			tSupplierMenu.Tools.AddTool("btSuppOption3")
			tSupplierMenu.Tools.AddTool("btSuppOption4")

			tContextFormsMenuBar.Tools.AddTool("tSupplierMenuTool")

		End If

		If Category = ExGroups.Stock Then

			Me.UltraToolbarsManager1.Tools.Add(tStockTool)
			tStockTool.SharedProps.Caption = "&Stock"
			tStockTool.SharedProps.DisplayStyle = 4
			tStockTool.Settings.IsSideStripVisible = Infragistics.Win.DefaultableBoolean.False
			tStockTool.SharedProps.AppearancesSmall.Appearance.Image = Images.Image(ImageName.StockQuestionMark)

			' The stock and nominal branches set the same three SharedProps through a With block.
			' This is equivalent to the line-by-line form used for customers and suppliers.
			With btStockOption1.SharedProps
				.Caption = "List Stock Items"
				.DisplayStyle = 4
				.AppearancesSmall.Appearance.Image = Images.Image(ImageName.StockQuestionMark)
			End With
			Me.UltraToolbarsManager1.Tools.Add(btStockOption1)

			With btStockOption2.SharedProps
				.Caption = "Receive Goods"
				.DisplayStyle = 4
				.AppearancesSmall.Appearance.Image = Images.Image(ImageName.ReceiveMoney)
			End With
			Me.UltraToolbarsManager1.Tools.Add(btStockOption2)

			With btStockOption3.SharedProps
				.Caption = "Dispatch Goods"
				.DisplayStyle = 4
				.AppearancesSmall.Appearance.Image = Images.Image(ImageName.PaymentMade)
			End With
			Me.UltraToolbarsManager1.Tools.Add(btStockOption3)

			With btStockOption4.SharedProps
				.Caption = "Stock Code Tables"
				.DisplayStyle = 4
				' This call passes Small16 explicitly, while the other small images in this method
				' use the single-argument overload of Images.Image.
				.AppearancesSmall.Appearance.Image = Images.Image(ImageName.CustomMenuIcon, Tools.ImageSize.Small16)
			End With
			Me.UltraToolbarsManager1.Tools.Add(btStockOption4)

			tStockTool.Tools.AddTool("btStockOption1")
			tStockTool.Tools.AddTool("btStockOption2")
			tStockTool.Tools.AddTool("btStockOption3")
			tStockTool.Tools.AddTool("btStockOption4")

			tContextFormsMenuBar.Tools.AddTool("tStockMenuTool")

		End If

		' The nominal branch follows the same register, fill, then attach order as the others,
		' with the popup attached by the key "tNominalMenuTool".
		If Category = ExGroups.Nominal Then

			Me.UltraToolbarsManager1.Tools.Add(tNominalTool)
			tNominalTool.SharedProps.Caption = "&Nominal"
			tNominalTool.SharedProps.DisplayStyle = 4
			tNominalTool.Settings.IsSideStripVisible = Infragistics.Win.DefaultableBoolean.False
			tNominalTool.SharedProps.AppearancesSmall.Appearance.Image = Images.Image(ImageName.ProjectAccountQuestionMark)

			With btNominalOption1.SharedProps
				.Caption = "New Nominal Account"
				.DisplayStyle = 4
				.AppearancesSmall.Appearance.Image = Images.Image(ImageName.ProjectAccountQuestionMark)
			End With
			Me.UltraToolbarsManager1.Tools.Add(btNominalOption1)

			With btNominalOption2.SharedProps
				.Caption = "Open Nominal Account"
				.DisplayStyle = 4
				.AppearancesSmall.Appearance.Image = Images.Image(ImageName.PettyCash)
			End With
			Me.UltraToolbarsManager1.Tools.Add(btNominalOption2)

			With btNominalOption3.SharedProps
				.Caption = "Save Nominal Account"
				.DisplayStyle = 4
				.AppearancesSmall.Appearance.Image = Images.Image(ImageName.SaveAs)
			End With
			Me.UltraToolbarsManager1.Tools.Add(btNominalOption3)

			With btNominalOption4.SharedProps
				.Caption = "Delete Nominal Account"
				.DisplayStyle = 4
			End With
			Me.UltraToolbarsManager1.Tools.Add(btNominalOption4)

			tNominalTool.Tools.AddTool("btNominalOption1")
			tNominalTool.Tools.AddTool("btNominalOption2")
			tNominalTool.Tools.AddTool("btNominalOption3")
			tNominalTool.Tools.AddTool("btNominalOption4")

			tContextFormsMenuBar.Tools.AddTool("tNominalMenuTool")

		End If
	End Function

	''' <summary>
	''' Creates the main menu and toolbar
	''' </summary>
	''' <param name="bDBNotSelected">Boolean. True or False</param>
	Private Function CreateStandardToolbar(ByVal bDBNotSelected As Boolean, ByVal Category As String, Optional ByVal bDoNotCreateMainMenu As Boolean = False)
		' ClearToolbars runs first and is passed the same flag that later goes to CreateMainMenu.
		ClearToolbars(bDoNotCreateMainMenu)

		' tStandardMenuBar is only assigned when the bar is created here. If "Toolbar" already
		' exists, the field keeps whatever value it had before.
		If Not UltraToolbarsManager1.Toolbars.Exists("Toolbar") Then
			tStandardMenuBar = UltraToolbarsManager1.Toolbars.AddToolbar("Toolbar")
		End If
		UltraToolbarsManager1.ImageListSmall = Me.ilGenImageList


		' The flag is negative: False means a database has been selected, so the category-specific
		' toolbar is loaded.
		If Not bDBNotSelected Then		  'If db Opened load options
			Dim categ As BRAROZO.SME.Financials.Win.Tools.Tools.Category = ConvertCategory(Category)
			' LoadToolbar is given the raw Category string and an empty second argument.
			LoadToolbar(Category, "")
			' CreateMainMenu's first argument mirrors bDBNotSelected: False here and True in the
			' skeleton branch. bDoNotCreateMainMenu is passed through unchanged in both.
			CreateMainMenu(False, bDoNotCreateMainMenu)
		Else
			' The skeleton path hands the LoadSkeletonToolbar helper the standard bar field and
			' the manager directly, instead of a category.
			LoadSkeletonToolbar(tStandardMenuBar, UltraToolbarsManager1)
			CreateMainMenu(True, bDoNotCreateMainMenu)
		End If
	End Function

#End Region

#Region " Explorer Bars "

	''' <summary>
	''' Placeholder for disabling the specified group in the explorer bar on the left; currently does nothing
	''' </summary>
	''' <param name="myGroup">Group to disable</param>
	Private Function DisableGroup(ByVal myGroup As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup)
	End Function

	''' <summary>
	''' Enables the specified group in the explorer bar on the left
	''' </summary>
	''' <param name="myGroup">Group to enable</param>
	Private Function EnableGroup(ByVal myGroup As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup)
		'Mark group selection as enabled
		UltraExplorerBar1.Groups(UltraExplorerBar1.Groups.IndexOf(myGroup.Key)).Enabled = True

	End Function

	''' <summary>
	''' Creates the explorer bar groups.
	''' </summary>
	Private Function CreateGroups(ByVal bDisableMe As Boolean)
		Dim strDefaultSelection As String
		' The license object is only used to choose the Companies caption, and it is released once
		' the group has been added.
		Dim mylicense As New BRAROZO.SME.Licensing.License

		'Add Launch Page

		UltraExplorerBar1.ImageListLarge = Me.ilGenImageList

		' The Companies group is built and added whatever bDisableMe is, so the explorer bar
		' always has at least this group.
		Dim grpLaunch As New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup

		Dim contacts As New BRAROZO.SME.Contact.cContactList
		' Limit1 is read after GetLicence(1). When it equals 1, the group caption becomes "My
		' Company", but the tooltip keeps the plural wording built from Application.ProductName.
		mylicense.GetLicence(1)

		'Add Company

		grpLaunch.ItemSettings.Style = Infragistics.Win.UltraWinExplorerBar.ItemStyle.CheckBox
		grpLaunch.Key = ExGroups.Companies
		grpLaunch.Text = "Companies"
		grpLaunch.ToolTipText = "Companies registered to " & Application.ProductName
		grpLaunch.Settings.ShowToolTips = Infragistics.Win.DefaultableBoolean.True
		' Every group here is configured as HeaderOnly, added to the bar, and only then switched
		' to ToolbarsXPPopout. The popout style is the one left in force.
		grpLaunch.Settings.Style = Infragistics.Win.UltraWinExplorerBar.GroupStyle.HeaderOnly
		grpLaunch.Settings.AppearancesLarge.HeaderAppearance.Image = Images.Image(ImageName.LaunchPage, ImageSize.Large32)
		grpLaunch.Settings.AppearancesSmall.HeaderAppearance.Image = Images.Image(ImageName.LaunchPage, ImageSize.Small16)
		If mylicense.Limit1 = 1 Then
			Dim db As New BRAROZO.SME.Functions.ConfigReaderWriter
			grpLaunch.Text = "My Company"
		End If
		UltraExplorerBar1.Groups.Add(grpLaunch)
		' EnableGroup finds the group through UltraExplorerBar1.Groups by its key, so it has to
		' run after the Add above. Companies is the only group this method enables explicitly.
		EnableGroup(grpLaunch)
		grpLaunch.Settings.Style = Infragistics.Win.UltraWinExplorerBar.GroupStyle.ToolbarsXPPopout
		mylicense = Nothing

		' When bDisableMe is True, none of the category groups are created, so the explorer bar
		' holds only Companies.
		If Not bDisableMe Then
			'Add default groups

			'Customers group
			Dim grpCustomers As New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
			Dim customers As New BRAROZO.SME.Contact.cCustomerList

			grpCustomers.ItemSettings.Style = Infragistics.Win.UltraWinExplorerBar.ItemStyle.CheckBox
			' The group keys come from the same ExGroups values that CreateContextToolbar compares
			' Category against. This keeps each explorer group matched to its context popup.
			grpCustomers.Key = ExGroups.Customers
			grpCustomers.Text = "Customers"
			grpCustomers.ToolTipText = "Customer Maintenance"
			grpCustomers.Settings.ShowToolTips = Infragistics.Win.DefaultableBoolean.True
			grpCustomers.Settings.Style = Infragistics.Win.UltraWinExplorerBar.GroupStyle.HeaderOnly
			grpCustomers.Settings.AppearancesLarge.HeaderAppearance.Image = Images.Image(ImageName.CustomerQuestionMark, ImageSize.Large32)
			grpCustomers.Settings.AppearancesSmall.HeaderAppearance.Image = Images.Image(ImageName.CustomerQuestionMark, ImageSize.Small16)

			UltraExplorerBar1.Groups.Add(grpCustomers)
			grpCustomers.Settings.Style = Infragistics.Win.UltraWinExplorerBar.GroupStyle.ToolbarsXPPopout

			'Suppliers group
			Dim grpSuppliers As New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
			Dim suppliers As New BRAROZO.SME.Contact.cSupplierList

			grpSuppliers.ItemSettings.Style = Infragistics.Win.UltraWinExplorerBar.ItemStyle.CheckBox
			grpSuppliers.Key = ExGroups.Suppliers
			grpSuppliers.Text = "Suppliers"
			grpSuppliers.ToolTipText = "Supplier Maintenance"
			grpSuppliers.Settings.ShowToolTips = Infragistics.Win.DefaultableBoolean.True
			grpSuppliers.Settings.Style = Infragistics.Win.UltraWinExplorerBar.GroupStyle.HeaderOnly
			grpSuppliers.Settings.AppearancesLarge.HeaderAppearance.Image = Images.Image(ImageName.SupplierQuestionMark, ImageSize.Large32)
			grpSuppliers.Settings.AppearancesSmall.HeaderAppearance.Image = Images.Image(ImageName.SupplierQuestionMark, ImageSize.Small16)

			UltraExplorerBar1.Groups.Add(grpSuppliers)
			grpSuppliers.Settings.Style = Infragistics.Win.UltraWinExplorerBar.GroupStyle.ToolbarsXPPopout


			Dim grpStock As New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup


			''''''''''''''''
			''''STOCK''''''
			''''''''''''''''

			grpStock.ItemSettings.Style = Infragistics.Win.UltraWinExplorerBar.ItemStyle.CheckBox
			grpStock.Key = ExGroups.Stock
			grpStock.Text = "Stock"
			grpStock.ToolTipText = "Stock Maintenance"
			grpStock.Settings.ShowToolTips = Infragistics.Win.DefaultableBoolean.True
			grpStock.Settings.Style = Infragistics.Win.UltraWinExplorerBar.GroupStyle.HeaderOnly
			grpStock.Settings.AppearancesLarge.HeaderAppearance.Image = Images.Image(ImageName.StockQuestionMark, ImageSize.Large32)
			grpStock.Settings.AppearancesSmall.HeaderAppearance.Image = Images.Image(ImageName.StockQuestionMark, ImageSize.Small16)

			UltraExplorerBar1.Groups.Add(grpStock)
			grpStock.Settings.Style = Infragistics.Win.UltraWinExplorerBar.GroupStyle.ToolbarsXPPopout

			Dim grpBanks As New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
			Dim banks As New BRAROZO.SME.Contact.cContactList

			''''''''''''''''''
			''''BANKS & CASH'''
			''''''''''''''''''
			grpBanks.ItemSettings.Style = Infragistics.Win.UltraWinExplorerBar.ItemStyle.CheckBox
			' The Banks group has a key but no matching branch in CreateContextToolbar, so
			' selecting it gives an empty context bar.
			grpBanks.Key = ExGroups.Banks
			grpBanks.Text = "Banks and Cash"
			grpBanks.ToolTipText = "Bank accounts and cashbook functionality"
			grpBanks.Settings.ShowToolTips = Infragistics.Win.DefaultableBoolean.True
			grpBanks.Settings.Style = Infragistics.Win.UltraWinExplorerBar.GroupStyle.HeaderOnly
			grpBanks.Settings.AppearancesLarge.HeaderAppearance.Image = Images.Image(ImageName.CustomMenuIcon, ImageSize.Large32)
			grpBanks.Settings.AppearancesSmall.HeaderAppearance.Image = Images.Image(ImageName.CustomMenuIcon, ImageSize.Small16)

			UltraExplorerBar1.Groups.Add(grpBanks)
			grpBanks.Settings.Style = Infragistics.Win.UltraWinExplorerBar.GroupStyle.ToolbarsXPPopout

			Dim grpNominal As New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup

			''''''''''''''''''
			''''NOMINAL'''
			''''''''''''''''''
			grpNominal.ItemSettings.Style = Infragistics.Win.UltraWinExplorerBar.ItemStyle.CheckBox
			' Nominal is the last group added, so with bDisableMe False the bar ends with six
			' groups in the order Companies, Customers, Suppliers, Stock, Banks, Nominal.
			grpNominal.Key = ExGroups.Nominal
			grpNominal.Text = "Nominal"
			grpNominal.ToolTipText = "Chart and ledger functionality"
			grpNominal.Settings.ShowToolTips = Infragistics.Win.DefaultableBoolean.True
			grpNominal.Settings.Style = Infragistics.Win.UltraWinExplorerBar.GroupStyle.HeaderOnly
			grpNominal.Settings.AppearancesLarge.HeaderAppearance.Image = Images.Image(ImageName.ProjectAccountQuestionMark, ImageSize.Large32)
			grpNominal.Settings.AppearancesSmall.HeaderAppearance.Image = Images.Image(ImageName.ProjectAccountQuestionMark, ImageSize.Small16)

			UltraExplorerBar1.Groups.Add(grpNominal)
			grpNominal.Settings.Style = Infragistics.Win.UltraWinExplorerBar.GroupStyle.ToolbarsXPPopout

			' The default selection is only assigned on the path where the Customers group exists.
			strDefaultSelection = ExGroups.Customers

		End If
		' Collapsing leaves the other groups as headers; in the navigation pane the selected
		' group's contents stay in view. When bDisableMe is True, that is the Companies group alone.
		If bDisableMe = True Then
			' CollapseAll runs after every group for this call has been added, so it covers all
			' groups present.
			UltraExplorerBar1.Groups.CollapseAll()
		End If

	End Function

#End Region

End Class
