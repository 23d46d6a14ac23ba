' Shows a contact's addresses in a drop-down list and the chosen one as multi-line text. Assigning
' Contact fills the list with the contact's addresses, then a "No <Text>" entry and a "New
' Address..." entry, and selects the first item. That selection runs the selection handler, which
' updates the text box and Address. Choosing "New Address..." opens an editor, saves the result
' against the contact and inserts it before the two trailing entries. SelectAddress picks an entry
' by ID, and the owner-drawn list shows each address with a right-aligned position counter.
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Text
Imports System.Windows.Forms

Imports BRAROZO.SME.Contact

''' <summary>
''' A control that holds the address information of a contact.
''' </summary>
Public Class AddressSelector

#Region " Designer Binding and Properties "
    ''' <summary>
    ''' Visible to the designer so the caption can be set there; its value forms the "No ..." entry,
    ''' so it should be set before Contact is assigned for that entry to keep matching.
    ''' </summary>
    <Browsable(True), _
    [Category]("Appearance"), _
    DesignerSerializationVisibilityAttribute( _
            DesignerSerializationVisibility.Visible)> _
        Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            MyBase.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' Backing store for Contact; Nothing disables the control and stops addresses being drawn.
    ''' </summary>
    Private m_contact As cContact
    Public Property Contact() As cContact
        Get
            Return m_contact
        End Get
        Set(ByVal Value As cContact)
            m_contact = Value

            'clean out the combo
            ComboBox1.Items.Clear()

            'enable this control according to whether a contact is available
            Enabled = Not m_contact Is Nothing

            'populate ComboBox1 according to the contact parameter
            If Not m_contact Is Nothing Then
                Dim oAddress As cAddress
                For Each oAddress In Me.Contact.Addresses
                    ComboBox1.Items.Add(oAddress)
                Next oAddress
            End If

            ' Appended after the addresses even when there is no contact, so addresses always
            ' occupy the first positions; the draw handler's counter and the insert position for
            ' new addresses rely on this order.
            ComboBox1.Items.Add("No " & MyBase.Text)

            ' Kept last; picking it opens the editor instead of showing an address.
            ComboBox1.Items.Add("New Address...")

            'If the Contact is a new contact or has no addresses yet defined,
            'ComboBox1 should display "No Address" as its selected item,
            'otherwise we'll select the first address
            ComboBox1.SelectedIndex = 0
        End Set
    End Property

    ''' <summary>
    ''' Address last shown by the selection handler; cleared when the "No ..." entry is chosen and
    ''' kept when the editor is cancelled, so the earlier choice can be restored.
    ''' </summary>
    Private m_address As cAddress
    Public ReadOnly Property Address() As cAddress
        Get
            Return m_address
        End Get
    End Property

#End Region

    Public Sub New()
        InitializeComponent()
        ' Makes the sentinel entry read "No Address" unless the caption is changed later.
        Me.Text = "Address"
    End Sub

#Region " Event Declarations "
    ''' <summary>
    ''' Raised only after a new address has been added and saved through the editor, not when the
    ''' user switches between existing entries.
    ''' </summary>
    Event AddressChanged As EventHandler
#End Region

