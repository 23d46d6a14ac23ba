' Declares the state of the main application window: the toolbar, explorer bar, tabbed MDI, status
' bar, splitter, panel and dialog controls it hosts, and the list views it keeps for contacts,
' stock and the nominal ledger. It also holds flags and settings that track central file location
' changes, single-instance startup, docking, and the current navigation group and category. No
' methods are defined; the fields only hold references and values.
Imports BRAROZO.SME.UI.Win.ExtendedControlsVB
Imports BRAROZO.SME.UI.Win
Imports BRAROZO.SME.Licensing
Imports Infragistics.Win.UltraWinExplorerBar
Imports BRAROZO.SME.Ledger.UI.Win
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.CustomExceptions
Imports System.Web.Services
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.Torlator.AutoUpdate

Partial Public Class FinApp
    Inherits System.Windows.Forms.Form

#Region "Variable Declarations"


    ''' <summary>
    ''' Friend WithEvents lets event handlers attach to these controls through Handles clauses and
    ''' makes the controls reachable from other code in the same assembly. Assigning a new object to
    ''' one of these fields moves those handlers to the new object.
    ''' </summary>
    Friend WithEvents fldBrowse As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents UltraStatusBar1 As Infragistics.Win.UltraWinStatusBar.UltraStatusBar
    Friend WithEvents UltraTabbedMdiManager1 As Infragistics.Win.UltraWinTabbedMdi.UltraTabbedMdiManager
    Friend WithEvents _FinApp_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _FinApp_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _FinApp_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents UltraToolbarsManager1 As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Friend WithEvents _FinApp_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents UltraExplorerBar1 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
    Friend WithEvents ilGenImageList As System.Windows.Forms.ImageList
    Friend WithEvents NavSplitter As System.Windows.Forms.Splitter
    Friend WithEvents ParentPanel As System.Windows.Forms.Panel
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList

    'Declaration of variables to hold the oldand new file rep locations if user changes them.
    Private oldCentralLocation As String
    Private newCentralLocation As String

    'Declaration of variable to see if user has attempted to clickstop updating central file reps
    Private CentralLocationChanged As Boolean

#Region "Contacts"
    'Declare a variable of type ContactsLV to hold the customers listview
    Private oCompanyLV As BRAROZO.SME.Contact.UI.Win.CompanyListView
#End Region

    Private stockGrid As BRAROZO.SME.Stock.UI.Win.StockListView
    Private nomLedgerGrid As NominalListView

    'Singleton Application Declarations
    Private Shared siSenor As CSingleInstance
    ''' <summary>
    ''' These are Shared, so each holds one value per process rather than one per form instance.
    ''' </summary>
    Private Shared m_AlreadyRunning As Boolean

    Private splashScreen As SplashScreen

    Private m_UserControl As System.Windows.Forms.Control
    Private m_FilterByCategory As Boolean
    Private m_ShowOverviewScreens As Boolean


    Private connectionStringPart2 As String
    Private connectionstring As String

    Private m_IsUnDocked As Boolean
    Private m_LastGroup As String

    Private m_finWindowsManager As finWindowsManager
    Private m_CurrentCategory As String
    Private NominalPasswordFailed As Boolean

#End Region

    ''' <summary>
    ''' A class-level Dim is Private by default, so this flag is no more visible than the Private
    ''' fields above it.
    ''' </summary>
    Dim m_DoNotPerformDisplayChecks As Boolean

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Container for the form's components; disposing it disposes every component added to it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

#End Region

End Class
