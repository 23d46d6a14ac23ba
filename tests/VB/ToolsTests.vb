' Builds toolbars with the Tools class on a bare form and checks the captions and events that come
' out. NewCompany makes a company file from the schema, data and query files next to the test
' assembly, and its engine feeds Tools. Show docks a toolbars manager on the form and has Tools
' fill it. It then reads the result back through the ToolStrip controls that Strips finds, and
' Captions joins their text for comparison.
Imports System.Windows.Forms
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.Tools
Imports Infragistics.Win.UltraWinToolbars
Imports AppEvents = BRAROZO.SME.Financials.Win.Events.Events

''' <summary>
''' BRAROZO.SME.Financials.Win.Tools Tools: the toolbars of the screens, built on a form's toolbars manager for the company open in
''' the engine (a company file made by dataLayer.CreateNewDatabase).
''' </summary>
Public Class ToolsTests

    ''' <summary>
    ''' The folder holding the test assembly, where the financials schema, data and query files are
    ''' looked for.
    ''' </summary>
    Private Shared ReadOnly Bin As String = Path.GetDirectoryName(GetType(ToolsTests).Assembly.Location)

    Private Shared Function NewCompany() As appEngine
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Dim file As String = Path.Combine(dir, "Books.mdb")
        dataLayer.CreateNewDatabase(file, "", Path.Combine(Bin, "financials_schema.xsd"),
            Path.Combine(Bin, "financials_data.xml"), Path.Combine(Bin, "financials_query.xml"))
        Return New appEngine(GLOBALS.DBProvider & file & ";", False)
    End Function

    ' Shows the toolbar the way the contact screens do, and returns the strip items it shows (group breaks left out).
    Private Shared Function Show(ByVal form As Form, ByVal tools As Tools, ByVal buttons As Collection) As List(Of ToolStripItem)
        Dim manager As New UltraToolbarsManager
        manager.DockWithinContainer = form
        Dim toolbar As UltraToolbar = manager.Toolbars.AddToolbar("Contacts")
        tools.CreateMyToolbar(buttons, Nothing, tools.GetPopupButtonTools(), toolbar, manager)
        form.Show()
        ' Messages are pumped twice so the pending work from showing the form and building the
        ' toolbar is processed before the strips are read.
        Application.DoEvents()
        Application.DoEvents()
        Dim items As New List(Of ToolStripItem)
        For Each strip As ToolStrip In Strips(form)
            For Each item As ToolStripItem In strip.Items
                If Not TypeOf item Is ToolStripSeparator Then items.Add(item)
            Next
        Next
        Return items
    End Function

    ''' <summary>
    ''' Pre-order walk: a ToolStrip is yielded before any strips nested inside it, and each child's
    ''' whole subtree comes before the next sibling.
    ''' </summary>
    Private Shared Iterator Function Strips(ByVal parent As Control) As IEnumerable(Of ToolStrip)
        For Each child As Control In parent.Controls
            If TypeOf child Is ToolStrip Then Yield DirectCast(child, ToolStrip)
            For Each strip As ToolStrip In Strips(child)
                Yield strip
            Next
        Next
    End Function

    Private Shared Function Captions(ByVal items As List(Of ToolStripItem)) As String
        Return String.Join("|", items.ConvertAll(Function(i) i.Text))
    End Function

    <Fact>
    Public Sub CustomerToolbarShowsItsButtonsAndRaisesTheirEvents()
        Dim tools As New Tools(NewCompany())
        Dim asked As Object = Nothing
        ' The handler stores the event's argument, so asked stays Nothing if the click raises no
        ' event.
        Dim handler As New AppEvents.OnContactCategoriesEventEventHandler(Sub(customer) asked = customer)
        ' The event is shared, so the handler is removed in Finally to keep it from outliving this
        ' test.
        AddHandler AppEvents.OnContactCategoriesEvent, handler
        Try
            Using form As New Form
                Dim items As List(Of ToolStripItem) = Show(form, tools, tools.CreateCustomerButtons(False, False))

                Assert.Equal("New|Save|Save and Close|Save and New|Customer Categories", Captions(items))
                ' The New drop-down lists the goods invoice too, as the company is not in fixed-assets mode.
                Dim popup As ToolStripDropDownItem = DirectCast(items(0), ToolStripDropDownItem)
                Assert.Contains("New Trading Invoice", popup.DropDownItems.Cast(Of ToolStripItem).Select(Function(i) i.Text))

                ' Index 4 is Customer Categories in the caption list checked above, and clicking
                ' it must raise the event with True.
                items(4).PerformClick()
                Assert.Equal(True, asked)
            End Using
        Finally
            RemoveHandler AppEvents.OnContactCategoriesEvent, handler
        End Try
    End Sub

    <Fact>
    Public Sub ReadOnlyCompanyGetsNoSaveButtonsOnCategories()
        Dim engine As appEngine = NewCompany()
        ' The mode is changed before Tools is built from the engine.
        engine.CurrentCompany.CurrentMode = EditingMode.ReadOnly
        Dim tools As New Tools(engine)
        Using form As New Form
            Assert.Equal("New|Cancel", Captions(Show(form, tools, tools.CreateCustomerCategoryButtons())))
        End Using
    End Sub

End Class
