Imports System.Runtime.InteropServices
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinToolbars
Imports BRAROZO.SME.Financials.Win.Events
Imports System.Drawing
Imports System.ComponentModel

#Region " Open Forms By Category "
''' <summary>
''' Open forms by Category
''' </summary>
''' <remarks>
''' This control display in a toolbar all the open forms under a given category
''' </remarks>
Public Class OpenFormsByCategory

    ' Windows list tool
    Private WithEvents oWindowsList As MdiWindowListTool
    ' Eventing
    Private WithEvents m_Events As Events.Events
    Private WithEvents GenericMenuTool As ButtonTool

    ''' <summary>
    ''' Despite its name, Caption receives the tool key from ToolClick, not the caption text.
    ''' </summary>
    Public Event onContextFormSelection(ByVal Caption As String)

    ''' <summary>
    ''' Creates the open forms toolbar again
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub InitialiseToolbar()
        CreateOpenFormsToolbar()
    End Sub

    Public Sub New()
        MyBase.New()
        m_Events = New Events.Events
        oWindowsList = New MdiWindowListTool("WindowsList")
        ContextMenuBar = New Infragistics.Win.UltraWinToolbars.UltraToolbar("ContextMenuBar")
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Initialise the open forms toobar
        CreateOpenFormsToolbar()


    End Sub

    ' Array used to store all forms at a given time
    Dim allforms As Array
    ' Keep track of the current category
    Private m_Category As String
    Private WithEvents ContextMenuBar As Infragistics.Win.UltraWinToolbars.UltraToolbar
    ''' <summary>
    ''' Creates the open forms toolbar
    ''' This includes:
    ''' - Open Forms Combo Box
    ''' </summary>
    ''' <remarks></remarks>
    Private Function CreateOpenFormsToolbar() As Object
        If utmContextOpenForms.Toolbars.Exists("ContextMenuBar") Then
            utmContextOpenForms.Toolbars.RemoveAt(utmContextOpenForms.Toolbars.IndexOf("ContextMenuBar"))
        End If
        ContextMenuBar = utmContextOpenForms.Toolbars.AddToolbar("ContextMenuBar")
        RemoveHandler utmContextOpenForms.ToolClick, AddressOf Me.ToolClick
        AddHandler utmContextOpenForms.ToolClick, AddressOf Me.ToolClick
    End Function

    ''' <summary>
    ''' Occurs when a user attemps to resize the form
    ''' </summary>
    ''' <param name="sender">Calling object</param>
    ''' <param name="e">Empty Event arguments</param>
    ''' <remarks></remarks>
    Private Sub OpenFormsByCategory_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
    End Sub

    ''' <summary>
    ''' Remove a given form
    ''' </summary>
    ''' <param name="sHandle"></param>
    ''' <remarks></remarks>
    Public Sub RemoveForm(ByVal sHandle As String)
        ' Only the toolbar is checked; the manager is assumed to hold the same key because Add
        ' always puts it in both. An unknown key does nothing.
        If ContextMenuBar.Tools.Exists(sHandle) Then
            Dim idx As Integer
            idx = ContextMenuBar.Tools.IndexOf(sHandle)
            ContextMenuBar.Tools.RemoveAt(idx)
            ' The manager keeps its own copy of the tool. Leaving it there would make a later Add
            ' with the same key collide.
            idx = utmContextOpenForms.Tools.IndexOf(sHandle)
            utmContextOpenForms.Tools.RemoveAt(idx)
        End If
    End Sub

    ''' <summary>
    ''' Add a form to the open forms for a given Category
    ''' </summary>
    ''' <param name="Caption">The caption for the toolbar</param>
    ''' <param name="sHandle">The Toolbar Tool Key (must be Unique)</param>
    ''' <remarks></remarks>
    Public Sub Add(ByVal Caption As String, ByVal sHandle As String)
        Dim Tool As New ButtonTool(sHandle)
        Tool.SharedProps.Caption = Caption
        Tool.SharedProps.ToolTipText = Caption
        Tool.SharedProps.DisplayStyle = ToolDisplayStyle.ImageAndText
        ' The tool must be registered with the manager before the toolbar can add an instance of
        ' it by key.
        utmContextOpenForms.Tools.Add(Tool)
        ContextMenuBar.Tools.AddTool(sHandle)
    End Sub

    ''' <summary>
    ''' Clear the open forms for a given category
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Clear()
        ' Both collections are cleared, in the same order as RemoveForm, so that no tool is left
        ' behind in the manager.
        ContextMenuBar.Tools.Clear()
        utmContextOpenForms.Tools.Clear()
    End Sub
    ''' <summary>
    ''' Process a click on the toolbar
    ''' </summary>
    ''' <param name="sender">Toolbar Object</param>
    ''' <param name="e">Event arguments containing the Tool object</param>
    ''' <remarks></remarks>
    Public Sub ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs)
        ' The key passed to Add is reported here, not the caption, so the host can match it to the
        ' window it registered.
        RaiseEvent onContextFormSelection(e.Tool.Key)
    End Sub
End Class
#End Region
