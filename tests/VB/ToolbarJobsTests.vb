' Runs two toolbar tools end to end and checks the company file afterwards: a fixed asset saved
' with Save, and a new customer deleted from the customer list. ToolItem finds a tool's strip item
' by caption, and ClickAnswering clicks it while a timer closes the message boxes the click
' raises. Both tests use NewEngine and Host from ToolbarKeysTests and read their results only
' after the Host is disposed.
Imports System.Windows.Forms
Imports BRAROZO.SME
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Contact.UI.Win
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Ledger.UI.Win

''' <summary>
''' The toolbar tools doing their work: Nominal > Fixed Assets > New Fixed Asset saved with Save, and a
''' customer made on the New Customer screen deleted from Customer > List Customers in the same session.
''' </summary>
Partial Public Class ToolbarKeysTests

    ''' <summary>
    ''' Depth-first search. For each child control, a ToolStrip's own items are checked by exact
    ''' Text before that child's descendants and before the next sibling, so the first match in that
    ''' order wins. Nothing means no strip under parent has the caption.
    ''' </summary>
    Friend Shared Function ToolItem(ByVal parent As Control, ByVal caption As String) As ToolStripItem
        For Each child As Control In parent.Controls
            If TypeOf child Is ToolStrip Then
                For Each item As ToolStripItem In DirectCast(child, ToolStrip).Items
                    If item.Text = caption Then Return item
                Next
            End If
            Dim found As ToolStripItem = ToolItem(child, caption)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ' Clicks the tool while a timer answers each message box it shows with the given result.
    Private Shared Sub ClickAnswering(ByVal host As Host, ByVal caption As String, ByVal result As DialogResult)
        ' A Windows Forms timer ticks on the UI thread, so between Start and Stop it only runs
        ' while PerformClick is blocked inside a modal message loop. Each tick closes at most one
        ' visible box, matched by type name, by setting its DialogResult.
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms
                                       If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then f.DialogResult = result : Exit For
                                   Next
                               End Sub
        timer.Start()
        ' If no tool has this caption, ToolItem returns Nothing and this call throws a
        ' NullReferenceException.
        ToolItem(host.Main, caption).PerformClick()
        timer.Stop()
    End Sub

    <Fact>
    Public Sub NewFixedAssetIsSavedWithItsSaveTool()
        Dim engine As appEngine = NewEngine()
        Using host As New Host
            Dim screen As New FixedAssetsPartnerships
            screen.setFormType = FixedAssetsPartnerships.formUse.Fixed_Assets
            screen.setAppEngine = engine
            screen.WindowsManager = host.Manager
            host.Open(screen)
            screen.Controls.Find("txtName", True)(0).Text = "Van"
            ClickAnswering(host, "Save", DialogResult.OK)
        End Using
        ' A fresh list is populated over the same connection after the host is gone, so the row
        ' must have reached the company file.
        Dim saved As New cNominalRateList
        saved.Populate(engine.ConnectionBroker, "D", "G")
        Assert.Contains("Van", saved.Cast(Of cNominalRate)().Select(Function(r) r.RateDescription))
    End Sub

    <Fact>
    Public Sub ANewCustomerIsDeletedFromTheCustomerList()
        Dim engine As appEngine = NewEngine()
        Using host As New Host
            Dim screen As New pContactDetails
            screen.WindowsManager = host.Manager
            screen.AppEngine = engine
            screen.NewContact = True
            screen.BusinessObject = New cCustomer(engine.ConnectionBroker)
            host.Open(screen)
            ' Single throws unless exactly one TextBox in GroupBox1 has MaxLength 10, and that is
            ' the box the code is typed into.
            screen.Controls.Find("GroupBox1", True)(0).Controls.OfType(Of TextBox)().Single(Function(t) t.MaxLength = 10).Text = "GONE"
            screen.Contact1.txtName.Text = "Gone Ltd"
            Assert.Equal(SaveReturnEnum.Succeeded, screen.SaveData(False))
            Dim list As New ListContacts
            list.WindowsManager = host.Manager
            list.UseListView = False
            list.AppEngine = engine
            list.BusinessObject = New cCustomer(engine.ConnectionBroker)
            host.Open(list)
            ' The first grid row is taken to be the customer just saved.
            CType(list.Controls.Find("grdContactList", True)(0), Infragistics.Win.UltraWinGrid.UltraGrid).Rows(0).Selected = True
            ' Yes to "Are you sure you want to permanently delete this contact?"
            ClickAnswering(host, "Delete Customer", DialogResult.Yes)
        End Using
        Using conn As New System.Data.OleDb.OleDbConnection(engine.ConnectionBroker)
            conn.Open()
            ' The row is still found, with Deleted at -1, so deleting marks the contact instead of
            ' removing the row. Had the row gone, ExecuteScalar would return Nothing and CInt
            ' would give 0.
            Assert.Equal(-1, CInt(New System.Data.OleDb.OleDbCommand("SELECT Deleted FROM tblContact WHERE Code = 'GONE'", conn).ExecuteScalar()))
        End Using
    End Sub

End Class