#Region " Form handling "

    Private Sub ComboBox1_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles ComboBox1.DrawItem
        ' A negative index means there is no item to draw, and without a contact there is no
        ' address count for the counter.
        If e.Index < 0 Then Exit Sub
        If Contact Is Nothing Then Exit Sub


        ' Sentinel strings are drawn as plain text with no counter.
        If Not ComboBox1.Items.Item(e.Index).GetType Is GetType(cAddress) Then
            e.DrawBackground()
            e.Graphics.DrawString(ComboBox1.Items.Item(e.Index).ToString, _
                Me.Font, SystemBrushes.ControlText, e.Bounds.X, e.Bounds.Y)
            e.DrawFocusRectangle()
            Exit Sub
        End If

        Dim widestCounter As String
        Dim desc As String = CType(ComboBox1.Items.Item(e.Index), cAddress).Description
        ' Position is e.Index + 1 because addresses sit at the start of the list, so the second of
        ' 12 gives "(2/12)".
        Dim counter As String = "(" & (e.Index + 1).ToString & "/" & Me.Contact.Addresses.Count.ToString & ")"

        ' Each counter's width comes from a template with the count's digit count, so all counters
        ' align; with 12 addresses "(88/88)" is measured, and if it is 40 pixels wide in a
        ' 200-pixel item, every counter starts at X = 160.
        Select Case Me.Contact.Addresses.Count
            Case Is < 10
                widestCounter = "(8/8)"
            Case Is < 100
                widestCounter = "(88/88)"
            Case Else
                widestCounter = "(888/888)"
        End Select

        Dim numCharFit As Integer
        Dim numLineFit As Integer
        Dim layoutSize As New SizeF(e.Bounds.Width - 8, e.Bounds.Height)
        Dim points As Point = e.Bounds.Location
        Dim size As SizeF = e.Graphics.MeasureString(widestCounter, Me.Font, layoutSize, StringFormat.GenericDefault, numCharFit, numLineFit)
        points.Y = e.Bounds.Y
        points.X = e.Bounds.Width - CInt(size.Width)
        e.DrawBackground()
        e.Graphics.DrawString(desc, Me.Font, SystemBrushes.ControlText, e.Bounds.X, e.Bounds.Y)
        e.Graphics.DrawString(counter, Me.Font, SystemBrushes.ControlText, points.X, points.Y)
        e.DrawFocusRectangle()

    End Sub
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        'If the selected item is nothing exit method
        If ComboBox1.SelectedItem Is Nothing Then Exit Sub

        'if adding then must add to contact and display new address 
        If ComboBox1.SelectedItem Is "New Address..." Then
            ' The dialog yields a new address only when it returns OK; it is disposed on both
            ' paths.
            Dim frmEditor As New ContactAddressEditor
            If frmEditor.ShowDialog = DialogResult.OK Then
                frmEditor.Address.ConnectionBroker = Contact.ConnectionBroker
                ' Removes a leading placeholder entry with this text if one is present.
                If ComboBox1.Items(0) Is "No available addresses" Then ComboBox1.Items.RemoveAt(0)
                Me.Contact.Addresses.Add(frmEditor.Address)

                'Save address information ahead of this contact's save
                frmEditor.Address.ConnectionBroker = Me.Contact.ConnectionBroker
                frmEditor.Address.ContactID = Me.Contact.ContactID

                ' Saved straight away with the contact's ID and broker, ahead of the contact's own
                ' save.
                frmEditor.Address.Save()

                ' add the address to ourselves:
                ComboBox1.Items.Insert( _
                    ComboBox1.Items.Count() - 2, _
                    frmEditor.Address)

                ' select it and ensure that the appropriate events are raised
                ComboBox1.SelectedItem = frmEditor.Address

                ' Setting SelectedItem above re-enters this handler, which shows the new address
                ' and sets m_address before listeners are told; inserting at Count - 2 kept it
                ' ahead of the two trailing entries.
                RaiseEvent AddressChanged(Me, EventArgs.Empty)
            Else
                ' On cancel the earlier choice is restored so "New Address..." does not stay
                ' selected; this also re-enters the handler.
                If m_address Is Nothing Then
                    ComboBox1.SelectedItem = "No " & Me.Text
                Else
                    ComboBox1.SelectedItem = m_address
                End If
            End If
            frmEditor.Dispose()
        Else
            If ComboBox1.SelectedItem.ToString = "No " & Me.Text Then
                TextBox1.Text = ""
                m_address = Nothing
            End If

            'Otherwise display selected address
            If ComboBox1.SelectedItem.GetType Is GetType(cAddress) Then
                ' Contact name first, then each non-empty field on its own line, with the trailing
                ' line break trimmed; name "Ann", Address1 "1 High St" and Town "Leeds" give three
                ' lines.
                Dim sbAddress As New StringBuilder(Me.Contact.Name & vbCrLf)
                Dim oAddress As cAddress = CType(ComboBox1.SelectedItem, cAddress)
                With oAddress
                    If .Address1 <> "" Then sbAddress.Append(.Address1 & vbCrLf)
                    If .Address2 <> "" Then sbAddress.Append(.Address2 & vbCrLf)
                    If .Address3 <> "" Then sbAddress.Append(.Address3 & vbCrLf)
                    If .Town <> "" Then sbAddress.Append(.Town & vbCrLf)
                    If .County <> "" Then sbAddress.Append(.County & vbCrLf)
                    If .Postcode <> "" Then sbAddress.Append(.Postcode & vbCrLf)
                    If .Country <> "" Then sbAddress.Append(.Country & vbCrLf)
                End With
                TextBox1.Text = sbAddress.ToString.Trim
                m_address = oAddress
            End If
        End If
    End Sub
#End Region 'Form handling

#Region " Public Methods "
    ''' <summary>
    ''' Selects the entry whose AddressID matches, and the last match wins if there are several.
    ''' With no match or no contact the selection stays as it is. A change of selection runs the
    ''' selection handler, which updates the text and Address.
    ''' </summary>
    Public Sub SelectAddress(ByVal addressID As Integer)
        Dim currentAddress As cAddress

        If Not m_contact Is Nothing Then
            Dim oItem As Object
            For Each oItem In ComboBox1.Items
                If TypeOf (oItem) Is cAddress Then
                    currentAddress = oItem
                    If currentAddress.AddressID = addressID Then
                        ComboBox1.SelectedItem = oItem
                    End If
                End If
            Next
        End If
    End Sub

#End Region '>Public Methods

End Class
