' Fills a user control with the details of one company whose data lives in a Jet database file.
' SelectionChanged builds a connection string from the company's data path and uses it to load the
' company record and its default invoice address. It then fills the text boxes, writes a shortened
' path, and releases the connections for that same string. Disabled text editors get a shared
' background colour when the control loads and again whenever window message 794 arrives.
Imports Infragistics.Win.UltraWinDataSource
Imports Infragistics.Win.UltraWinListBar
Imports BRAROZO.SME.UI.Win.ExtendedControlsVB

Public Class SelectedCompanyDetails
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub
    Private m_Company As BRAROZO.SME.Licensing.Company
    Private m_NewDataPath As String
    ''' <summary>
    ''' The property is typed Object but backed by a String, so any value set is converted to String
    ''' on assignment.
    ''' </summary>
    Public Property NewDataPath() As Object
        Get
            Return m_NewDataPath
        End Get
        Set(ByVal value As Object)
            m_NewDataPath = value
        End Set
    End Property
#End Region

#Region "Form Methods"

    Public Sub SelectionChanged(ByVal Company As BRAROZO.SME.Licensing.Company)
        ' The same connection string is built three times and must stay identical, because the
        ' final ReleaseConnections call is keyed by it.
        Dim clCompany As New cCompany("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Company.DataPath & "")

        Dim DataFileInfo As System.IO.FileInfo

        Dim DefaultInvoiceAddressID As String
        DataFileInfo = New System.IO.FileInfo(Company.DataPath)

        Dim dDefaultInvoiceAddress As New BRAROZO.SME.Financials.BusinessLogic.cDefaults("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Company.DataPath & "")

        dDefaultInvoiceAddress.Type = 5 'Address
        dDefaultInvoiceAddress.SubType = 17 'Invoice

        ' The default lookup is refreshed before the file-existence check, so it always runs
        ' against the path it was given.
        dDefaultInvoiceAddress.Refresh()

        DefaultInvoiceAddressID = dDefaultInvoiceAddress.DefaultValue

        ' When the file is missing, only CompName changes, and every other field keeps the text
        ' from the previous selection.
        If System.IO.File.Exists(Company.DataPath) = True Then
            clCompany.Refresh()


            Dim clAddress As cAddress
            ' Invoice fields are cleared first, so a stored default ID that matches no address
            ' leaves them blank.
            txtInvoiceAddress1.Text = ""
            txtInvoiceAddress2.Text = ""
            txtInvoiceAddress3.Text = ""
            txtInvoiceTown.Text = ""
            txtInvoiceCounty.Text = ""
            txtInvoicePostcode.Text = ""
            txtInvoiceCountry.Text = ""

            Dim ClAddressItem As cAddress

            Dim enContact As IEnumerator
            enContact = clCompany.Addresses.GetEnumerator

            ' The MoveNext check confirms at least one address exists, which keeps the Item(0)
            ' reads below from running on an empty collection.
            If enContact.MoveNext Then
                If DefaultInvoiceAddressID.Length > 0 Then
                    ' Every address is scanned without stopping early, so if two addresses share
                    ' the default ID, the later one's values end up in the fields.
                    For Each ClAddressItem In clCompany.Addresses
                        If DefaultInvoiceAddressID = ClAddressItem.AddressID Then
                            clAddress = ClAddressItem
                            txtInvoiceAddress1.Text = ClAddressItem.Address1

                            txtInvoiceAddress2.Text = ClAddressItem.Address2
                            txtInvoiceAddress3.Text = ClAddressItem.Address3
                            txtInvoiceTown.Text = ClAddressItem.Town
                            txtInvoiceCounty.Text = ClAddressItem.County
                            txtInvoicePostcode.Text = ClAddressItem.Postcode
                            txtInvoiceCountry.Text = ClAddressItem.Country

                        End If

                    Next
                Else
                    ' With no stored default, the first address in the collection becomes the
                    ' invoice address.
                    clAddress = enContact.Current


                    txtInvoiceAddress1.Text = clCompany.Addresses.Item(0).address1
                    txtInvoiceAddress2.Text = clCompany.Addresses.Item(0).address2
                    txtInvoiceAddress3.Text = clCompany.Addresses.Item(0).address3
                    txtInvoiceTown.Text = clCompany.Addresses.Item(0).town
                    txtInvoiceCounty.Text = clCompany.Addresses.Item(0).county
                    txtInvoicePostcode.Text = clCompany.Addresses.Item(0).postcode
                    txtInvoiceCountry.Text = clCompany.Addresses.Item(0).country

                End If

                Web.Text = clCompany.Web

            End If
            Telephone.Text = clCompany.Telephone
            Fax.Text = clCompany.Fax
            Email.Text = clCompany.Email
            CompName.Text = clCompany.Name
            PrimaryContact.Text = clCompany.PrimaryContact


            Web.Text = clCompany.Web
            Dim strDataPath As String
            Dim x As Integer
            Dim lngFileSize As Long
            strDataPath = Company.DataPath.Trim
            'If what is being displayed is
            'Longer than 40 Characters then
            'extract a substring of the Database Name and
            'Path and replace with a squiggly (~=The Current
            'Users Home Directory)
            If strDataPath.Length > 40 Then
                ' Example: "C:\Users\Accounts\Shared\Companies\Acme\acme.mdb" is 48 characters
                ' long. The last separator is at 39, so x becomes 40. Searching back from 38 finds
                ' 34, so x becomes 35.
                x = strDataPath.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1

                x = strDataPath.LastIndexOfAny(New Char() {"\"c, "/"c}, x - 2) + 1

                ' Continuing the example, Substring(34) gives "\Acme\acme.mdb", and the display
                ' becomes "~\Acme\acme.mdb", keeping only the parent folder and file name.
                strDataPath = "~" & strDataPath.Substring(x - 1)

            End If
            DataPath.Text = strDataPath
            ' The size is read only here, after the existence check has passed. The / operator
            ' divides as Double, and the result is rounded into the Long.
            lngFileSize = DataFileInfo.Length / 1024

            ' Example: 3,145,728 bytes gives 3072 KB, which is above 1024, so it becomes 3 (MB).
            If lngFileSize > 1024 Then
                lngFileSize = lngFileSize / 1024
            End If
        Else
            CompName.Text = "Company datafile could not be found"
        End If
        ' Runs on both the found and not-found branches, so the connections opened for this path
        ' are released either way.
        BRAROZO.Core.DataAccess.dataLayer.ReleaseConnections("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Company.DataPath & "")

    End Sub

    ''' <summary>
    ''' Appends each non-empty part in a fixed order. With WordWrap it joins parts with ", ", and
    ''' without it puts each part on its own line.
    ''' </summary>
    Private Function FormatAddress(ByVal Address As cAddress, ByVal WordWrap As Boolean) As String
        If Address.Address1 <> "" Then
            FormatAddress = FormatAddress & Address.Address1
            If WordWrap = True Then
                FormatAddress = FormatAddress & ", "
            Else
                FormatAddress = FormatAddress & vbCrLf
            End If
        End If
        If Address.Address2 <> "" Then
            FormatAddress = FormatAddress & Address.Address2
            If WordWrap = True Then
                FormatAddress = FormatAddress & ", "
            Else
                FormatAddress = FormatAddress & vbCrLf
            End If
        End If
        If Address.Address3 <> "" Then
            FormatAddress = FormatAddress & Address.Address3
            If WordWrap = True Then
                FormatAddress = FormatAddress & ", "
            Else
                FormatAddress = FormatAddress & vbCrLf
            End If
        End If
        If Address.Town <> "" Then
            FormatAddress = FormatAddress & Address.Town
            If WordWrap = True Then
                FormatAddress = FormatAddress & ", "
            Else
                FormatAddress = FormatAddress & vbCrLf
            End If
        End If
        If Address.County <> "" Then
            FormatAddress = FormatAddress & Address.County
            If WordWrap = True Then
                FormatAddress = FormatAddress & ", "
            Else
                FormatAddress = FormatAddress & vbCrLf
            End If
        End If
        If Address.Postcode <> "" Then
            FormatAddress = FormatAddress & Address.Postcode
            If WordWrap = True Then
                FormatAddress = FormatAddress & ", "
            Else
                FormatAddress = FormatAddress & vbCrLf
            End If
        End If
        If Address.Country <> "" Then
            FormatAddress = FormatAddress & Address.Country
            If WordWrap = True Then
                FormatAddress = FormatAddress & ", "
            Else
                FormatAddress = FormatAddress & vbCrLf
            End If
        End If

        ' Example: "1 High St" and "Leeds" build "1 High St, Leeds, ". Removing one character at
        ' Length-2 drops the last comma, giving "1 High St, Leeds " with a trailing space.
        If WordWrap = True Then
            ' If every part is empty, the result was never assigned and is Nothing, so Remove is
            ' skipped and Nothing is returned.
            If Not FormatAddress Is Nothing Then
                FormatAddress = FormatAddress.Remove(FormatAddress.Length - 2, 1)
            End If
        End If
    End Function


#End Region

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)

        ' The base handler runs first, then colours are reapplied when message number 794 arrives.
        If m.Msg = 794 Then
            SetTextBackColor()
        End If
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)

        SetTextBackColor()
    End Sub

    Private Sub SetTextBackColor()
        Dim cntl As Control
        Dim strControlType As String

        For Each cntl In Me.Controls
            strControlType = cntl.GetType.ToString
            ' Type names are compared as strings, so only exact UltraTextEditor instances match,
            ' not subclasses. Only direct children of this control are visited, not editors nested
            ' in containers.
            If strControlType = GetType(Infragistics.Win.UltraWinEditors.UltraTextEditor).ToString Then
                CType(cntl, Infragistics.Win.UltraWinEditors.UltraTextEditor).Appearance.BackColorDisabled = BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.TextBackColorDisabled
                ' Both gradient colours get the same value, so disabled editors show one flat
                ' colour.
                CType(cntl, Infragistics.Win.UltraWinEditors.UltraTextEditor).Appearance.BackColorDisabled2 = BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.TextBackColorDisabled
            End If
        Next
    End Sub
End Class
