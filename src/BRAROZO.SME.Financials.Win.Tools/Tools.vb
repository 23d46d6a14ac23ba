' Holds the state of the partial Tools class: a private tool-click event, a per-instance
' connection string and engine, and one shared MDI parent form.
Option Explicit On 

Imports System
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinDock
Imports Infragistics.Win.UltraWinExplorerBar
Imports Brarozo.SME
Imports BRAROZO.SME.Contact
Imports Brarozo.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Financials.Win.Events

#Region " Tools Classes "

''' <summary>
''' Handles the toolbar creation etc.
''' </summary>
Partial Public Class Tools

#Region " Members "

#Region " Toolbar Buttons "

    ''' <summary>
    ''' Being private, this event can be raised or handled only by code inside Tools.
    ''' </summary>
    Private Event RaiseToolEvent As ToolClickEventHandler



#End Region
#Region " Other Members "
    Private m_ConnectionString As String
    Private m_AppEngine As appEngine

    ''' <summary>
    ''' Shared, so every Tools instance sees the same parent form.
    ''' </summary>
    Public Shared m_MDIParent As Form

#End Region
#End Region

End Class
#End Region
