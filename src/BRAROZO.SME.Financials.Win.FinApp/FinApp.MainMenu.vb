' Builds the form's main menu bar, one popup after another, on the Infragistics toolbars manager.
' The popups are File, Customer, Supplier, Stock, Bank, Nominal, Period, VAT, Reporting, Windows,
' Tools and Help. Each section follows the same sequence: a new PopupMenuTool is created under a
' fixed key and registered with UltraToolbarsManager1, then the form-level item tools are given
' captions, display styles and images. Those items are registered too, placed in the popup by key,
' split into groups, and the popup is then added to MainMenuBar. The one flag bDisableItems drives
' every Enabled value. appFinancials decides whether partner items appear, and oWindowsList
' supplies the Windows popup. Because the item tools, the child popups and MainMenuBar are fields
' that outlive a call, the code clears child popups and rebuilds the Enabled values so that it can
' run again on the same form.
Option Explicit On

Imports BRAROZO.SME.Financials.Win.Tools
Imports BRAROZO.SME.UI.Win.ExtendedControlsVB
Imports BRAROZO.SME.Financials

Imports BL = Brarozo.SME.Financials.BusinessLogic
Imports Ex = BRAROZO.SME.Financials.CustomExceptions

Partial Public Class FinApp : Inherits System.Windows.Forms.Form

