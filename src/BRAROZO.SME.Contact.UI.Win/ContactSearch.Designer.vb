Option Strict Off
Option Explicit On 
Partial Class ContactSearch
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents LookFor As System.Windows.Forms.TextBox
    Friend WithEvents FindNow As System.Windows.Forms.Button
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public WithEvents ListContacts1 As ListContacts
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.LookFor = New System.Windows.Forms.TextBox
        Me.FindNow = New System.Windows.Forms.Button
        Me.ListContacts1 = New BRAROZO.SME.Contact.UI.Win.ListContacts
        Me.SuspendLayout()
        '
        'LookFor
        '
        Me.LookFor.ForeColor = System.Drawing.SystemColors.GrayText
        Me.LookFor.Location = New System.Drawing.Point(304, 5)
        Me.LookFor.MaxLength = 100
        Me.LookFor.Name = "LookFor"
        Me.LookFor.Size = New System.Drawing.Size(384, 20)
        Me.LookFor.TabIndex = 1
        Me.LookFor.Text = "Type search items here."
        '
        'FindNow
        '
        Me.FindNow.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.FindNow.Location = New System.Drawing.Point(688, 5)
        Me.FindNow.Name = "FindNow"
        Me.FindNow.Size = New System.Drawing.Size(80, 20)
        Me.FindNow.TabIndex = 2
        Me.FindNow.Text = "Find Now"
        '
        'ListContacts1
        '
        Me.ListContacts1.AppEngine = Nothing
        Me.ListContacts1.BusinessObject = Nothing
        Me.ListContacts1.BusinessObjectList = Nothing
        Me.ListContacts1.ContactType = Nothing
        Me.ListContacts1.CustomerList = Nothing
        Me.ListContacts1.ForSearchScreen = False
        Me.ListContacts1.Location = New System.Drawing.Point(0, 20)
        Me.ListContacts1.MDIParent = Nothing
        Me.ListContacts1.Name = "ListContacts1"
        Me.ListContacts1.Report = False
        Me.ListContacts1.ShowListViewCols = Nothing
        Me.ListContacts1.Size = New System.Drawing.Size(968, 320)
        Me.ListContacts1.SupplierList = Nothing
        Me.ListContacts1.TabIndex = 3
        Me.ListContacts1.Toolbar = Nothing
        Me.ListContacts1.ToolbarManager = Nothing
        Me.ListContacts1.UseListView = False
        Me.ListContacts1.WindowsManager = Nothing
        '
        'ContactSearch
        '
        Me.Controls.Add(Me.FindNow)
        Me.Controls.Add(Me.LookFor)
        Me.Controls.Add(Me.ListContacts1)
        Me.Name = "ContactSearch"
        Me.Size = New System.Drawing.Size(968, 320)
        Me.ResumeLayout(False)

    End Sub

End Class
