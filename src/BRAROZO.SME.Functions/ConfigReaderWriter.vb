Option Explicit On ' on means variables must be declared with Dim

Option Infer Off ' on means variables declared without 'As' will be inferred,
' for example, Dim page: Dim page = 1 - page can be implicitly converted to type Integer
' if option Infer is On


Imports System.IO
Imports System.Xml

''' <summary>
''' Reads and writes settings XML files kept in an Application.CompanyName folder under the Windows
''' application data folders.
''' </summary>
Public Class ConfigReaderWriter

    Public Enum ConfigFileType
        FinancialsSettings = 0 ' Contains config data such as tax rates etc.. FinancialsSettings.xml, located in the common application data folder.
        FinancialsUserPreferences = 1 'This is where all general options are stored, by users. Financials.xml, located in the local application data folder.
        CommonFiles = 3 'This is for common files used by the system but not specific to a module.
        ' The other names the callers give the same three files.
        Application = FinancialsSettings ' The application config: the licence date marker lives here.
        appConfig = FinancialsSettings
        User = FinancialsUserPreferences
        userXML = FinancialsUserPreferences
        Normal = FinancialsUserPreferences
        General = FinancialsUserPreferences
        FinancialsMainUserPrefsFile = FinancialsUserPreferences
        FinAppConfig = FinancialsUserPreferences
        COMMON = CommonFiles
        CommonFile = CommonFiles
        commonXML = CommonFiles
        AllUsers = CommonFiles
    End Enum

    ''' <summary>
    ''' CommonApplicationData is shared by all users, and LocalApplicationData is per user. Any
    ''' value outside the three cases returns Nothing.
    ''' </summary>
    Public Function GetXMLFilename(ByVal cFileType As ConfigFileType) As String
        'This check is to make sure that we are checking the right file


        Dim sCompany As String = "\" & Application.CompanyName
        Dim sFullFilename As String

        Select Case cFileType
            Case ConfigFileType.FinancialsSettings
                sFullFilename = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & sCompany & "\FinancialsSettings.xml"
            Case ConfigFileType.CommonFiles
                sFullFilename = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & sCompany & "\Common.XML"
            Case ConfigFileType.FinancialsUserPreferences
                sFullFilename = System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData) & sCompany & "\Financials.xml"
        End Select

        Return sFullFilename
    End Function


    ''' <summary>
    ''' Only "Y" or "y" give True. "N", empty, Nothing or any other text all give False, the Boolean
    ''' default.
    ''' </summary>
    Public Function ConvertToBoolean(ByVal pValue As String) As Boolean

        Dim bRetValue As Boolean
        Select Case pValue
            Case "Y", "y"
                bRetValue = True
            Case "N", "n"
                bRetValue = False
        End Select

        Return bRetValue

    End Function

    ''' <summary>
    ''' Writes upper case, which ConvertToBoolean reads back. Files may hold either case.
    ''' </summary>
    Public Function ConvertFromBoolean(ByVal bVal As Boolean) As String

        Dim sReturn As String

        If bVal Then sReturn = "Y" Else sReturn = "N"

        Return sReturn
    End Function

    ''' <summary>
    ''' Returns the InnerXml of the first child named sTagName under the first element named
    ''' sParentTagName. Returns "" when the file, parent or child is missing. Later elements with
    ''' the same parent name are never searched.
    ''' </summary>
    Public Function ReadXMLData(ByVal sParentTagName As String, ByVal sTagName As String, ByVal cFileType As ConfigFileType) As String
        Dim sFilename As String
        Dim sOutValue As String
        Dim bFileNotFound As Boolean
        Dim bFound As Boolean
        Dim oFunctions As Functions

        sOutValue = ""

        sFilename = GetXMLFilename(cFileType)

        'This may throw an exception at runtime. Nothing we can do about that but at least the exception is a logical one which is 
        'something that can be fixed by making sure we specify the right type of file when calling this function. 

        If Not File.Exists(sFilename) Then bFileNotFound = True

        If Not bFileNotFound Then

            Dim previouscompdoc As New XmlDocument
            ' Any external DTD or entity named in the file is not fetched.
            previouscompdoc.XmlResolver = Nothing
            ' Malformed XML throws here, and it is not caught in this function.
            previouscompdoc.Load(sFilename)

            Dim elemList As XmlNodeList = previouscompdoc.GetElementsByTagName(sParentTagName)

            Dim i As Integer

            ' The loop ends on a match, or when Item(i) runs past the last child (or the parent is
            ' absent) and .Name throws. That exception ends the search with "".
            Do While Not bFound
                Try
                    'This line makes sure that the sTagName exists as a child node of the sParentTagName
                    If elemList.Item(0).ChildNodes.Item(i).Name = sTagName Then
                        ' InnerXml keeps markup escaped, so stored "a &amp; b" is returned as "a
                        ' &amp; b", not "a & b".
                        sOutValue = elemList.Item(0).ChildNodes.Item(i).InnerXml
                        bFound = True
                    End If
                    i = i + 1
                Catch ex As Exception
                    'If we get to this point we have either exhausted the InnerNodes but have only found the child nodes
                    Exit Do
                    'or the File is corrupt in some manner 
                End Try

            Loop


        End If
        oFunctions = New Functions
        If sOutValue IsNot Nothing Then
            Return sOutValue
        Else
            Return ""
        End If


    End Function


    ''' <summary>
    ''' Returns True only after the new value has been saved. A missing file gives False without
    ''' creating it.
    ''' </summary>
    Public Function WriteXMLData(ByVal sParentTagName As String, ByVal sTagName As String, ByVal cFileType As ConfigFileType, ByVal sNewValue As String) As Boolean
        Dim bFileNotFound As Boolean
        Dim sFilename As String

        sFilename = GetXMLFilename(cFileType)

        If Not System.IO.File.Exists(sFilename) Then
            bFileNotFound = True
        ElseIf File.GetAttributes(sFilename) <> FileAttributes.Normal Then
            File.SetAttributes(sFilename, FileAttributes.Normal)
        End If

        If Not bFileNotFound Then

            Dim WriteValue As Boolean
            Dim i As Integer
            Dim j As Integer

            Dim xmlDoc As XmlDocument = New XmlDocument()
            xmlDoc.XmlResolver = Nothing
            xmlDoc.Load(sFilename)

            Dim elemList As XmlNodeList = xmlDoc.GetElementsByTagName(sParentTagName)

            Do While WriteValue = False

                If elemList.Item(i) Is Nothing OrElse (elemList.Item(i).ChildNodes.Count <> 1 AndAlso elemList.Item(0).ChildNodes.Count < 2) Then Exit Do

                ' A parent with exactly one child is checked through its only child, moving to the
                ' next parent element with i.
                If elemList.Item(i).ChildNodes.Count = 1 Then
                    If elemList.Item(i).ChildNodes.Item(0).Name = sTagName Then

                        ' InnerXml parses sNewValue as markup, so text containing "<" or "&" must
                        ' already be escaped, for example "a &amp; b".
                        elemList.Item(i).ChildNodes.Item(0).InnerXml = sNewValue
                        xmlDoc.Save(sFilename)

                        'Data is saved, set the boolean values to true and return at the end of the procedure
                        WriteValue = True
                        WriteXMLData = True
                    End If
                    i = i + 1

                End If

                ' A parent with several children is searched only in the first parent element,
                ' child by child with j. A NullReferenceException past the last child ends the
                ' loop.
                If elemList.Item(0).ChildNodes.Count > 1 Then

                    Try
                        If elemList.Item(0).ChildNodes.Item(j).Name = sTagName Then
                            elemList.Item(0).ChildNodes.Item(j).InnerXml = sNewValue
                            xmlDoc.Save(sFilename)

                            'Data is saved, set the boolean values to true and return at the end of the procedure
                            WriteValue = True
                            WriteXMLData = True
                        End If
                        j = j + 1

                        'If a NullReferenceException is thrown then WriteXMLData is never set to true, indicating to the calling
                        'Application that the Elemnt they are looking fro does not exist. 
                    Catch ex As NullReferenceException
                        Exit Do
                    End Try


                End If

            Loop
        End If

        Return WriteXMLData 'Default value of boolean is false. 
    End Function

    '
    ' GetFilename - extracts filename from path
    '
    Public Function GetFilename(ByVal sFullFilename As String)
        Dim Pattern As String
        Dim sFilename As String
        Pattern = "\"
        ' "C:\Data\Financials.xml" gives "Financials.xml". With no backslash, InStrRev is 0 and
        ' the whole string is returned.
        sFilename = Mid(sFullFilename, InStrRev(sFullFilename, Pattern) + 1, Len(sFullFilename) - InStrRev(sFullFilename, Pattern))
        Return sFilename

    End Function

    '
    ' extracts Path from filename
    '
    Public Function GetPath(ByVal sFullFilename As String) As String
        Dim sPath As String
        ' "C:\Data\Financials.xml" gives "C:\Data\" with the trailing backslash (or slash). With
        ' neither the length is 0 and "" is returned.
        sPath = Mid(sFullFilename, 1, Math.Max(InStrRev(sFullFilename, "\"), InStrRev(sFullFilename, "/")))
        Return sPath
    End Function

    Private Function AppendDataElement(ByVal nodeParent As XmlNode, ByVal XmlDoc As XmlDocument, ByVal NodeName As String, ByVal NodeValue As String)
        Dim newNode As XmlNode
        'Create a new node.
        newNode = CreateDataElement(NodeName, NodeValue, XmlDoc)
        'Add the node to the document.
        nodeParent.AppendChild(newNode)
    End Function

    ''' <summary>
    ''' Replaces the first element named XMLChildElementName anywhere in the file with a new element
    ''' holding only its text. Attributes and child elements are dropped. That element must be a
    ''' direct child of the first XMLParentElementName, or ReplaceChild throws.
    ''' </summary>
    Public Sub ModifyXMLElementName(ByVal XMLFileFullPath As String, ByVal XMLParentElementName As String, ByVal XMLChildElementName As String, ByVal NewName As String)
        Dim XMLDoc As New XmlDocument
        Dim newnode As XmlNode

        XMLDoc.XmlResolver = Nothing
        XMLDoc.Load(XMLFileFullPath)
        Dim parentelemlist As XmlNodeList
        parentelemlist = XMLDoc.GetElementsByTagName(XMLParentElementName)
        Dim XMLOldelemlist As XmlNodeList

        XMLOldelemlist = XMLDoc.GetElementsByTagName(XMLChildElementName)
        newnode = CreateDataElement(NewName, XMLOldelemlist.Item(0).InnerText, XMLDoc)
        parentelemlist.Item(0).ReplaceChild(newnode, XMLOldelemlist.Item(0))

        XMLDoc.Save(XMLFileFullPath)

    End Sub

    ''' <summary>
    ''' The value goes in as a text node, so it is escaped on save. "a &amp; b" is stored as "a
    ''' &amp;amp; b" and comes back that way through ReadXMLData.
    ''' </summary>
    Private Function CreateDataElement(ByVal ElementTag As String, ByVal ElementData As String, ByVal XmlDoc As XmlDocument) As XmlNode
        'Create an element with the specified name.
        Dim textNode As XmlNode
        Dim _return As XmlNode

        _return = XmlDoc.CreateElement(ElementTag)
        'Create the text element for the element.
        textNode = XmlDoc.CreateNode(XmlNodeType.Text, "", "")
        textNode.Value = ElementData
        'Append the text node to the element.
        _return.AppendChild(textNode)
        'Return the element node to the caller.
        Return _return
    End Function

    'Tests whether financials.xml is of the latest schema version.
    Public Function IsFinancialsXMLSchemaLatestVersion(ByVal Path As String) As Boolean
        Dim _Return As Boolean = False
        Dim m_XmlDoc As New XmlDocument()

        Try
            m_XmlDoc.XmlResolver = Nothing
            m_XmlDoc.Load(Path)
        Catch ioex As IOException
            ' FileNotFoundException is an IOException, so a missing file ends up here. A malformed
            ' file throws XmlException, which passes through unchanged.
            Throw New ApplicationException("Financials.xml could not be found")
        End Try

        Dim m_XmlNode As XmlNode
        m_XmlNode = m_XmlDoc.SelectSingleNode("/FinancialsPrefs/UserPreferences/AutoUpdateRSSUrl")
        If m_XmlNode IsNot Nothing Then _Return = True

        m_XmlNode = Nothing
        m_XmlDoc = Nothing
        Return _Return
    End Function

    ''' <summary>
    ''' Writes the default preferences only when sFilename does not exist, and leaves an existing
    ''' file untouched.
    ''' </summary>
    Public Function CreateFinancialsXML(ByVal sFilename As String, ByVal bSelectPrevCompany As Boolean, ByVal sLastCompPath As String)

        Dim xmlDoc As XmlDocument = New XmlDocument()
        Dim xmlnode As XmlNode
        Dim xmleltFinancialsPrefs As XmlElement
        Dim lastCompnode As XmlNode
        Dim OverviewDetailsnode As XmlNode
        Dim FormCategorynode As XmlNode
        Dim ScreenPositionsnode As XmlNode
        Dim FinConfignode As XmlNode
        Dim ncAttr As XmlAttribute
        Dim ncAttrCollection As XmlAttributeCollection

        Dim sChooseCompany As String

        Dim vWidth, vHeight, vLeft, vTop

        vWidth = "-999"
        vHeight = "-999"
        vLeft = "-999"
        vTop = "-999"

        sChooseCompany = ConvertFromBoolean(bSelectPrevCompany)

        ' Save fails if the target folder is missing, so the per-user company folder is created
        ' first.
        If Directory.Exists(System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData) & "\" & Application.CompanyName) = False Then
            Directory.CreateDirectory(System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData) & "\" & Application.CompanyName)
        End If

        Try
            If Not File.Exists(sFilename) Then
                xmleltFinancialsPrefs = xmlDoc.CreateElement("FinancialsPrefs")

                ' Create a new node.
                xmlnode = xmlDoc.CreateNode(XmlNodeType.Element, "UserPreferences", "")

                ' This value is "Y" or "N" from ConvertFromBoolean. The other flags use "y", which
                ' ConvertToBoolean also accepts.
                AppendDataElement(xmlnode, xmlDoc, "SelectPreviousCompany", sChooseCompany)
                AppendDataElement(xmlnode, xmlDoc, "UpgradeCentralDB", "y")
                AppendDataElement(xmlnode, xmlDoc, "LoggingEnabled", "y")
                AppendDataElement(xmlnode, xmlDoc, "LogFileName", "bk.log")
                AppendDataElement(xmlnode, xmlDoc, "LogFileSize", "3072")
                AppendDataElement(xmlnode, xmlDoc, "AutoUpdate", "y")
                AppendDataElement(xmlnode, xmlDoc, "AutoUpdateRSSUrl", "http://rss.vendor.example/static_feeds/rssbk.xml")
                AppendDataElement(xmlnode, xmlDoc, "AutoUpdateInstallerUrl", "http://downloads.vendor.example/customer_support/bookkeeping/downloads.aspx")

                xmleltFinancialsPrefs.AppendChild(xmlnode)

                ' This created a new node, which stores the last company selected. 

                lastCompnode = xmlDoc.CreateNode(XmlNodeType.Element, "LastCompanySelected", "")

                AppendDataElement(lastCompnode, xmlDoc, "LastSelection", sLastCompPath)
                xmleltFinancialsPrefs.AppendChild(lastCompnode)

                OverviewDetailsnode = xmlDoc.CreateNode(XmlNodeType.Element, "DisplayOverviewScreens", "")

                AppendDataElement(OverviewDetailsnode, xmlDoc, "DisplayOverviews", "Y")
                xmleltFinancialsPrefs.AppendChild(OverviewDetailsnode)

                FormCategorynode = xmlDoc.CreateNode(XmlNodeType.Element, "FilterFormsByCategory", "")

                AppendDataElement(FormCategorynode, xmlDoc, "FilterByCategory", "Y")
                xmleltFinancialsPrefs.AppendChild(FormCategorynode)


                ScreenPositionsnode = xmlDoc.CreateNode(XmlNodeType.Element, "ScreenConfiguration", "")
                AppendDataElement(ScreenPositionsnode, xmlDoc, "Width", vWidth)
                AppendDataElement(ScreenPositionsnode, xmlDoc, "Height", vHeight)
                AppendDataElement(ScreenPositionsnode, xmlDoc, "Left", vLeft)
                AppendDataElement(ScreenPositionsnode, xmlDoc, "Top", vTop)

                xmleltFinancialsPrefs.AppendChild(ScreenPositionsnode)

                xmlDoc.AppendChild(xmleltFinancialsPrefs)
                xmlDoc.Save(sFilename)
            End If

        Catch ex As Exception
            ' Failures are only written to the console, and callers get no return value to detect
            ' them.
            Console.WriteLine("ex.Message: " + ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Maps a tag to the element name used in the client-sync file. Values outside the listed
    ''' members return Nothing.
    ''' </summary>
    Public Function GetTagName(ByVal eTag As ClientSyncXMLTags) As String
        Dim _Return As String

        Select Case eTag
            Case ClientSyncXMLTags.BankNomID
                _Return = "BankNomID"
            Case ClientSyncXMLTags.BankPayment
                _Return = "BankPayment"
            Case ClientSyncXMLTags.BankReceipt
                _Return = "BankReceipt"
            Case ClientSyncXMLTags.BankTransfer
                _Return = "BankTransfer"
            Case ClientSyncXMLTags.BaseAmount
                _Return = "BaseAmount"
            Case ClientSyncXMLTags.BaseVATAmount
                _Return = "BaseVATAmount"
            Case ClientSyncXMLTags.ContactID
                _Return = "ContactID"
            Case ClientSyncXMLTags.DefaultVatAmount
                _Return = "DefaultVatAmount"
            Case ClientSyncXMLTags.Discount
                _Return = "Discount"
            Case ClientSyncXMLTags.GrossVATAccountable
                _Return = "GrossVATAccountable"
            Case ClientSyncXMLTags.LedgerID
                _Return = "LedgerID"
            Case ClientSyncXMLTags.Narrative
                _Return = "Narrative"
            Case ClientSyncXMLTags.NominalID
                _Return = "NominalID"
            Case ClientSyncXMLTags.PaymentNo
                _Return = "PaymentNo"
            Case ClientSyncXMLTags.PaySlipNo
                _Return = "PaySlipNo"
            Case ClientSyncXMLTags.PurchasePayment
                _Return = "PurchasePayment"
            Case ClientSyncXMLTags.Reference
                _Return = "Reference"
            Case ClientSyncXMLTags.Remaining
                _Return = "Remaining"
            Case ClientSyncXMLTags.SalesReceipt
                _Return = "SalesReceipt"
            Case ClientSyncXMLTags.TransactionType
                _Return = "TransactionType"
            Case ClientSyncXMLTags.TransDate
                _Return = "TransDate"
            Case ClientSyncXMLTags.UseDraftTable
                _Return = "UseDraftTable"
            Case ClientSyncXMLTags.UserReference
                _Return = "UserReference"
            Case ClientSyncXMLTags.VATCodeID
                _Return = "VATCodeID"
            Case ClientSyncXMLTags.VatCodeAllocatedID
                _Return = "VatCodeAllocatedID"
            Case ClientSyncXMLTags.VATType
                _Return = "VATType"
            Case Else
                'do nothing
        End Select

        Return _Return
    End Function

    Public Function WriteCSData(ByVal xmlFilename As String, ByVal sText As String, ByVal parentTag As ClientSyncXMLTags, ByVal eTagToEdit As ClientSyncXMLTags)

        Dim bNewXML As Boolean


        If xmlFilename = "" Then
            bNewXML = True
        End If


        If bNewXML Then
            CreateClientSyncXML(xmlFilename)
        End If

    End Function

    Public Function CreateClientSyncXML(ByVal sFilename As String)

        Dim xmlDoc As XmlDocument = New XmlDocument()
        Dim xmlnode As XmlNode
        Dim xmleltClientSync As XmlElement
        Dim xmlnodeBankPayment As XmlNode
        Dim xmlnodeBankReceipt As XmlNode
        Dim xmlnodeBankTransfer As XmlNode
        Dim xmlnodePP As XmlNode
        Dim xmlnodeSR As XmlNode


        Dim ncAttr As XmlAttribute
        Dim ncAttrCollection As XmlAttributeCollection


        Try
            If Not File.Exists(sFilename) Then
                xmleltClientSync = xmlDoc.CreateElement("ClientSyncExtra")

                ' Raw values 0 and 1 are passed, so these element names depend on which
                ' ClientSyncXMLTags members carry those values.
                xmlnodeBankPayment = xmlDoc.CreateNode(XmlNodeType.Element, GetTagName(0), "")
                xmleltClientSync.AppendChild(xmlnodeBankPayment)

                xmlnodeBankReceipt = xmlDoc.CreateNode(XmlNodeType.Element, GetTagName(1), "")
                xmleltClientSync.AppendChild(xmlnodeBankReceipt)

                xmlnodeBankTransfer = xmlDoc.CreateNode(XmlNodeType.Element, GetTagName(ClientSyncXMLTags.BankTransfer), "")
                xmleltClientSync.AppendChild(xmlnodeBankTransfer)

                xmlnodePP = xmlDoc.CreateNode(XmlNodeType.Element, GetTagName(ClientSyncXMLTags.PurchasePayment), "")
                xmleltClientSync.AppendChild(xmlnodePP)

                xmlnodeSR = xmlDoc.CreateNode(XmlNodeType.Element, GetTagName(ClientSyncXMLTags.SalesReceipt), "")
                xmleltClientSync.AppendChild(xmlnodeSR)

                ' The file holds only empty section elements under ClientSyncExtra, and is written
                ' only when sFilename does not exist.
                xmlDoc.AppendChild(xmleltClientSync)

                xmlDoc.Save(sFilename)
            End If

        Catch ex As Exception
            Console.WriteLine("ex.Message: " + ex.Message)
            Throw
        End Try
    End Function


End Class


''' <summary>
''' Sorts ListView items by the text of one subitem column. ascending starts False, so the order is
''' descending until sortAscending is set.
''' </summary>
Public Class ListViewItemComparer
    Implements IComparer

    Private col As Integer
    Private ascending As Boolean

    Public Property sortAscending() As Boolean
        Get
            Return ascending
        End Get

        Set(ByVal value As Boolean)
            ascending = value
        End Set
    End Property


    Public Sub New()
        col = 0
    End Sub

    Public Sub New(ByVal column As Integer)
        col = column
    End Sub

    Public Function Compare(ByVal x As [Object], ByVal y As [Object]) As Integer Implements IComparer.Compare

        If ascending Then
            ' Comparison is by text and culture-aware, so "10" sorts before "9". col must be a
            ' valid subitem index for both items.
            Return [String].Compare(DirectCast(x, ListViewItem).SubItems(col).Text, DirectCast(y, ListViewItem).SubItems(col).Text)
        Else
            ' Descending order swaps the arguments instead of negating the result.
            Return [String].Compare(DirectCast(y, ListViewItem).SubItems(col).Text, DirectCast(x, ListViewItem).SubItems(col).Text)
        End If

    End Function


End Class