#Region "Toolbars"

    ''' <summary>
    ''' Builds the File, Customer, Supplier, Stock, Bank, Nominal, Period, VAT, Reporting, Windows,
    ''' Tools and Help popups on the main menu bar. When bDisableItems is True (no company open),
    ''' the company-dependent menus and items are disabled. When DoNotCreateMainMenu is True,
    ''' nothing is done. The existence check on the toolbar, the Clear calls on child popups and the
    ''' removal of the window list allow this to run again on the same form.
    ''' </summary>
    Private Function CreateMainMenu(ByVal bDisableItems As Boolean, Optional ByVal DoNotCreateMainMenu As Boolean = False)
        ' The function assigns no result on any path, so every call returns Nothing, and callers
        ' cannot use the return value to learn whether the menus were built. All work below
        ' depends only on bDisableItems, appFinancials and the form's own tool fields.
        If DoNotCreateMainMenu = False Then
            ' The toolbar is created only on the first call. On later calls MainMenuBar is not
            ' reassigned, so it must still refer to the "Main Menu" toolbar made by the earlier
            ' call.
            If UltraToolbarsManager1.Toolbars.Exists("Main Menu") = False Then
                ' The Exists check and this AddToolbar call must use the same key string. If they
                ' did not, a later call would not find the toolbar and MainMenuBar would be set up
                ' again from a new toolbar rather than reused.
                MainMenuBar = UltraToolbarsManager1.Toolbars.AddToolbar("Main Menu")
            End If
            ' Setting IsMainMenuBar makes this toolbar act as the form's menu bar rather than an
            ' ordinary toolbar.
            MainMenuBar.IsMainMenuBar = True ' make toolbar a main menu

            '********************************************************************

            ' define top of menu structure for menu called "File"
            Dim FMenuTop As New Infragistics.Win.UltraWinToolbars.PopupMenuTool("FileMenuTool")
            ' add the menu to the manager
            UltraToolbarsManager1.Tools.Add(FMenuTop)
            ' give the menu a caption
            FMenuTop.SharedProps.Caption = "&File"
            ' tell manager that menu caption should appear on the menu bar
            FMenuTop.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            ' The File popup's side strip shows the assembly's product name. This text is fixed
            ' when the menu is built.
            FMenuTop.Settings.SideStripText = Application.ProductName
            ' The side strip text colour comes from the system Highlight colour, so it follows the
            ' user's Windows colour scheme instead of being a fixed colour.
            FMenuTop.Settings.SideStripAppearance.ForeColor = System.Drawing.SystemColors.Highlight

            ' BackColor2 is the end colour of the gradient. BackColor is not set here, so the
            ' gradient runs from the appearance's default start colour down to WhiteSmoke, blended
            ' top to bottom because the style is Vertical.
            FMenuTop.Settings.SideStripAppearance.BackColor2 = Color.WhiteSmoke
            FMenuTop.Settings.SideStripAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
            FMenuTop.Settings.SideStripAppearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.False
            ' The strip caption is drawn in plain 16-point Arial. Bold is set explicitly to False
            ' rather than left at its default.
            FMenuTop.Settings.SideStripAppearance.FontData.SizeInPoints = 16
            FMenuTop.Settings.SideStripAppearance.FontData.Name = "Arial"
            ' The side strip of the File popup also shows the logo image.
            FMenuTop.Settings.SideStripAppearance.Image = Images.GetBRAROZOLogo

            ' define sub-menu called "FileMenuCreateNewCompany"
            FileMenuCreateNewCompany.SharedProps.Caption = "&Create A New Company"
            ' ImageAndTextOnlyInMenus shows both the image and the caption while the tool sits
            ' inside a popup. The ampersand in "&Create" makes C the access key for this item
            ' within the File popup.
            FileMenuCreateNewCompany.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            FileMenuCreateNewCompany.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.CustomerPng)
            ' Create, Open, Disaster Recovery and Exit are never disabled by bDisableItems, so
            ' they stay usable when no company is open.
            UltraToolbarsManager1.Tools.Add(FileMenuCreateNewCompany)                      'added 19/02/08

            ' define sub-menu called "FileMenuOpenCompany"
            FileMenuOpenCompany.SharedProps.Caption = "&Open An Existing Company"
            ' Open uses the Open image, while Create uses the customer image. Both are assigned
            ' through AppearancesSmall, the appearance used for small menu images.
            FileMenuOpenCompany.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            FileMenuOpenCompany.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.Open)  'added 28/09/06
            UltraToolbarsManager1.Tools.Add(FileMenuOpenCompany)    'added 01/08/07

            ' define sub-menu called "FileMenuBackupDatabase"
            FileMenuBackupDatabase.SharedProps.Caption = "&Backup Database"
            FileMenuBackupDatabase.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            ' Each item must be in UltraToolbarsManager1.Tools before the AddTool calls further
            ' down. AddTool looks the tool up by key in the manager's collection and places an
            ' instance of it in the popup.
            UltraToolbarsManager1.Tools.Add(FileMenuBackupDatabase)           'amended 21/02/08

            ' disable the tool if no company is open
            If bDisableItems = True Then
                ' Both branches are written out rather than only disabling. Because
                ' FileMenuBackupDatabase is a field that keeps its state between calls, a later
                ' call with a company now open must switch it back on. The If/Else amounts to
                ' Enabled = Not bDisableItems.
                FileMenuBackupDatabase.SharedProps.Enabled = False
            Else
                FileMenuBackupDatabase.SharedProps.Enabled = True
            End If

            ' define sub-menu called "FileMenuRestoreDatabase"         'added 25/09/06 modified 21/02/08
            FileMenuRestoreDatabase.SharedProps.Caption = "&Restore Database"
            FileMenuRestoreDatabase.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            UltraToolbarsManager1.Tools.Add(FileMenuRestoreDatabase) 'BRAROZO 21/02/08

            ' disable the tool if no company is open
            If bDisableItems = True Then
                ' Restore follows the same rule as Backup: it is usable only while a company is
                ' open, and it is reset to enabled on any call where bDisableItems is False.
                FileMenuRestoreDatabase.SharedProps.Enabled = False
            Else
                FileMenuRestoreDatabase.SharedProps.Enabled = True
            End If

            ' define sub-menu called "FileMenuDisasterRecovery"
            FileMenuDisasterRecovery.SharedProps.Caption = "&Restore Damaged/Deleted Database"
            FileMenuDisasterRecovery.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            UltraToolbarsManager1.Tools.Add(FileMenuDisasterRecovery)                       'added 19/02/08

            ' define the exit tool which will close the app
            FileMenuExitApp.SharedProps.Caption = "&Exit"
            FileMenuExitApp.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            UltraToolbarsManager1.Tools.Add(FileMenuExitApp)
            ' add the sub-tools to the "FileMenuTool" menu
            FMenuTop.Tools.AddTool("FileMenuCreateNewCompany")
            FMenuTop.Tools.AddTool("FileMenuOpenCompany")
            FMenuTop.Tools.AddTool(FileMenuBackupDatabase.Key)
            FMenuTop.Tools.AddTool(FileMenuRestoreDatabase.Key)
            FMenuTop.Tools.AddTool(FileMenuDisasterRecovery.Key)
            FMenuTop.Tools.AddTool("FileMenuExitApp")

            ' add line above 'Backup Database' & above 'FileMenuExitApp'
            FMenuTop.Tools(FileMenuBackupDatabase.Key).InstanceProps.IsFirstInGroup = True
            ' Both separators are set through InstanceProps, so they apply only to the instances
            ' in this popup. For example, the six items split into three groups: Create and Open,
            ' then Backup, Restore and Disaster Recovery, then Exit on its own.
            FMenuTop.Tools(FileMenuExitApp.Key).InstanceProps.IsFirstInGroup = True

            ' add the popup to the main menu
            MainMenuBar.Tools.AddTool("FileMenuTool")

            '******************************************************************************************************

            ' add the popup which will house the Customer menu items
            Dim CMenuTop As New Infragistics.Win.UltraWinToolbars.PopupMenuTool("CustomerMenuTool")
            ' The popup is registered before any item is added to it. Its key "CustomerMenuTool"
            ' is the same string MainMenuBar.Tools.AddTool uses at the end of this section to put
            ' the popup on the bar.
            UltraToolbarsManager1.Tools.Add(CMenuTop)

            ' give the menu tool a caption
            CMenuTop.SharedProps.Caption = "&Customer"
            ' TextOnlyAlways makes the popup show its caption on the bar itself. The ampersand
            ' makes C the access key on the bar.
            CMenuTop.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways

            ' 27/09/06
            CMenuTop.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.Customers16x16)

            ' define the sub menu items for Customers
            CustomerMenuListCustomers.SharedProps.Caption = "&List Customers"
            CustomerMenuListCustomers.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus

            ' List Customers and Create New Customer both use the same Customers16x16 image as the
            ' popup.
            CustomerMenuListCustomers.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.Customers16x16)
            UltraToolbarsManager1.Tools.Add(CustomerMenuListCustomers)

            CustomerMenuNewCustomer.SharedProps.Caption = "&Create New Customer"
            CustomerMenuNewCustomer.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            CustomerMenuNewCustomer.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.Customers16x16)
            UltraToolbarsManager1.Tools.Add(CustomerMenuNewCustomer)

            CustomerMenuRaiseSalesInv.SharedProps.Caption = "Sales &Manual Invoice"
            ' Two statements share each line here, joined by a colon: the display style is set,
            ' then the tool is registered.
            CustomerMenuRaiseSalesInv.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus : UltraToolbarsManager1.Tools.Add(CustomerMenuRaiseSalesInv)
            ' Trading and Service invoices are set up like Sales Manual Invoice: a caption with
            ' its own access key, the in-menu display style, and registration. None of the three
            ' invoice items gets an image here.
            CustomerMenuRaiseTradingInv.SharedProps.Caption = "Sales &Trading Invoice"
            CustomerMenuRaiseTradingInv.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus : UltraToolbarsManager1.Tools.Add(CustomerMenuRaiseTradingInv)
            CustomerMenuRaiseServiceInv.SharedProps.Caption = "Sales &Service Invoice"
            CustomerMenuRaiseServiceInv.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus : UltraToolbarsManager1.Tools.Add(CustomerMenuRaiseServiceInv)

            ' List Invoices has no image. In the popup it follows the three invoice-raising items,
            ' so it falls in the invoice group after the separator.
            CustomerMenuListInvoices.SharedProps.Caption = "&List Invoices"
            CustomerMenuListInvoices.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            UltraToolbarsManager1.Tools.Add(CustomerMenuListInvoices)      ' added 15/11/05

            ' The Supplier menu also uses the caption "&Print Invoice". Access keys are resolved
            ' per popup, so the two P keys do not meet.
            CustomerMenuPrintInv.SharedProps.Caption = "&Print Invoice"
            CustomerMenuPrintInv.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus ' added 15/11/05
            CustomerMenuPrintInv.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.PrintInvoice)
            ' The item is registered before Visible is changed. Visible is a shared property, so
            ' the tool is hidden in every place an instance of it is added, not only here.
            UltraToolbarsManager1.Tools.Add(CustomerMenuPrintInv)
            ' Print Invoice is registered and placed in the menu but hidden. The enable loop below
            ' still sets its Enabled state.
            CustomerMenuPrintInv.SharedProps.Visible = False

            CustomerMenuReceivePayment.SharedProps.Caption = "&Receive Payment"
            CustomerMenuReceivePayment.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            ' This image is the same one used by the Bank menu's Sales Receipts item, so the two
            ' look alike wherever either is shown.
            CustomerMenuReceivePayment.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.WithdrawalWithChequeDeposit)
            UltraToolbarsManager1.Tools.Add(CustomerMenuReceivePayment)
            ' Receive Payment is hidden in the same way. The Bank menu offers Sales Receipts
            ' through a separate tool.
            CustomerMenuReceivePayment.SharedProps.Visible = False

            ' add subitems to main menu item for Customer
            CMenuTop.Tools.AddTool(CustomerMenuListCustomers.Key)
            CMenuTop.Tools.AddTool(CustomerMenuNewCustomer.Key)

            ' The popup order is List Customers, Create New Customer, then Sales Manual, Trading
            ' and Service invoices, List Invoices, and the two hidden items last. Three invoice
            ' items and List Invoices are visible below the separator.
            CMenuTop.Tools.AddTool(CustomerMenuRaiseSalesInv.Key)
            CMenuTop.Tools.AddTool(CustomerMenuRaiseTradingInv.Key)
            CMenuTop.Tools.AddTool(CustomerMenuRaiseServiceInv.Key)
            CMenuTop.Tools.AddTool(CustomerMenuListInvoices.Key)
            CMenuTop.Tools.AddTool(CustomerMenuPrintInv.Key)
            ' The hidden items still get instances in the popup. The enable loop below therefore
            ' visits them and sets their Enabled value like any other item.
            CMenuTop.Tools.AddTool(CustomerMenuReceivePayment.Key)
            ' A separator divides customer records (list, create) from the invoice items.
            CMenuTop.Tools(CustomerMenuRaiseSalesInv.Key).InstanceProps.IsFirstInGroup = True

            ' With no company open, the popup and each item directly in it are disabled. Otherwise
            ' all of them are enabled. Each item is assigned to a ButtonTool, so this menu must
            ' hold button tools only.
            If bDisableItems = True Then
                ' Disabling the popup's shared properties greys out the Customer caption on the
                ' bar. Disabling each item as well means the item tools themselves carry the
                ' disabled state, and because SharedProps apply to every instance, that holds
                ' wherever those tools are placed.
                CMenuTop.SharedProps.Enabled = False
                ' This local is named Tools and hides the Tools namespace used for images, but
                ' only inside this If block. A Tools.Images call placed inside one of these
                ' enable/disable blocks would resolve to the enumerator instead.
                Dim Tools As Infragistics.Win.UltraWinToolbars.ToolEnumerator = CMenuTop.Tools.GetEnumerator
                ' Tools.Current returns the base tool type, and assigning it to a ButtonTool
                ' variable is an implicit narrowing conversion. It compiles only because Option
                ' Strict is not on, and it is checked at run time for each item.
                Dim tool As Infragistics.Win.UltraWinToolbars.ButtonTool
                ' MoveNext is called before each Current, and the loop stops when it returns
                ' False. An empty popup would run the body zero times.
                Do While Tools.MoveNext
                    tool = Tools.Current
                    tool.SharedProps.Enabled = False
                Loop
            Else
                ' The Else branch mirrors the disabling branch item by item. A call made after a
                ' company is opened therefore re-enables every item that an earlier call with
                ' bDisableItems True had disabled.
                CMenuTop.SharedProps.Enabled = True
                Dim Tools As Infragistics.Win.UltraWinToolbars.ToolEnumerator = CMenuTop.Tools.GetEnumerator
                Dim tool As Infragistics.Win.UltraWinToolbars.ButtonTool
                Do While Tools.MoveNext
                    tool = Tools.Current
                    tool.SharedProps.Enabled = True
                Loop
            End If

            ' add menu to bar
            MainMenuBar.Tools.AddTool("CustomerMenuTool")

            '***************************************************************************************************************

            'amended 30.06.10
            ' define menu structure for menus/submenus in "Suppliers" 
            'added 10/10/10
            Dim SMenuTop As New Infragistics.Win.UltraWinToolbars.PopupMenuTool("SupplierMenuTool")
            ' The Supplier popup is registered under "SupplierMenuTool". That key is used again at
            ' the end of the section to place it on the main bar.
            UltraToolbarsManager1.Tools.Add(SMenuTop)

            SMenuTop.SharedProps.Caption = "&Supplier"
            SMenuTop.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            ' Suppliers16x16 is shared by the popup and by the list and create items below, as the
            ' Customer menu does with its own image.
            SMenuTop.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.Suppliers16x16)   '30/06/10

            SupplierMenuListSuppliers.SharedProps.Caption = "&List Suppliers"   'added 31/01/07
            SupplierMenuListSuppliers.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            SupplierMenuListSuppliers.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.Suppliers16x16)   '30/06/10
            UltraToolbarsManager1.Tools.Add(SupplierMenuListSuppliers)        'added 31/01/07      amended 19/02/07

            SupplierMenuNewSupplier.SharedProps.Caption = "&Create New Supplier"
            SupplierMenuNewSupplier.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            SupplierMenuNewSupplier.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.Suppliers16x16)   '30/06/10
            UltraToolbarsManager1.Tools.Add(SupplierMenuNewSupplier)

            ' Raise Purchase Invoice gets no image. It is the only visible invoice-raising item in
            ' the Supplier popup.
            SupplierMenuRaisePurchInv.SharedProps.Caption = "&Raise Purchase Invoice"
            SupplierMenuRaisePurchInv.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            UltraToolbarsManager1.Tools.Add(SupplierMenuRaisePurchInv)
            ' Print Invoice and Make Payment are placed in the Supplier menu but hidden, as in the
            ' Customer menu.
            SupplierMenuPrintInv.SharedProps.Caption = "&Print Invoice"
            SupplierMenuPrintInv.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus ' added 15/11/05
            SupplierMenuPrintInv.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.PrintInvoice)
            UltraToolbarsManager1.Tools.Add(SupplierMenuPrintInv)
            SupplierMenuPrintInv.SharedProps.Visible = False

            SupplierMenuMakePayment.SharedProps.Caption = "&Make Payment"
            SupplierMenuMakePayment.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            ' This payment image is shared with the Bank menu's Purchase Payments item.
            SupplierMenuMakePayment.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.WithdrawalWithChequeCreation)
            UltraToolbarsManager1.Tools.Add(SupplierMenuMakePayment)
            SupplierMenuMakePayment.SharedProps.Visible = False

            SupplierMenuListInvoices.SharedProps.Caption = "&List Invoices"
            SupplierMenuListInvoices.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            UltraToolbarsManager1.Tools.Add(SupplierMenuListInvoices)      ' added 01/03/06

            ' add subitems to main menu item for Purchases
            SMenuTop.Tools.AddTool(SupplierMenuListSuppliers.Key)    'added 31/01/07     amended 19/02/07
            ' The resulting order is List Suppliers, Create New Supplier, then Raise Purchase
            ' Invoice, the hidden Print Invoice and Make Payment, and List Invoices. Four items
            ' are visible in all.
            SMenuTop.Tools.AddTool(SupplierMenuNewSupplier.Key)

            SMenuTop.Tools.AddTool(SupplierMenuRaisePurchInv.Key)

            SMenuTop.Tools.AddTool(SupplierMenuPrintInv.Key)

            SMenuTop.Tools.AddTool(SupplierMenuMakePayment.Key)

            SMenuTop.Tools.AddTool(SupplierMenuListInvoices.Key)   ' added 01/03/06
            ' A separator divides supplier records from the purchase invoice and payment items.
            SMenuTop.Tools(SupplierMenuRaisePurchInv.Key).InstanceProps.IsFirstInGroup = True

            ' This loop is the same pattern as the Customer loop. Every item in the Supplier popup
            ' is assigned to a ButtonTool variable, so only button tools may be added to this
            ' popup.
            If bDisableItems = True Then
                SMenuTop.SharedProps.Enabled = False
                Dim Tools As Infragistics.Win.UltraWinToolbars.ToolEnumerator = SMenuTop.Tools.GetEnumerator
                Dim tool As Infragistics.Win.UltraWinToolbars.ButtonTool
                Do While Tools.MoveNext
                    tool = Tools.Current
                    tool.SharedProps.Enabled = False
                Loop
            Else
                ' Re-enables the popup and each of its six item instances, including the two
                ' hidden ones, when a company is open.
                SMenuTop.SharedProps.Enabled = True
                Dim Tools As Infragistics.Win.UltraWinToolbars.ToolEnumerator = SMenuTop.Tools.GetEnumerator
                Dim tool As Infragistics.Win.UltraWinToolbars.ButtonTool
                Do While Tools.MoveNext
                    tool = Tools.Current
                    tool.SharedProps.Enabled = True
                Loop
            End If

            ' add menu to bar
            MainMenuBar.Tools.AddTool("SupplierMenuTool")
            '***************************************************************************************************************

            'Stock Menu
            ' define menu structure for menus/submenus in "Stock" 
            'amended 30.06.10
            Dim StMenuTop As New Infragistics.Win.UltraWinToolbars.PopupMenuTool("StockMenuTool")
            ' The Stock popup key "StockMenuTool" must match the string passed to
            ' MainMenuBar.Tools.AddTool at the end of this section.
            UltraToolbarsManager1.Tools.Add(StMenuTop)

            StMenuTop.SharedProps.Caption = "&Stock"
            StMenuTop.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            ' The Stock2 image is reused for the popup and for the List and Create items. Receive,
            ' Dispatch and Code Tables each get their own image.
            StMenuTop.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.Stock2)

            StockMenuListStock.SharedProps.Caption = "&List Stock Items"
            StockMenuListStock.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            StockMenuListStock.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.Stock2)
            UltraToolbarsManager1.Tools.Add(StockMenuListStock)

            StockMenuNewStock.SharedProps.Caption = "&Create New Stock Item"
            StockMenuNewStock.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            StockMenuNewStock.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.Stock2)
            UltraToolbarsManager1.Tools.Add(StockMenuNewStock)

            StockMenuReceiveGoods.SharedProps.Caption = "&Receive Goods"
            StockMenuReceiveGoods.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            ' Receive Goods and Dispatch Goods carry separate images, which set the two stock
            ' movements apart in the menu.
            StockMenuReceiveGoods.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.StockReceive)
            UltraToolbarsManager1.Tools.Add(StockMenuReceiveGoods)

            StockMenuDispatchGoods.SharedProps.Caption = "&Dispatch Goods"
            StockMenuDispatchGoods.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            StockMenuDispatchGoods.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.StockDispatch)
            UltraToolbarsManager1.Tools.Add(StockMenuDispatchGoods)

            StockMenuStockTables.SharedProps.Caption = "&Stock Code Tables"
            StockMenuStockTables.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            StockMenuStockTables.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.StockTables)
            UltraToolbarsManager1.Tools.Add(StockMenuStockTables)

            ' add subitems to main menu item for Stock
            StMenuTop.Tools.AddTool("StockMenuListStock")
            ' Literal keys are used for the Stock items. Each must equal the key of the matching
            ' field tool registered above, or AddTool cannot find the root tool.
            StMenuTop.Tools.AddTool("StockMenuNewStock")
            StMenuTop.Tools.AddTool("StockMenuReceiveGoods")
            StMenuTop.Tools.AddTool("StockMenuDispatchGoods")
            StMenuTop.Tools.AddTool("StockMenuStockTables")
            ' Separators split stock records, goods movements, and code tables into three groups.
            StMenuTop.Tools("StockMenuReceiveGoods").InstanceProps.IsFirstInGroup = True
            StMenuTop.Tools("StockMenuStockTables").InstanceProps.IsFirstInGroup = True

            ' Disables the Stock popup and its five items when no company is open. Each item is
            ' cast to ButtonTool as in the other menus.
            If bDisableItems = True Then
                StMenuTop.SharedProps.Enabled = False
                Dim Tools As Infragistics.Win.UltraWinToolbars.ToolEnumerator = StMenuTop.Tools.GetEnumerator
                Dim tool As Infragistics.Win.UltraWinToolbars.ButtonTool
                Do While Tools.MoveNext
                    tool = Tools.Current
                    tool.SharedProps.Enabled = False
                Loop
            Else
                ' Re-enables the Stock popup and its five items on a call where a company is open.
                StMenuTop.SharedProps.Enabled = True
                Dim Tools As Infragistics.Win.UltraWinToolbars.ToolEnumerator = StMenuTop.Tools.GetEnumerator
                Dim tool As Infragistics.Win.UltraWinToolbars.ButtonTool
                Do While Tools.MoveNext
                    tool = Tools.Current
                    tool.SharedProps.Enabled = True
                Loop
            End If

            ' add menu to bar
            MainMenuBar.Tools.AddTool("StockMenuTool")
            '***************************************************************************************************************

            ' define menu structure for menus/submenus in "Bank" 
            Dim BMenuTop As New Infragistics.Win.UltraWinToolbars.PopupMenuTool("BankMenuTool")
            ' The Bank popup is registered under "BankMenuTool", the key later added to the main
            ' bar.
            UltraToolbarsManager1.Tools.Add(BMenuTop)

            BMenuTop.SharedProps.Caption = "&Bank"
            BMenuTop.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            ' The BankAccount image is used by the popup and by the Create, List and Activity
            ' items.
            BMenuTop.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.BankAccount)

            ' Create New Bank is registered first, but the popup order comes from the AddTool
            ' calls below, not from registration. It ends up fifth, at the head of the
            ' bank-accounts group.
            BankMenuNewBank.SharedProps.Caption = "&Create New Bank"       ' added 05/11/2013 amended 13/11/13
            BankMenuNewBank.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            BankMenuNewBank.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.BankAccount)
            UltraToolbarsManager1.Tools.Add(BankMenuNewBank)
            ' Sales Receipts uses the deposit image, and Purchase Payments uses the
            ' cheque-creation image. The same two images are used again for Bank Receipt and Bank
            ' Payment.
            BankMenuReceivePayment.SharedProps.Caption = "&Sales Receipts"
            BankMenuReceivePayment.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            BankMenuReceivePayment.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.WithdrawalWithChequeDeposit)
            UltraToolbarsManager1.Tools.Add(BankMenuReceivePayment)

            BankMenuMakePayment.SharedProps.Caption = "&Purchase Payments"
            BankMenuMakePayment.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            BankMenuMakePayment.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.WithdrawalWithChequeCreation)
            UltraToolbarsManager1.Tools.Add(BankMenuMakePayment)

            BankMenuBankReceipt.SharedProps.Caption = "&Bank Receipt"
            BankMenuBankReceipt.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            BankMenuBankReceipt.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.WithdrawalWithChequeDeposit)
            UltraToolbarsManager1.Tools.Add(BankMenuBankReceipt)

            ' The access key here is the P of Payment, not the B. "&Bank Receipt" above already
            ' takes B within this popup.
            BankMenuBankPayment.SharedProps.Caption = "Bank &Payment"
            BankMenuBankPayment.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            BankMenuBankPayment.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.WithdrawalWithChequeCreation)
            UltraToolbarsManager1.Tools.Add(BankMenuBankPayment)

            BankMenuListBankAccounts.SharedProps.Caption = "&List Bank Accounts"    ' added 06/06/2013 amended 05/11/2013
            BankMenuListBankAccounts.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            BankMenuListBankAccounts.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.BankAccount)
            UltraToolbarsManager1.Tools.Add(BankMenuListBankAccounts)

            ' The access key is the V in Activity, so it does not share a letter with the List
            ' item's L.
            BankMenuBankAccountActivity.SharedProps.Caption = "View Bank Account Acti&vity"
            BankMenuBankAccountActivity.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            BankMenuBankAccountActivity.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.BankAccount)
            UltraToolbarsManager1.Tools.Add(BankMenuBankAccountActivity)

            BankMenuReconcile.SharedProps.Caption = "&Reconcile"
            BankMenuReconcile.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            BankMenuReconcile.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.Reconcile)
            UltraToolbarsManager1.Tools.Add(BankMenuReconcile)

            BankMenuTransferMoney.SharedProps.Caption = "&Account Transfer"
            BankMenuTransferMoney.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            BankMenuTransferMoney.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.AccountTransfer)
            UltraToolbarsManager1.Tools.Add(BankMenuTransferMoney)

            ' The resulting order is Sales Receipts, Purchase Payments, Bank Receipt, Bank
            ' Payment, Create New Bank, List Bank Accounts, View Activity, Reconcile, Account
            ' Transfer. That makes nine items.
            BMenuTop.Tools.AddTool(BankMenuReceivePayment.Key)
            BMenuTop.Tools.AddTool(BankMenuMakePayment.Key)
            BMenuTop.Tools.AddTool(BankMenuBankReceipt.Key)
            BMenuTop.Tools.AddTool(BankMenuBankPayment.Key)
            BMenuTop.Tools.AddTool(BankMenuNewBank.Key)
            BMenuTop.Tools.AddTool(BankMenuListBankAccounts.Key)      ' added 06/06/2013 amended 13/11/2013
            BMenuTop.Tools.AddTool(BankMenuBankAccountActivity.Key)
            BMenuTop.Tools.AddTool(BankMenuReconcile.Key)
            BMenuTop.Tools.AddTool(BankMenuTransferMoney.Key)
            ' Four groups are formed: receipts and payments, bank accounts, reconciliation, and
            ' transfers.
            BMenuTop.Tools(BankMenuBankReceipt.Key).InstanceProps.IsFirstInGroup = True
            ' With the separators above, the nine items fall into five groups. Receipts and
            ' payments for sales and purchases come first, then bank receipt and payment, then the
            ' three bank-account items, then Reconcile, then Account Transfer.
            BMenuTop.Tools(BankMenuNewBank.Key).InstanceProps.IsFirstInGroup = True
            BMenuTop.Tools(BankMenuReconcile.Key).InstanceProps.IsFirstInGroup = True
            BMenuTop.Tools(BankMenuTransferMoney.Key).InstanceProps.IsFirstInGroup = True

            ' Disables the Bank popup and all nine items when no company is open. Each item is
            ' cast to ButtonTool, so only button tools may be placed in this popup.
            If bDisableItems = True Then
                BMenuTop.SharedProps.Enabled = False
                Dim Tools As Infragistics.Win.UltraWinToolbars.ToolEnumerator = BMenuTop.Tools.GetEnumerator
                Dim tool As Infragistics.Win.UltraWinToolbars.ButtonTool
                Do While Tools.MoveNext
                    tool = Tools.Current
                    tool.SharedProps.Enabled = False
                Loop
            Else
                ' Re-enables the Bank popup and its nine items. The visibility line that follows
                ' is set apart from this Enabled logic.
                BMenuTop.SharedProps.Enabled = True
                Dim Tools As Infragistics.Win.UltraWinToolbars.ToolEnumerator = BMenuTop.Tools.GetEnumerator
                Dim tool As Infragistics.Win.UltraWinToolbars.ButtonTool
                Do While Tools.MoveNext
                    tool = Tools.Current
                    tool.SharedProps.Enabled = True
                Loop
            End If

            ' add menu to bar
            MainMenuBar.Tools.AddTool("BankMenuTool")
            'Bank Menu is visible at all times
            BMenuTop.SharedProps.Visible = True
            '***************************************************************************************************************

            ' define menu structure for menus/submenus in "Nominal" 
            Dim NMenuTop As New Infragistics.Win.UltraWinToolbars.PopupMenuTool("NominalMenuTool")
            ' The Nominal popup is registered under "NominalMenuTool", the key added to the bar
            ' after the enable loop.
            UltraToolbarsManager1.Tools.Add(NMenuTop)

            NMenuTop.SharedProps.Caption = "&Nominal"
            NMenuTop.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            ' The NominalLedger image is shared by the popup and by the List and Create items.
            ' Journal Entries gets its own image.
            NMenuTop.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.NominalLedger)

            NominalMenuListNomAccounts.SharedProps.Caption = "&List Nominal Accounts"
            NominalMenuListNomAccounts.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            NominalMenuListNomAccounts.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.NominalLedger)
            UltraToolbarsManager1.Tools.Add(NominalMenuListNomAccounts)

            NominalMenuNewNomAccounts.SharedProps.Caption = "&Create New Nominal Account"
            NominalMenuNewNomAccounts.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            NominalMenuNewNomAccounts.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.NominalLedger)
            UltraToolbarsManager1.Tools.Add(NominalMenuNewNomAccounts)

            ' The access key is E, from "Journal &Entries".
            NominalMenuEnterNomTrans.SharedProps.Caption = "Journal &Entries"
            NominalMenuEnterNomTrans.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            NominalMenuEnterNomTrans.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.JournalEntry)
            UltraToolbarsManager1.Tools.Add(NominalMenuEnterNomTrans)

            ' Fixed Assets is filled with children further down through its own Tools collection,
            ' so in this menu it acts as a nested popup rather than a plain button.
            NominalMenuFixedAssets.SharedProps.Caption = "&Fixed Assets" 'added 21/04/08 amended 27/08/08
            NominalMenuFixedAssets.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            NominalMenuFixedAssets.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.FixedAssets) ' added 27/08/08
            UltraToolbarsManager1.Tools.Add(NominalMenuFixedAssets)

            ' new popup menu structure for fixed assets sub items - added 27/02/08
            NominalMenuViewFixedAsset.SharedProps.Caption = "&View Fixed Assets"      'added 21/04/08 
            ' The Fixed Assets sub-items are text only and carry no image.
            NominalMenuViewFixedAsset.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(NominalMenuViewFixedAsset)    ' added 27/08/08

            NominalMenuNewFixedAsset.SharedProps.Caption = "&New Fixed Asset"      'added 21/04/08 
            ' New Fixed Asset is text only, like the other Fixed Assets sub-items, and has N as
            ' its access key inside that nested popup.
            NominalMenuNewFixedAsset.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(NominalMenuNewFixedAsset)    ' added 27/08/08

            ' Depreciation uses D as its access key. It is the third child of the Fixed Assets
            ' popup.
            NominalMenuFixedAssetDepreciation.SharedProps.Caption = "Fixed Assets &Depreciation" 'added 27/02/08        added 21/04/08 
            NominalMenuFixedAssetDepreciation.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(NominalMenuFixedAssetDepreciation)    ' added 27/08/08

            ' Partners is another nested popup with an image. It is registered on every call but
            ' placed in the Nominal menu only for partnership companies.
            NominalMenuPartners.SharedProps.Caption = "&Partners" 'added 21/04/08 amended 27/08/08
            NominalMenuPartners.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            NominalMenuPartners.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.Partners) ' added 27/08/08
            UltraToolbarsManager1.Tools.Add(NominalMenuPartners)

            ' View Partners and New Partners are the two children of the Partners popup. Both are
            ' text only.
            NominalMenuViewPartners.SharedProps.Caption = "&View Partners"      'added 21/04/08 
            NominalMenuViewPartners.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(NominalMenuViewPartners)    ' added 27/08/08

            NominalMenuNewPartners.SharedProps.Caption = "&New Partners"      'added 21/04/08 
            NominalMenuNewPartners.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(NominalMenuNewPartners)    ' added 27/08/08

            ' These four are always present, in this order: List, Create, Journal Entries, Fixed
            ' Assets.
            NMenuTop.Tools.AddTool("NominalMenuListNomAccounts")
            NMenuTop.Tools.AddTool("NominalMenuNewNomAccounts")
            NMenuTop.Tools.AddTool("NominalMenuEnterNomTrans")
            NMenuTop.Tools.AddTool("NominalMenuFixedAssets")

            ' With these separators the Nominal popup reads: List and Create, then Journal Entries
            ' alone, then Fixed Assets. For a partnership company Partners follows in a fourth
            ' group of its own.
            NMenuTop.Tools("NominalMenuEnterNomTrans").InstanceProps.IsFirstInGroup = True
            NMenuTop.Tools("NominalMenuFixedAssets").InstanceProps.IsFirstInGroup = True

            ' The Partners popup goes into the Nominal menu only when a company is loaded and it
            ' uses the partnership nominal format. When appFinancials is Nothing, no partner item
            ' is shown.
            If Not appFinancials Is Nothing Then 'code added on 07/09/06
                ' A company whose NominalFormat is anything other than Partnership gets no
                ' Partners item. For example, the popup then has four direct children instead of
                ' five.
                If appFinancials.NominalFormat = BRAROZO.SME.NominalFormat.Partnership Then
                    ' Partners is added after Fixed Assets, so for partnerships it is always the
                    ' last item in the Nominal popup.
                    NMenuTop.Tools.AddTool("NominalMenuPartners")
                    NMenuTop.Tools("NominalMenuPartners").InstanceProps.IsFirstInGroup = True
                End If
            End If

            ' 27/08/08
            If NominalMenuFixedAssets.Tools.Count > 0 Then
                NominalMenuFixedAssets.Tools.Clear()
            End If

            ' These keys must match the keys the Fixed Assets tools were created with, or AddTool
            ' cannot find them.
            NominalMenuFixedAssets.Tools.AddTool("NominalMenuViewFixedAssets")
            NominalMenuFixedAssets.Tools.AddTool("NominalMenuNewFixedAssets")
            NominalMenuFixedAssets.Tools.AddTool("NominalMenuFixedAssetDepreciation")

            ' 27/08/08
            If Not appFinancials Is Nothing Then 'code added on 07/09/06
                ' This is the same partnership test as above. When it fails, NominalMenuPartners
                ' keeps whatever children it had, but it is not added to the Nominal popup built
                ' in this call.
                If appFinancials.NominalFormat = BRAROZO.SME.NominalFormat.Partnership Then
                    ' The Partners children are cleared and re-added only for partnership
                    ' companies, for the same reason as the Fixed Assets popup.
                    If NominalMenuPartners.Tools.Count > 0 Then
                        NominalMenuPartners.Tools.Clear()
                    End If
                    ' For a partnership company the Partners popup always ends up holding exactly
                    ' these two children, in this order.
                    NominalMenuPartners.Tools.AddTool("NominalMenuViewPartners")
                    NominalMenuPartners.Tools.AddTool("NominalMenuNewPartners")
                End If
            End If

            ' The Nominal menu holds popups (Fixed Assets and, for partnerships, Partners) as well
            ' as buttons. Each item is therefore checked by type before it is cast. Only direct
            ' children are touched, so the items inside those popups keep whatever Enabled state
            ' they already had.
            If bDisableItems = True Then
                ' Disabling the Nominal popup also stops it from opening. The nested popups' own
                ' children are left alone, which is why the items inside Fixed Assets and Partners
                ' keep their earlier Enabled state.
                NMenuTop.SharedProps.Enabled = False
                Dim Tools As Infragistics.Win.UltraWinToolbars.ToolEnumerator = NMenuTop.Tools.GetEnumerator
                ' The loop variable is Object so that Current can be either a popup or a button.
                ' The conversion to a concrete type happens only inside the matching branch.
                Dim tool As Object
                Do While Tools.MoveNext
                    tool = Tools.Current
                    ' This matches the exact class name, upper-cased. A class derived from
                    ' PopupMenuTool would have a different name and would fall through to the
                    ' ButtonTool cast.
                    If UCase(tool.GetType.Name) = "POPUPMENUTOOL" Then
                        ' Fixed Assets and, for partnerships, Partners take this branch. Their own
                        ' SharedProps are disabled, so neither nested popup can be opened.
                        Dim pmtool As Infragistics.Win.UltraWinToolbars.PopupMenuTool = tool
                        pmtool.SharedProps.Enabled = False
                    Else
                        ' List, Create and Journal Entries take this branch. Any item that is
                        ' neither a PopupMenuTool by name nor a ButtonTool would fail this
                        ' conversion at run time.
                        Dim btool As Infragistics.Win.UltraWinToolbars.ButtonTool = tool
                        btool.SharedProps.Enabled = False
                    End If
                Loop
            Else
                ' Re-enables the Nominal popup and its direct children when a company is open. The
                ' nested popups become usable again this way.
                NMenuTop.SharedProps.Enabled = True
                Dim Tools As Infragistics.Win.UltraWinToolbars.ToolEnumerator = NMenuTop.Tools.GetEnumerator
                Dim tool As Object
                Do While Tools.MoveNext
                    tool = Tools.Current
                    If UCase(tool.GetType.Name) = "POPUPMENUTOOL" Then
                        Dim pmtool As Infragistics.Win.UltraWinToolbars.PopupMenuTool = tool
                        pmtool.SharedProps.Enabled = True
                    Else
                        Dim btool As Infragistics.Win.UltraWinToolbars.ButtonTool = tool
                        btool.SharedProps.Enabled = True
                    End If
                Loop
            End If

            ' add menu to bar
            MainMenuBar.Tools.AddTool("NominalMenuTool")
            '***************************************************************************************************************

            ' define menu structure for menus/submenus in "Period" 
            Dim PMenuTop As New Infragistics.Win.UltraWinToolbars.PopupMenuTool("PeriodMenuTool")
            ' The Period popup is registered under "PeriodMenuTool". That key is added to the bar
            ' before this section's enable loop.
            UltraToolbarsManager1.Tools.Add(PMenuTop)

            PMenuTop.SharedProps.Caption = "&Period"
            PMenuTop.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            ' The Period popup reuses the NominalLedger image of the Nominal popup.
            PMenuTop.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.NominalLedger)

            ' Period End uses the PeriodEnd image. The VAT menu's VAT Period End item reuses it
            ' too.
            PeriodMenuPeriodEnd.SharedProps.Caption = "Period &End"
            PeriodMenuPeriodEnd.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            PeriodMenuPeriodEnd.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.PeriodEnd)
            UltraToolbarsManager1.Tools.Add(PeriodMenuPeriodEnd)

            ' Year End uses the YearEnd image. The VAT menu's VAT Statistics item reuses it too.
            PeriodMenuYearEnd.SharedProps.Caption = "&Year End"
            PeriodMenuYearEnd.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            PeriodMenuYearEnd.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.YearEnd)
            UltraToolbarsManager1.Tools.Add(PeriodMenuYearEnd)

            ' The Period popup is added to the bar before its enable loop runs. Because the loop
            ' sets shared properties, the order does not change the result.
            PMenuTop.Tools.AddTool("PeriodMenuPeriodEnd")
            ' Only these two items are placed, with no separator. Period End is first and Year End
            ' second.
            PMenuTop.Tools.AddTool("PeriodMenuYearEnd")

            ' add menu to bar
            MainMenuBar.Tools.AddTool("PeriodMenuTool")

            ' Both Period items, and the popup, follow bDisableItems. Each item is cast to
            ' ButtonTool.
            If bDisableItems = True Then
                PMenuTop.SharedProps.Enabled = False
                Dim Tools As Infragistics.Win.UltraWinToolbars.ToolEnumerator = PMenuTop.Tools.GetEnumerator
                ' As in the other ButtonTool loops, a non-button item placed in this popup would
                ' fail the implicit conversion at run time.
                Dim tool As Infragistics.Win.UltraWinToolbars.ButtonTool
                Do While Tools.MoveNext
                    tool = Tools.Current
                    tool.SharedProps.Enabled = False
                Loop
            Else
                PMenuTop.SharedProps.Enabled = True
                Dim Tools As Infragistics.Win.UltraWinToolbars.ToolEnumerator = PMenuTop.Tools.GetEnumerator
                Dim tool As Infragistics.Win.UltraWinToolbars.ButtonTool
                Do While Tools.MoveNext
                    tool = Tools.Current
                    tool.SharedProps.Enabled = True
                Loop
            End If

            '***************************************************************************************************************
            ' added code below 10-03-2008

            ' define menu structure for menus/submenus in "VAT" 
            Dim VMenuTop As New Infragistics.Win.UltraWinToolbars.PopupMenuTool("VATMenuTool")
            ' The VAT popup is registered under "VATMenuTool", the key added to the bar below.
            UltraToolbarsManager1.Tools.Add(VMenuTop)

            VMenuTop.SharedProps.Caption = "&VAT"
            VMenuTop.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            ' The VAT popup's small image is Vat16x16. The VAT entry of the reporting tools,
            ' registered just below, uses the larger Vat image.
            VMenuTop.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.Vat16x16)

            ' VAT Period End shares the PeriodEnd image with the Period menu's Period End item.
            VATMenuVATPeriodEnd.SharedProps.Caption = "&VAT Period End"
            VATMenuVATPeriodEnd.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            VATMenuVATPeriodEnd.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.PeriodEnd)
            UltraToolbarsManager1.Tools.Add(VATMenuVATPeriodEnd)

            VATMenuVATStats.SharedProps.Caption = "VAT &Statistics"
            VATMenuVATStats.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            ' VAT Statistics shares the YearEnd image with the Period menu's Year End item.
            VATMenuVATStats.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.YearEnd)
            UltraToolbarsManager1.Tools.Add(VATMenuVATStats)

            ' removed from above and placed here 02/01/08
            ReportingMenuVat.SharedProps.Caption = "&VAT"
            ' ReportingMenuVat is registered here, and its children are emptied just after. The
            ' VAT report tools are then placed straight into the VAT popup below, not into it.
            ReportingMenuVat.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            ReportingMenuVat.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.Vat)
            UltraToolbarsManager1.Tools.Add(ReportingMenuVat)

            ' The access keys here are the digits 0 and 1, which tell the VAT 100 and VAT 101
            ' reports apart in the popup.
            ReportingMenuVAT100.SharedProps.Caption = "VAT 10&0 Report"     'added 02/01/08
            ReportingMenuVAT100.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(ReportingMenuVAT100)   'added 02/01/08

            ReportingMenuVAT101.SharedProps.Caption = "VAT 10&1 Report"     'added 02/01/08
            ReportingMenuVAT101.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(ReportingMenuVAT101)   'added 02/01/08

            ReportingMenuVATDetailed.SharedProps.Caption = "&Detailed VAT Report"      'added 02/01/08
            ReportingMenuVATDetailed.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(ReportingMenuVATDetailed)   'added 02/01/08

            ReportingMenuVATStatistics.SharedProps.Caption = "VAT &Statistics Report"        'added 02/01/08
            ReportingMenuVATStatistics.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(ReportingMenuVATStatistics)   'added 02/01/08

            ' add above code 02/01/08
            If ReportingMenuVat.Tools.Count > 0 Then
                ' This empties ReportingMenuVat's children so that they do not build up across
                ' repeated calls.
                ReportingMenuVat.Tools.Clear()
            End If

            ' add subitems
            VMenuTop.Tools.AddTool("VATMenuVATStats")
            ' The report tools named for reporting are placed directly in the VAT popup, after VAT
            ' Statistics. Their registration above has to happen before these AddTool calls can
            ' find them by key.
            VMenuTop.Tools.AddTool("ReportingMenuVAT100")     'added 02/01/08
            VMenuTop.Tools.AddTool("ReportingMenuVAT101")     'added 02/01/08
            VMenuTop.Tools.AddTool("ReportingMenuVATDetailed")    'added 02/01/08
            VMenuTop.Tools.AddTool("ReportingMenuVATStatistics")    'added 02/01/08
            ' VAT Period End is added last and has no separator. The VAT popup therefore shows six
            ' items in one group: statistics, four reports, then period end.
            VMenuTop.Tools.AddTool("VATMenuVATPeriodEnd")

            ' Menus appear on the bar from left to right in the order they are added to
            ' MainMenuBar. Help is added last, so it sits at the right end.
            MainMenuBar.Tools.AddTool("VATMenuTool")

            ' Disables the VAT popup and each item in it when no company is open, with the same
            ' ButtonTool cast as the other menus.
            If bDisableItems = True Then
                VMenuTop.SharedProps.Enabled = False
                Dim Tools As Infragistics.Win.UltraWinToolbars.ToolEnumerator = VMenuTop.Tools.GetEnumerator
                ' As in the other ButtonTool loops, a non-button item in the VAT popup would fail
                ' the conversion at run time.
                Dim tool As Infragistics.Win.UltraWinToolbars.ButtonTool
                Do While Tools.MoveNext
                    tool = Tools.Current
                    tool.SharedProps.Enabled = False
                Loop
            Else
                VMenuTop.SharedProps.Enabled = True
                Dim Tools As Infragistics.Win.UltraWinToolbars.ToolEnumerator = VMenuTop.Tools.GetEnumerator
                Dim tool As Infragistics.Win.UltraWinToolbars.ButtonTool
                Do While Tools.MoveNext
                    tool = Tools.Current
                    tool.SharedProps.Enabled = True
                Loop
            End If

            '***************************************************************************************************************
            ' define menu structure for menus/submenus in "Reporting" 
            Dim RMenuTop As New Infragistics.Win.UltraWinToolbars.PopupMenuTool("ReportingMenuTool")
            ' The Reporting popup is registered under "ReportingMenuTool". That key is added to
            ' the bar after the enable loop.
            UltraToolbarsManager1.Tools.Add(RMenuTop)

            RMenuTop.SharedProps.Caption = "&Reporting"
            RMenuTop.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            ' The Reporting popup uses the Mag image.
            RMenuTop.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.Mag)

            ' Sales is a nested popup whose children are rebuilt later in this section. It is
            ' given an image and the in-menu display style.
            ReportingMenuSales.SharedProps.Caption = "&Sales"
            ReportingMenuSales.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            ReportingMenuSales.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.Sales)
            UltraToolbarsManager1.Tools.Add(ReportingMenuSales)


            ' Statements is the first child of the Sales popup. Its access key is S.
            ReportingMenuStatement.SharedProps.Caption = "Print &Statements" 'amended 30/10/2
            ReportingMenuStatement.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(ReportingMenuStatement)

            ' The daybook captions have no ampersand, so these items have no access key.
            ReportingMenuSalesDayBook.SharedProps.Caption = "Sales Daybook"      'added 31/01/07
            ReportingMenuSalesDayBook.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(ReportingMenuSalesDayBook)    'added 31/01/07
            ReportingMenuPurchaseDayBook.SharedProps.Caption = "Purchase Daybook"      'added 31/01/07
            ReportingMenuPurchaseDayBook.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(ReportingMenuPurchaseDayBook)     'added 31/01/07
            ReportingMenuReceiptsDayBook.SharedProps.Caption = "Receipts Daybook"      'added 06/06/2013
            ReportingMenuReceiptsDayBook.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(ReportingMenuReceiptsDayBook)     'added 06/06/2013
            ReportingMenuPaymentsDayBook.SharedProps.Caption = "Payments Daybook"      'added 06/06/2013
            ReportingMenuPaymentsDayBook.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(ReportingMenuPaymentsDayBook)     'added 06/06/2013

            ' The ledger, aged-balance, turnover, list and history items are all text only. Only
            ' the four nested popups and Audit carry images.
            ReportingMenuCustLedgers.SharedProps.Caption = "Customer &Ledger"
            ReportingMenuCustLedgers.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(ReportingMenuCustLedgers)  ' added 25/07/05

            ReportingMenuAgedDebtors.SharedProps.Caption = "&Aged Debtors"
            ReportingMenuAgedDebtors.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(ReportingMenuAgedDebtors)

            ReportingMenuSalesTurnover.SharedProps.Caption = "Sales &Turnover"
            ReportingMenuSalesTurnover.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(ReportingMenuSalesTurnover)

            ' Customer List uses C as its access key. Customer List Detailed, registered next, has
            ' the same caption prefix and access key.
            ReportingMenuCustList.SharedProps.Caption = "&Customer List"   ' added 31/01/07
            ReportingMenuCustList.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(ReportingMenuCustList)    ' added 31/01/07

            ReportingMenuCustListDetailed.SharedProps.Caption = "&Customer List Detailed"
            ReportingMenuCustListDetailed.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(ReportingMenuCustListDetailed)

            ReportingMenuCustHistory.SharedProps.Caption = "Customer &History"
            ReportingMenuCustHistory.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(ReportingMenuCustHistory)

            ' Purchase is a nested popup whose children are rebuilt below, in the same way as
            ' Sales.
            ReportingMenuPurchase.SharedProps.Caption = "&Purchase"
            ReportingMenuPurchase.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            ReportingMenuPurchase.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.Purchases)
            UltraToolbarsManager1.Tools.Add(ReportingMenuPurchase)

            ReportingMenuRemittance.SharedProps.Caption = "Print &Remittances"
            ReportingMenuRemittance.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(ReportingMenuRemittance)

            ReportingMenuSuppLedgers.SharedProps.Caption = "Supplier &Ledger"  ' added 21/10/05
            ReportingMenuSuppLedgers.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(ReportingMenuSuppLedgers)

            ReportingMenuAgedCreditors.SharedProps.Caption = "&Aged Creditors"
            ReportingMenuAgedCreditors.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(ReportingMenuAgedCreditors)

            ReportingMenuPurchaseTurnover.SharedProps.Caption = "Purchase &Turnover"
            ReportingMenuPurchaseTurnover.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(ReportingMenuPurchaseTurnover)

            ReportingMenuSuppList.SharedProps.Caption = "&Supplier List"
            ReportingMenuSuppList.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(ReportingMenuSuppList)

            ReportingMenuSuppListDetailed.SharedProps.Caption = "&Supplier List Detailed"
            ReportingMenuSuppListDetailed.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(ReportingMenuSuppListDetailed)

            ReportingMenuSuppHistory.SharedProps.Caption = "Supplier &History"
            ReportingMenuSuppHistory.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(ReportingMenuSuppHistory)

            ' Nominal is the third nested reporting popup. Its children come from the
            ' ReportingMenuNominal tools registered next.
            ReportingMenuNominal.SharedProps.Caption = "&Nominal"
            ReportingMenuNominal.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            ReportingMenuNominal.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.Nominal)
            UltraToolbarsManager1.Tools.Add(ReportingMenuNominal)

            ReportingMenuNominalLedgers.SharedProps.Caption = "&Print Ledgers"
            ReportingMenuNominalLedgers.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(ReportingMenuNominalLedgers)

            ReportingMenuNominalCodesList.SharedProps.Caption = "&Nominal Codes List"
            ReportingMenuNominalCodesList.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(ReportingMenuNominalCodesList)  'added 31/12/06

            ReportingMenuNominalTrialBalance.SharedProps.Caption = "&Trial Balance"
            ReportingMenuNominalTrialBalance.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(ReportingMenuNominalTrialBalance)

            ReportingMenuNominalControlAccBalance.SharedProps.Caption = "&Control Account Balance" 'added 15/02/2010
            ReportingMenuNominalControlAccBalance.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(ReportingMenuNominalControlAccBalance)

            ' Quick Figures uses Q as its access key within the Nominal reporting popup.
            ReportingMenuNominalQuickFigures.SharedProps.Caption = "&Quick Figures"        ' added 18/07/05
            ReportingMenuNominalQuickFigures.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(ReportingMenuNominalQuickFigures)

            ReportingMenuNominalFixedAssets.SharedProps.Caption = "&Fixed Assets"        ' added 23/04/08
            ReportingMenuNominalFixedAssets.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(ReportingMenuNominalFixedAssets)

            ' The access key is k, which sets Stock apart from Sales's S in the Reporting popup.
            ReportingMenuStock.SharedProps.Caption = "Stoc&k"
            ReportingMenuStock.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            ReportingMenuStock.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.StockReports)
            UltraToolbarsManager1.Tools.Add(ReportingMenuStock)

            ReportingMenuStockList.SharedProps.Caption = "Stock Code &List"     'changed 19/12/05
            ReportingMenuStockList.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(ReportingMenuStockList)

            ReportingMenuStockValuation.SharedProps.Caption = "Stock &Valuation"
            ReportingMenuStockValuation.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(ReportingMenuStockValuation)

            ReportingMenuStockTurnover.SharedProps.Caption = "Stock &Turnover"
            ReportingMenuStockTurnover.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(ReportingMenuStockTurnover)

            ReportingMenuStockReOrderList.SharedProps.Caption = "Stock &Reorder List"
            ReportingMenuStockReOrderList.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(ReportingMenuStockReOrderList)

            ReportingMenuStockPriceList.SharedProps.Caption = "Stock &Price List"
            ReportingMenuStockPriceList.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(ReportingMenuStockPriceList)

            ReportingMenuStockCodeTables.SharedProps.Caption = "Stock &Code Tables"
            ReportingMenuStockCodeTables.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(ReportingMenuStockCodeTables)   ' added 19/02/07

            ReportingMenuStockAudit.SharedProps.Caption = "Stock &Audit Trails"
            ReportingMenuStockAudit.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            UltraToolbarsManager1.Tools.Add(ReportingMenuStockAudit)

            ' Audit is the last direct item of the Reporting popup and carries the Audit image.
            ReportingMenuAudit.SharedProps.Caption = "&Audit"
            ReportingMenuAudit.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            ReportingMenuAudit.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.Audit)
            UltraToolbarsManager1.Tools.Add(ReportingMenuAudit)

            ' The direct order is Sales, Purchase, Nominal, Stock, Audit, with no separators
            ' between them.
            RMenuTop.Tools.AddTool("ReportingMenuSales")

            RMenuTop.Tools.AddTool("ReportingMenuPurchase")
            RMenuTop.Tools.AddTool("ReportingMenuNominal")
            RMenuTop.Tools.AddTool("ReportingMenuStock")

            RMenuTop.Tools.AddTool("ReportingMenuAudit")

            ' add code below 26/08/08
            If ReportingMenuSales.Tools.Count > 0 Then
                ' The Sales reporting popup is a field that keeps its children between calls, so
                ' it is emptied before its children are added again.
                ReportingMenuSales.Tools.Clear()
            End If

            ' Sales reports appear in the order they are added here, with Statements first and the
            ' Sales Daybook last.
            ReportingMenuSales.Tools.AddTool("ReportingMenuStatement")
            ' These calls give the Sales popup seven children: Statements, Customer Ledger, Aged
            ' Debtors, Sales Turnover, Customer List, Customer History, and Sales Daybook.
            ReportingMenuSales.Tools.AddTool("ReportingMenuCustLedgers")
            ReportingMenuSales.Tools.AddTool("ReportingMenuAgedDebtors")
            ReportingMenuSales.Tools.AddTool("ReportingMenuSalesTurnover")
            ReportingMenuSales.Tools.AddTool("ReportingMenuCustList")
            ReportingMenuSales.Tools.AddTool("ReportingMenuCustHistory")
            ReportingMenuSales.Tools.AddTool("ReportingMenuSalesDayBook")

            If ReportingMenuPurchase.Tools.Count > 0 Then
                ReportingMenuPurchase.Tools.Clear()
            End If

            ' Purchase reports follow the same layout as Sales: Remittances first and the Purchase
            ' Daybook last.
            ReportingMenuPurchase.Tools.AddTool("ReportingMenuRemittance")
            ReportingMenuPurchase.Tools.AddTool("ReportingMenuSuppLedgers")
            ReportingMenuPurchase.Tools.AddTool("ReportingMenuAgedCreditors")
            ReportingMenuPurchase.Tools.AddTool("ReportingMenuPurchaseTurnover")
            ReportingMenuPurchase.Tools.AddTool("ReportingMenuSuppList")
            ReportingMenuPurchase.Tools.AddTool("ReportingMenuSuppHistory")
            ReportingMenuPurchase.Tools.AddTool("ReportingMenuPurchaseDayBook")

            If ReportingMenuNominal.Tools.Count > 0 Then
                ReportingMenuNominal.Tools.Clear()
            End If

            ' The Nominal reporting popup gets six children, with Print Ledgers first and Fixed
            ' Assets last.
            ReportingMenuNominal.Tools.AddTool("ReportingMenuNominalLedgers")
            ReportingMenuNominal.Tools.AddTool("ReportingMenuNominalCodesList")
            ReportingMenuNominal.Tools.AddTool("ReportingMenuNominalTrialBalance")
            ReportingMenuNominal.Tools.AddTool("ReportingMenuNominalControlAccBalance")
            ReportingMenuNominal.Tools.AddTool("ReportingMenuNominalQuickFigures")
            ReportingMenuNominal.Tools.AddTool("ReportingMenuNominalFixedAssets")

            If ReportingMenuStock.Tools.Count > 0 Then
                ReportingMenuStock.Tools.Clear()
            End If

            ' The Stock reporting popup gets seven children, from Stock Code List down to Stock
            ' Audit Trails.
            ReportingMenuStock.Tools.AddTool("ReportingMenuStockList")
            ReportingMenuStock.Tools.AddTool("ReportingMenuStockValuation")
            ReportingMenuStock.Tools.AddTool("ReportingMenuStockTurnover")
            ReportingMenuStock.Tools.AddTool("ReportingMenuStockReOrderList")
            ReportingMenuStock.Tools.AddTool("ReportingMenuStockPriceList")
            ReportingMenuStock.Tools.AddTool("ReportingMenuStockCodeTables")
            ReportingMenuStock.Tools.AddTool("ReportingMenuStockAudit")

            ' new code ends here 26/08/08

            If bDisableItems = True Then
                ' Only the Reporting popup and its five direct items are switched. The report
                ' tools inside Sales, Purchase, Nominal and Stock are never enabled or disabled
                ' here and can be reached only through those parent popups.
                RMenuTop.SharedProps.Enabled = False
                Dim Tools As Infragistics.Win.UltraWinToolbars.ToolEnumerator = RMenuTop.Tools.GetEnumerator
                ' The loop variable is Object so the four popups and Audit can all be read. The
                ' type test then picks the matching cast.
                Dim tool As Object
                Do While Tools.MoveNext
                    tool = Tools.Current
                    If UCase(tool.GetType.Name) = "POPUPMENUTOOL" Then
                        Dim pmtool As Infragistics.Win.UltraWinToolbars.PopupMenuTool = tool
                        pmtool.SharedProps.Enabled = False
                    Else
                        Dim btool As Infragistics.Win.UltraWinToolbars.ButtonTool = tool
                        btool.SharedProps.Enabled = False
                    End If
                Loop
            Else
                ' Re-enables the Reporting popup and its direct items when a company is open. The
                ' nested report tools keep their previous Enabled state.
                RMenuTop.SharedProps.Enabled = True
                Dim Tools As Infragistics.Win.UltraWinToolbars.ToolEnumerator = RMenuTop.Tools.GetEnumerator
                Dim tool As Object
                Do While Tools.MoveNext
                    tool = Tools.Current
                    If UCase(tool.GetType.Name) = "POPUPMENUTOOL" Then
                        Dim pmtool As Infragistics.Win.UltraWinToolbars.PopupMenuTool = tool
                        pmtool.SharedProps.Enabled = True
                    Else
                        Dim btool As Infragistics.Win.UltraWinToolbars.ButtonTool = tool
                        btool.SharedProps.Enabled = True
                    End If
                Loop
            End If

            ' add menu to bar
            MainMenuBar.Tools.AddTool("ReportingMenuTool")
            '***************************************************************************************************************

            ' define menu structure for menus/submenus in "Windows" 
            Dim WMenuTop As New Infragistics.Win.UltraWinToolbars.PopupMenuTool("WindowsMenuTool")
            ' The Windows popup is registered under "WindowsMenuTool" on every call.
            UltraToolbarsManager1.Tools.Add(WMenuTop)

            ' remove the button tool if it already exists 05/05/2010
            If UltraToolbarsManager1.Tools.Contains(oWindowsList) Then
                ' oWindowsList is a field tool. Removing it from the manager's collection before
                ' the Add below lets it be registered again on every call without being added a
                ' second time.
                UltraToolbarsManager1.Tools.Remove(oWindowsList)
            End If
            If WMenuTop.Tools.Contains(oWindowsList) = True Then
                WMenuTop.Tools.Remove(oWindowsList)
            End If

            WMenuTop.SharedProps.Caption = "&Windows"
            WMenuTop.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways

            ' The window list is shown with image and text inside the popup.
            oWindowsList.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            UltraToolbarsManager1.Tools.Add(oWindowsList)

            ' add menu to bar
            WMenuTop.Tools.AddTool("WindowsList")
            ' The key "WindowsList" must be the key oWindowsList carries, or AddTool cannot find
            ' the tool just registered.
            MainMenuBar.Tools.AddTool("WindowsMenuTool")

            If oWindowsList Is Nothing = False Then
                ' Fills the Windows popup with the windows open at the moment the menu is built.
                oWindowsList.RefreshWindowList()
            End If


            '*******************************************************************************************************************
            ' define Menu Structure For Menus/Submenus In "Tools" 
            Dim ToMenuTop As New Infragistics.Win.UltraWinToolbars.PopupMenuTool("ToolsMenuTool")
            ' A new Tools popup instance is made on every call, and this handler is attached to
            ' that instance. It runs each time the Tools menu is about to drop down.
            AddHandler ToMenuTop.BeforeToolDropdown, AddressOf ToolsMenuTool_BeforeToolDropdown           'added 21/03/07

            ' The Tools popup is registered under "ToolsMenuTool" after its dropdown handler is
            ' attached. That key is added to the bar once all its items are placed.
            UltraToolbarsManager1.Tools.Add(ToMenuTop)
            ' The Tools popup caption uses T as its access key. The popup carries no image.
            ToMenuTop.SharedProps.Caption = "&Tools"
            ToMenuTop.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways

            ToolsMenuUndockDock.SharedProps.Caption = "&Undock Windows"          'amended 06/08/09
            ToolsMenuUndockDock.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus

            ' Options is configured and registered on every call, but it is placed in the popup
            ' only when a company is open.
            ToolsMenuOptions.SharedProps.Caption = "&Options"
            ToolsMenuOptions.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            UltraToolbarsManager1.Tools.Add(ToolsMenuOptions)

            ' The caption set here is the exact string the disabling loop compares against to keep
            ' this item enabled.
            ToolsMenuEnterLic.SharedProps.Caption = "Enter &Licence"   'added 07/06/07
            ToolsMenuEnterLic.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            UltraToolbarsManager1.Tools.Add(ToolsMenuEnterLic)            'added 07/06/07

            ToolsMenuIntegration.SharedProps.Caption = "&Export to BRAROZO Accounts Production"
            ToolsMenuIntegration.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            ' The export and import integration items each get an image. The two import items
            ' share the same import image.
            ToolsMenuIntegration.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.BRAROZOAccts)
            UltraToolbarsManager1.Tools.Add(ToolsMenuIntegration)

            ToolsMenuTAFIntegration.SharedProps.Caption = "&Import From BRAROZO Time && Fees"
            ToolsMenuTAFIntegration.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            ToolsMenuTAFIntegration.SharedProps. _
                AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.BRAROZOImport)
            UltraToolbarsManager1.Tools.Add(ToolsMenuTAFIntegration)

            ' added 19/02/09 - create new menu option to import PAYE Master data
            ToolsMenuPMWIntegration.SharedProps.Caption = "Import From BRAROZO &PAYE-Master"
            ' The loop at the end of the Tools section sets Enabled from bDisableItems, so this
            ' value only holds until that loop runs.
            ToolsMenuPMWIntegration.SharedProps.Enabled = True ' amended 26/07/11 to allow payslip export from paye-master
            ' PAYE-Master import uses P as its access key and shares its image with the other
            ' import item.
            ToolsMenuPMWIntegration.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            ToolsMenuPMWIntegration.SharedProps. _
                AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.BRAROZOImport)
            UltraToolbarsManager1.Tools.Add(ToolsMenuPMWIntegration)

            ToolsMenuContactSearch.SharedProps.Caption = "&Search Contacts"
            ToolsMenuContactSearch.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            ' Contact search is text with S as its access key. No image is assigned.
            UltraToolbarsManager1.Tools.Add(ToolsMenuContactSearch)      'amended 30/08/07 main menu bar only

            ToolsMenuEnterOpeningBal.SharedProps.Caption = "Enter Opening &Balances"    'added 30/01/07
            ToolsMenuEnterOpeningBal.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus

            ' This value is also replaced by the Tools enable loop below.
            ToolsMenuEnterOpeningBal.SharedProps.Enabled = False '31/05/11

            ' Opening Balances is registered with Enabled False. The Tools loop overwrites this:
            ' it is enabled whenever a company is open.
            UltraToolbarsManager1.Tools.Add(ToolsMenuEnterOpeningBal)     'added 30/01/07

            ' This separator flag is set on the root tool's instance properties. The instance in
            ' the Tools popup has the same flag set again after AddTool below.
            ToolsMenuEraseTransactions.InstanceProps.IsFirstInGroup = True
            ToolsMenuEraseTransactions.SharedProps.Caption = "&Erase Database Transactions"
            ToolsMenuEraseTransactions.SharedProps. _
                DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            UltraToolbarsManager1.Tools.Add(ToolsMenuEraseTransactions)

            ' Client Synchronisation Export starts a new group. The flag is set once more on the
            ' popup instance below.
            ToolsMenuClientSyncExport.InstanceProps.IsFirstInGroup = True
            ToolsMenuClientSyncExport.SharedProps.Caption = "Client S&ynchronisation: Export"
            ToolsMenuClientSyncExport.SharedProps. _
                DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            UltraToolbarsManager1.Tools.Add(ToolsMenuClientSyncExport)

            ToolsMenuClientSyncImport.SharedProps.Caption = "Client Synchronisation: &Import"
            ToolsMenuClientSyncImport.SharedProps. _
                DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            UltraToolbarsManager1.Tools.Add(ToolsMenuClientSyncImport)

            ToolsMenuClientSyncView.SharedProps.Caption = "Client Synchronisation: &View Transactions"
            ToolsMenuClientSyncView.SharedProps. _
                DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            ' Client Synchronisation View is placed in the Tools menu but hidden.
            ToolsMenuClientSyncView.SharedProps.Visible = False
            ' Client Synchronisation View is registered after being hidden. It is still added to
            ' the popup, so the enable loop visits it.
            UltraToolbarsManager1.Tools.Add(ToolsMenuClientSyncView)

            '*******************************************************************************************************************
            ' add menu to bar

            If bDisableItems = True Then
                ' Exactly one of Enter Licence or Options goes in first. With no company the popup
                ' offers licence entry, and with a company open it offers Options instead.
                ToMenuTop.Tools.AddTool("ToolsMenuEnterLic") 'added 07/06/07
            Else
                ToMenuTop.Tools.AddTool("ToolsMenuOptions")
            End If

            ToMenuTop.Tools.AddTool("ToolsMenuIntegration")
            ToMenuTop.Tools.AddTool("ToolsMenuTAFIntegration")
            ' From here the ten-item popup always continues with the two integration items,
            ' PAYE-Master import, contact search, Opening Balances, Erase Transactions, and the
            ' three synchronisation items.
            ToMenuTop.Tools.AddTool(ToolsMenuPMWIntegration.Key)
            ToMenuTop.Tools.AddTool("ToolsMenuContactSearch")
            ToMenuTop.Tools.AddTool(ToolsMenuEnterOpeningBal.Key)     'added 30/01/07
            ToMenuTop.Tools.AddTool("ToolsMenuEraseTransactions")
            ' The separator here puts Erase Database Transactions in a group of its own, between
            ' the import and setup items and the synchronisation items.
            ToMenuTop.Tools("ToolsMenuEraseTransactions").InstanceProps.IsFirstInGroup = True
            ToMenuTop.Tools.AddTool(ToolsMenuClientSyncExport.Key)
            ' A separator starts the Client Synchronisation group.
            ToMenuTop.Tools(ToolsMenuClientSyncExport.Key).InstanceProps.IsFirstInGroup = True 'amended 02/04/07
            ToMenuTop.Tools.AddTool(ToolsMenuClientSyncImport.Key)
            ToMenuTop.Tools.AddTool(ToolsMenuClientSyncView.Key)
            ' The Tools popup is placed on the bar before its enable loop runs. Because the loop
            ' sets shared properties, the result is the same either way.
            MainMenuBar.Tools.AddTool("ToolsMenuTool")

            ' The Tools popup itself is never disabled, unlike Customer, Supplier, Stock, Bank,
            ' Nominal, Period and Reporting. This keeps Enter Licence reachable when no company is
            ' open. The loop sets Enabled on every item in this popup, which replaces the Enabled
            ' values set on those items above.
            If bDisableItems = True Then
                ' Each item is assigned to a ButtonTool. Every tool added to the Tools popup must
                ' therefore be a ButtonTool, or the assignment fails at run time.
                Dim Tools As Infragistics.Win.UltraWinToolbars.ToolEnumerator = ToMenuTop.Tools.GetEnumerator
                ' Each of the ten items in the Tools popup passes through this ButtonTool
                ' conversion, so every one of them must be a button tool.
                Dim tool As Infragistics.Win.UltraWinToolbars.ButtonTool
                Do While Tools.MoveNext
                    tool = Tools.Current
                    ' Enter Licence is recognised by its caption text, so this string must match
                    ' the caption set above exactly, including the ampersand. If the two differ,
                    ' licence entry is disabled along with everything else while no company is
                    ' open, and the Tools popup has no other item that stays enabled.
                    If tool.SharedProps.Caption = "Enter &Licence" Then 'added 07/06/07
                        ' do nothing
                    Else
                        ' For example, with no company open, nine of the ten items are disabled
                        ' here and only Enter Licence stays enabled. The hidden View item is
                        ' disabled too.
                        tool.SharedProps.Enabled = False
                    End If
                Loop
            Else
                ' With a company open, all ten items are enabled, including Opening Balances,
                ' which was set to False above, and the hidden View item.
                Dim Tools As Infragistics.Win.UltraWinToolbars.ToolEnumerator = ToMenuTop.Tools.GetEnumerator
                Dim tool As Infragistics.Win.UltraWinToolbars.ButtonTool
                Do While Tools.MoveNext
                    tool = Tools.Current
                    tool.SharedProps.Enabled = True
                Loop
            End If

            '*******************************************************************************************************************
            ' define menu structure for menus/submenus in "Help" 
            Dim HMenuTop As New Infragistics.Win.UltraWinToolbars.PopupMenuTool("HelpMenuTool")
            ' The Help popup is registered under "HelpMenuTool" and is never switched by
            ' bDisableItems, so Help stays usable with or without a company.
            UltraToolbarsManager1.Tools.Add(HMenuTop)

            HMenuTop.SharedProps.Caption = "&Help"
            HMenuTop.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
            ' The popup and the Contents and Search items share the Help image. About uses its own
            ' image.
            HMenuTop.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.Help)

            HelpMenuContents.SharedProps.Caption = "&Contents"
            HelpMenuContents.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            HelpMenuContents.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.Help)
            UltraToolbarsManager1.Tools.Add(HelpMenuContents)

            HelpMenuSearch.SharedProps.Caption = "&Search"
            HelpMenuSearch.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            HelpMenuSearch.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.Help)
            UltraToolbarsManager1.Tools.Add(HelpMenuSearch)

            HelpMenuAbout.SharedProps.Caption = "&About"
            HelpMenuAbout.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnlyInMenus
            ' About gets a separate image, which marks it apart from the two help-content items.
            HelpMenuAbout.SharedProps.AppearancesSmall.Appearance.Image = Tools.Images.Image(Tools.ImageName.BRAROZOQuestionMark)
            UltraToolbarsManager1.Tools.Add(HelpMenuAbout)

            ' The popup order is Contents, Search, About, with About in its own group after the
            ' separator.
            HMenuTop.Tools.AddTool("HelpMenuContents")
            HMenuTop.Tools.AddTool("HelpMenuSearch")
            HMenuTop.Tools.AddTool("HelpMenuAbout")
            ' A separator sets About apart from Contents and Search. The Help popup is never
            ' disabled.
            HMenuTop.Tools(HelpMenuAbout.Key).InstanceProps.IsFirstInGroup = True

            ' Help is the twelfth and final popup placed on the bar in this method.
            MainMenuBar.Tools.AddTool("HelpMenuTool")

        End If
    End Function

#End Region

End Class
