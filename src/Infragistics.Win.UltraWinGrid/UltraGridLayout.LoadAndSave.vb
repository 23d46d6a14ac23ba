#Region "Imports"

Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports Infragistics.Shared
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinScrollBar

#End Region

#Region "UltraGridLayout"

Partial Public Class UltraGridLayout
    Inherits Infragistics.Shared.KeyedSubObjectBase
    Implements IScrollableRowCountManagerOwner, ICloneable, ISelectionStrategyProvider, ISerializable, IImageListProvider

#Region "Loading And Saving"

#Region "Private Constants"

    Private Const SERIALIZATIONENTRY_KEY As String = "Key"
    Private Const SERIALIZATIONENTRY_TAG As String = "Tag"
    Private Const SERIALIZATIONENTRY_AUTOFITCOLUMNS As String = "AutoFitColumns"
    Private Const SERIALIZATIONENTRY_BORDERSTYLE As String = "BorderStyle"
    Private Const SERIALIZATIONENTRY_BORDERSTYLECAPTION As String = "BorderStyleCaption"
    Private Const SERIALIZATIONENTRY_INTERBANDSPACING As String = "InterBandSpacing"
    Private Const SERIALIZATIONENTRY_MAXCOLSCROLLREGIONS As String = "MaxColScrollRegions"
    Private Const SERIALIZATIONENTRY_MAXROWSCROLLREGIONS As String = "MaxRowScrollRegions"
    Private Const SERIALIZATIONENTRY_NULLTEXT As String = "NullText"
    Private Const SERIALIZATIONENTRY_ROWCONNECTORCOLOR As String = "RowConnectorColor"
    Private Const SERIALIZATIONENTRY_ROWCONNECTORSTYLE As String = "RowConnectorStyle"
    Private Const SERIALIZATIONENTRY_TABNAVIGATION As String = "TabNavigation"
    Private Const SERIALIZATIONENTRY_VIEWSTYLE As String = "ViewStyle"
    Private Const SERIALIZATIONENTRY_VIEWSTYLEBAND As String = "ViewStyleBand"
    Private Const SERIALIZATIONENTRY_SCROLLBARS As String = "Scrollbars"
    Private Const SERIALIZATIONENTRY_APPEARANCES As String = "Appearances"
    Private Const SERIALIZATIONENTRY_ADDNEWBOX As String = "AddNewBox"
    Private Const SERIALIZATIONENTRY_GROUPBYBOX As String = "GroupByBox"
    Private Const SERIALIZATIONENTRY_BANDS As String = "Bands"
    Private Const SERIALIZATIONENTRY_COLSCROLLREGIONS As String = "ColScrollRegions"
    Private Const SERIALIZATIONENTRY_ROWSCROLLREGIONS As String = "RowScrollRegions"
    Private Const SERIALIZATIONENTRY_VALUELISTS As String = "ValueLists"
    Private Const SERIALIZATIONENTRY_OVERRIDE As String = "Override"
    Private Const SERIALIZATIONENTRY_SCROLLBARLOOK As String = "ScrollBarLook"
    Private Const SERIALIZATIONENTRY_MAXBANDDEPTH As String = "MaxBandDepth"
    Private Const SERIALIZATIONENTRY_PRIORITYSCROLLING As String = "PriorityScrolling"
    Private Const SERIALIZATIONENTRY_SCROLLSTYLE As String = "ScrollStyle"
    Private Const SERIALIZATIONENTRY_SUMMARYBUTTONIMAGE As String = "SummaryButtonImage"
    Private Const SERIALIZATIONENTRY_FILTERDROPDOWNBUTTONIMAGE As String = "FilterDropDownButtonImage"
    Private Const SERIALIZATIONENTRY_FILTERDROPDOWNBUTTONIMAGEACTIVE As String = "FilterDropDownButtonImageActive"
    Private Const SERIALIZATIONENTRY_USEFIXEDHEADERS As String = "UseFixedHeaders"
    Private Const SERIALIZATIONENTRY_FIXEDHEADERONIMAGE As String = "FixedHeaderOnImage"
    Private Const SERIALIZATIONENTRY_FIXEDHEADEROFFIMAGE As String = "FixedHeaderOffImage"
    Private Const SERIALIZATIONENTRY_COLUMNSCROLLBARSMALLCHANGE As String = "ColumnScrollbarSmallChange"
    Private Const SERIALIZATIONENTRY_USESCROLLWINDOW As String = "UseScrollWindow"
    Private Const SERIALIZATIONENTRY_SCROLLBOUNDS As String = "ScrollBounds"

#End Region

#Region "Load From Stream/File ( AS BINARY )"

    ''' <summary>
    ''' Method that loads a UltraGridLayout object from a Stream (such as a FileStream object from which 
    ''' the layout object is to be read).
    ''' </summary>
    ''' <param name="stream">The Stream object used to read the grid layout.</param>
    ''' <seealso cref="Load(Stream, PropertyCategories)"/>
    ''' <seealso cref="Load(UltraGridLayout, PropertyCategories)"/>
    ''' <seealso cref="Load(String)"/>
    ''' <seealso cref="Load(String, PropertyCategories)"/>
    ''' <seealso cref="Save(Stream)"/>
    ''' <seealso cref="Save(Stream, PropertyCategories)"/>
    ''' <seealso cref="Save(String)"/>
    ''' <seealso cref="Save(String, PropertyCategories)"/>
    ''' <seealso cref="UltraGrid.DisplayLayout"/>
    Public Sub Load(ByVal stream As Stream)
        Me.Load(stream, PropertyCategories.All)
    End Sub

    ''' <summary>
    ''' Method that Loads a UltraGridLayout object from a file.
    ''' </summary>
    ''' <param name="filename">The name of the file from which the grid layout will be loaded.</param>
    ''' <seealso cref="Load(Stream)"/>
    ''' <seealso cref="Load(Stream, PropertyCategories)"/>
    ''' <seealso cref="Load(UltraGridLayout, PropertyCategories)"/>
    ''' <seealso cref="Load(String, PropertyCategories)"/>
    ''' <seealso cref="Save(String)"/>
    ''' <seealso cref="Save(String, PropertyCategories)"/>
    ''' <seealso cref="UltraGrid.DisplayLayout"/>
    Public Sub Load(ByVal filename As String)
        Dim fileStream As New FileStream(filename, FileMode.Open, FileAccess.Read)
        Try
            Me.Load(fileStream)
        Finally
            fileStream.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Method that loads a UltraGridLayout object, by specifying which property categories of the 
    ''' layout are to be included. This allows for complete control as to what is loaded into the 
    ''' grid.
    ''' </summary>
    ''' <param name="stream">The Stream object used to read the grid layout.</param>
    ''' <param name="propertyCategories">Flags-Enumeration that specifies, which portions of the 
    ''' UltraGridLayout object should be loaded.</param>
    ''' <seealso cref="Load(Stream)"/>
    ''' <seealso cref="Load(UltraGridLayout, PropertyCategories)"/>
    ''' <seealso cref="Load(String)"/>
    ''' <seealso cref="Load(String, PropertyCategories)"/>
    ''' <seealso cref="Save(Stream)"/>
    ''' <seealso cref="Save(Stream, PropertyCategories)"/>
    ''' <seealso cref="Save(String)"/>
    ''' <seealso cref="Save(String, PropertyCategories)"/>
    ''' <seealso cref="UltraGrid.DisplayLayout"/>
    ''' <seealso cref="PropertyCategories"/>
    Public Sub Load(ByVal stream As Stream, ByVal propertyCategories As PropertyCategories)

        If Not stream.CanRead Then
            Throw New ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_181"), Infragistics.Shared.SR.GetString("LE_ArgumentException_334"))
        End If

        Dim formatter As New BinaryFormatter(Nothing, New System.Runtime.Serialization.StreamingContext(System.Runtime.Serialization.StreamingContextStates.Persistence, propertyCategories))
        formatter.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple
        formatter.Binder = New Serialization.Binder

        Dim layout As UltraGridLayout = TryCast(formatter.Deserialize(stream), UltraGridLayout)

        layout.OnDeserializationComplete(False)
        Me.Load(layout, propertyCategories)
    End Sub

    ''' <summary>
    ''' Method that loads a UltraGridLayout object from a file, by specifying which property 
    ''' categories of the layout are to be included. This allows for complete control as to 
    ''' what is loaded into the grid.
    ''' </summary>
    ''' <param name="filename">The name of the file from which the grid layout will be loaded.</param>
    ''' <param name="propertyCategories">Flags-Enumeration that specifies, which portions of the 
    ''' UltraGridLayout object should be loaded.</param>
    ''' <seealso cref="Load(String)"/>
    ''' <seealso cref="Load(Stream)"/>
    ''' <seealso cref="Load(Stream, PropertyCategories)"/>
    ''' <seealso cref="Load(UltraGridLayout, PropertyCategories)"/>
    ''' <seealso cref="Save(Stream)"/>
    ''' <seealso cref="Save(Stream, PropertyCategories)"/>
    '''<seealso cref="Save(String)"/>
    ''' <seealso cref="Save(String, PropertyCategories)"/>
    ''' <seealso cref="UltraGrid.DisplayLayout"/>
    ''' <seealso cref="PropertyCategories"/>
    Public Sub Load(ByVal filename As String, ByVal propertyCategories As PropertyCategories)
        Dim fileStream As New FileStream(filename, FileMode.Open, FileAccess.Read)
        Try
            Me.Load(fileStream, propertyCategories)
        Finally
            fileStream.Close()
        End Try
    End Sub
#End Region ' Load From Stream/File ( AS BINARY )

#Region "Load From Stream/File ( AS XML )"

    ''' <summary>
    ''' Method that loads a UltraGridLayout object in XML format
    ''' </summary>
    ''' <param name="stream">The Stream object used to read the grid layout.</param>
    ''' <seealso cref="LoadFromXml(Stream, PropertyCategories)"/>
    ''' <seealso cref="LoadFromXml(String)"/>
    ''' <seealso cref="LoadFromXml(String, PropertyCategories)"/>
    ''' <seealso cref="Load(UltraGridLayout, PropertyCategories)"/>
    ''' <seealso cref="Load(String)"/>
    ''' <seealso cref="Load(String, PropertyCategories)"/>
    Public Sub LoadFromXml(ByVal stream As Stream)
        Me.LoadFromXml(stream, PropertyCategories.All)
    End Sub

    ''' <summary>
    ''' Method that Loads a UltraGridLayout object in XML format
    ''' </summary>
    ''' <param name="filename">The name of the file from which the grid layout will be loaded.</param>
    ''' <seealso cref="LoadFromXml(Stream)"/>
    ''' <seealso cref="LoadFromXml(Stream, PropertyCategories)"/>
    ''' <seealso cref="LoadFromXml(String, PropertyCategories)"/>
    ''' <seealso cref="Load(UltraGridLayout, PropertyCategories)"/>
    ''' <seealso cref="Load(String)"/>
    ''' <seealso cref="Load(String, PropertyCategories)"/>
    ''' <seealso cref="UltraGrid.DisplayLayout"/>
    Public Sub LoadFromXml(ByVal filename As String)
        Dim fileStream As New FileStream(filename, FileMode.Open, FileAccess.Read)
        Try
            Me.LoadFromXml(fileStream)
        Finally
            fileStream.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Method that loads a UltraGridLayout object in XML format, by specifying which property 
    ''' categories of the layout are to be included. This allows for complete control as to 
    ''' what is loaded into the grid.
    ''' </summary>
    ''' <param name="stream">The Stream object used to read the grid layout.</param>
    ''' <param name="propertyCategories">Flags-Enumeration that specifies, which portions of the 
    ''' UltraGridLayout object should be loaded.</param>
    ''' <seealso cref="LoadFromXml(Stream)"/>
    ''' <seealso cref="LoadFromXml(String)"/>
    ''' <seealso cref="LoadFromXml(String, PropertyCategories)"/>
    ''' <seealso cref="Load(UltraGridLayout, PropertyCategories)"/>
    ''' <seealso cref="Load(String)"/>
    ''' <seealso cref="Load(String, PropertyCategories)"/>
    ''' <seealso cref="UltraGrid.DisplayLayout"/>
    Public Sub LoadFromXml(ByVal stream As Stream, ByVal propertyCategories As PropertyCategories)
        If Not stream.CanRead Then
            Throw New ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_181"), Infragistics.Shared.SR.GetString("LE_ArgumentException_334"))
        End If

        Dim formatter As New SoapFormatter(Nothing, New System.Runtime.Serialization.StreamingContext(System.Runtime.Serialization.StreamingContextStates.Persistence, propertyCategories))
        formatter.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple
        formatter.Binder = New Serialization.Binder

        Dim layout As UltraGridLayout = TryCast(formatter.Deserialize(stream), UltraGridLayout)

        layout.OnDeserializationComplete(False)
        Me.Load(layout, propertyCategories)
    End Sub

    ''' <summary>
    ''' Method that loads a UltraGridLayout object in XML format from a file, 
    ''' by specifying which property categories of the layout are to be included. 
    ''' This allows for complete control as to what is loaded into the grid.
    ''' </summary>
    ''' <param name="filename">The name of the file from which the grid layout will be loaded.</param>
    ''' <param name="propertyCategories">Flags-Enumeration that specifies, which portions of the 
    ''' UltraGridLayout object should be loaded.</param>
    ''' <seealso cref="LoadFromXml(Stream)"/>
    ''' <seealso cref="LoadFromXml(Stream, PropertyCategories)"/>
    ''' <seealso cref="LoadFromXml(String)"/>
    ''' <seealso cref="Load(UltraGridLayout, PropertyCategories)"/>
    ''' <seealso cref="Load(String)"/>
    ''' <seealso cref="Load(String, PropertyCategories)"/>
    ''' <seealso cref="UltraGrid.DisplayLayout"/>
    Public Sub LoadFromXml(ByVal filename As String, ByVal propertyCategories As PropertyCategories)
        Dim fileStream As New FileStream(filename, FileMode.Open, FileAccess.Read)
        Try
            Me.LoadFromXml(fileStream, propertyCategories)
        Finally
            fileStream.Close()
        End Try
    End Sub

#End Region ' Load From Stream/File ( AS XML )

#Region "InitAppearanceHolders"

    Friend Sub InitAppearanceHolders()
        If Not Me._valuelists Is Nothing Then
            Me._valuelists.InitAppearanceHolders()
        End If

        Me.Bands.InitAppearanceHolders()
    End Sub

#End Region ' InitAppearanceHolders

#Region "Load From UltraGridLayout"

    ''' <summary>
    ''' Loads the layout from an existing UltraGridLayout. This allows the initialization of 
    ''' portions of one grid layout from another.
    ''' </summary>
    ''' <param name="newLayout">The UltraGridLayout object from which the new layout will be initialized.</param>
    ''' <param name="propertyCategories">Flags-Enumeration that specifies, which portions of the UltraGridLayout object should be loaded.</param>
    ''' <seealso cref="Load(Stream)"/>
    ''' <seealso cref="Load(Stream, PropertyCategories)"/>
    ''' <seealso cref="Load(String)"/>
    ''' <seealso cref="Load(String, PropertyCategories)"/>
    ''' <seealso cref="Save(Stream)"/>
    ''' <seealso cref="Save(Stream, PropertyCategories)"/>
    ''' <seealso cref="Save(String)"/>
    ''' <seealso cref="Save(String, PropertyCategories)"/>
    ''' <seealso cref="UltraGrid.DisplayLayout"/>
    ''' <seealso cref="UltraGrid.CopyFrom"/>
    ''' <seealso cref="UltraGridLayout.CloneLayout"/>
    ''' <seealso cref="UltraGrid.CloneLayout"/>
    ''' <seealso cref="PropertyCategories"/>
    Public Sub Load(ByVal newLayout As UltraGridLayout, ByVal propertyCategories As PropertyCategories)
        Me.CopyFrom(newLayout, propertyCategories)
    End Sub

#End Region 'Load From UltraGridLayout

#Region "Save To Stream/File ( AS BINARY )"

    ''' <summary>
    ''' Method that saves a UltraGridLayout object to a Stream (such as a FileStream object to which 
    ''' the layout object is to be written).
    ''' </summary>
    ''' <param name="stream">The Stream object used to write the grid layout.</param>
    ''' <seealso cref="Save(Stream, PropertyCategories)"/>
    ''' <seealso cref="Save(String)"/>
    ''' <seealso cref="Save(String, PropertyCategories)"/>
    ''' <seealso cref="Load(Stream)"/>
    ''' <seealso cref="Load(Stream, PropertyCategories)"/>
    ''' <seealso cref="Load(String)"/>
    ''' <seealso cref="Load(String, PropertyCategories)"/>
    ''' <seealso cref="Load(UltraGridLayout, PropertyCategories)"/>
    Public Sub Save(ByVal stream As Stream)
        Me.Save(stream, PropertyCategories.All)
    End Sub

    ''' <summary>
    ''' Method that saves a UltraGridLayout object to a spcified file.
    ''' </summary>
    ''' <param name="filename">The name of the file to which the grid layout will be saved.</param>
    ''' <seealso cref="Save(Stream)"/>
    ''' <seealso cref="Save(Stream, PropertyCategories)"/>
    ''' <seealso cref="Save(String, PropertyCategories)"/>
    ''' <seealso cref="Load(Stream)"/>
    ''' <seealso cref="Load(Stream, PropertyCategories)"/>
    ''' <seealso cref="Load(String)"/>
    ''' <seealso cref="Load(String, PropertyCategories)"/>
    ''' <seealso cref="Load(UltraGridLayout, PropertyCategories)"/>
    Public Sub Save(ByVal filename As String)
        Dim fileStream As New FileStream(filename, IO.FileMode.Create, IO.FileAccess.Write)
        Try
            Me.Save(fileStream)

        Finally
            fileStream.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Saves the layout of the UltraGridLayout object to the specified stream, based 
    ''' on which properties are specified.
    ''' </summary>
    ''' <param name="stream">The Stream object used to write the grid layout.</param>
    ''' <param name="propertyCategories">Flags-Enumeration that specifies, which portions of the UltraGridLayout object should be saved.</param>
    ''' <seealso cref="Save(Stream)"/>
    '''<seealso cref="Save(String)"/>
    ''' <seealso cref="Save(String, PropertyCategories)"/>
    ''' <seealso cref="Load(Stream)"/>
    ''' <seealso cref="Load(Stream, PropertyCategories)"/>
    ''' <seealso cref="Load(String)"/>
    ''' <seealso cref="Load(String, PropertyCategories)"/>
    ''' <seealso cref="Load(UltraGridLayout, PropertyCategories)"/>
    ''' <seealso cref="PropertyCategories"/>
    Public Sub Save(ByVal stream As Stream, ByVal propertyCategories As PropertyCategories)
        If Not stream.CanWrite Then
            Throw New ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_181"), Infragistics.Shared.SR.GetString("LE_ArgumentException_183"))
        End If

        Dim formatter As New BinaryFormatter(Nothing, New System.Runtime.Serialization.StreamingContext(System.Runtime.Serialization.StreamingContextStates.Persistence, propertyCategories))
        formatter.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple
        formatter.Serialize(stream, Me)
    End Sub

    ''' <summary>
    ''' Saves the layout of the UltraGridLayout object to a specified file, based 
    ''' on which properties are specified.
    ''' </summary>
    ''' <param name="filename">The name of the file to which the grid layout will be saved.</param>
    ''' <param name="propertyCategories">Flags-Enumeration that specifies, which portions of the UltraGridLayout object should be saved.</param>
    ''' <seealso cref="Save(Stream)"/>
    ''' <seealso cref="Save(Stream, PropertyCategories)"/>
    '''<seealso cref="Save(String)"/>
    ''' <seealso cref="Load(Stream)"/>
    ''' <seealso cref="Load(Stream, PropertyCategories)"/>
    ''' <seealso cref="Load(String)"/>
    ''' <seealso cref="Load(String, PropertyCategories)"/>
    ''' <seealso cref="Load(UltraGridLayout, PropertyCategories)"/>
    ''' <seealso cref="PropertyCategories"/>
    Public Sub Save(ByVal filename As String, ByVal propertyCategories As PropertyCategories)
        Dim fileStream As New FileStream(filename, IO.FileMode.Create, IO.FileAccess.Write)
        Try
            Me.Save(fileStream, propertyCategories)

        Finally
            fileStream.Close()

        End Try
    End Sub

#End Region ' Save To Stream/File ( AS BINARY )

#Region "Save To Stream/File ( AS XML )"

    ''' <summary>
    ''' Method that writes a UltraGridLayout object in XML format to a 
    ''' specified Stream (such as a FileStream object to which the layout 
    ''' object is to be written).
    ''' </summary>
    ''' <param name="stream">The Stream object used to write the grid layout.</param>
    ''' <seealso cref="SaveAsXml(String)"/>
    ''' <seealso cref="SaveAsXml(stream, PropertyCategories)"/>
    ''' <seealso cref="SaveAsXml(String, PropertyCategories)"/>
    ''' <seealso cref="Load(Stream)"/>
    ''' <seealso cref="Load(Stream, PropertyCategories)"/>
    ''' <seealso cref="Load(String)"/>
    ''' <seealso cref="Load(String, PropertyCategories)"/>
    ''' <seealso cref="Load(UltraGridLayout, PropertyCategories)"/>
    Public Sub SaveAsXml(ByVal stream As Stream)
        Me.SaveAsXml(stream, PropertyCategories.All)
    End Sub

    ''' <summary>
    ''' Method that writes a UltraGridLayout object in XML format to a 
    ''' specified file.
    ''' </summary>
    ''' <param name="filename">The name of the file to which the grid layout will be saved.</param>
    ''' <seealso cref="SaveAsXml(stream)"/>
    ''' <seealso cref="SaveAsXml(stream, PropertyCategories)"/>
    ''' <seealso cref="SaveAsXml(String, PropertyCategories)"/>
    ''' <seealso cref="Load(Stream)"/>
    ''' <seealso cref="Load(Stream, PropertyCategories)"/>
    ''' <seealso cref="Load(String)"/>
    ''' <seealso cref="Load(String, PropertyCategories)"/>
    ''' <seealso cref="Load(UltraGridLayout, PropertyCategories)"/>
    Public Sub SaveAsXml(ByVal filename As String)
        Dim fileStream As New FileStream(filename, IO.FileMode.Create, IO.FileAccess.Write)
        Try
            Me.SaveAsXml(stream:=fileStream, propertyCategories:=PropertyCategories.All)

        Finally
            fileStream.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Saves the layout of the UltraGridLayout object in XML format to the 
    ''' specified stream, based on which properties are specified.
    ''' </summary>
    ''' <param name="stream">The Stream object used to write the grid layout.</param>
    ''' <param name="propertyCategories">Flags-Enumeration that specifies, which portions of the UltraGridLayout object should be saved.</param>
    ''' <seealso cref="SaveAsXml(stream)"/>
    ''' <seealso cref="SaveAsXml(String)"/>
    ''' <seealso cref="SaveAsXml(String, PropertyCategories)"/>
    ''' <seealso cref="Load(Stream)"/>
    ''' <seealso cref="Load(Stream, PropertyCategories)"/>
    ''' <seealso cref="Load(String)"/>
    ''' <seealso cref="Load(String, PropertyCategories)"/>
    ''' <seealso cref="Load(UltraGridLayout, PropertyCategories)"/>
    ''' <seealso cref="PropertyCategories"/>
    Public Sub SaveAsXml(ByVal stream As Stream, ByVal propertyCategories As PropertyCategories)
        If Not stream.CanWrite Then
            Throw New ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_181"), Infragistics.Shared.SR.GetString("LE_ArgumentException_183"))
        End If
        Dim formatter As New SoapFormatter(Nothing, New System.Runtime.Serialization.StreamingContext(System.Runtime.Serialization.StreamingContextStates.Persistence, propertyCategories))
        formatter.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple
        formatter.Serialize(stream, Me)
    End Sub

    ''' <summary>
    ''' Saves the layout of the UltraGridLayout object in XML format to a specified file, 
    ''' based on which properties are specified.
    ''' </summary>
    ''' <param name="filename">The name of the file to which the grid layout will be saved.</param>
    ''' <param name="propertyCategories">Flags-Enumeration that specifies, which portions of the UltraGridLayout object should be saved.</param>
    ''' <seealso cref="SaveAsXml(stream)"/>
    ''' <seealso cref="SaveAsXml(stream, PropertyCategories)"/>
    ''' <seealso cref="SaveAsXml(String)"/>
    ''' <seealso cref="Load(Stream)"/>
    ''' <seealso cref="Load(Stream, PropertyCategories)"/>
    ''' <seealso cref="Load(String)"/>
    ''' <seealso cref="Load(String, PropertyCategories)"/>
    ''' <seealso cref="Load(UltraGridLayout, PropertyCategories)"/>
    ''' <seealso cref="PropertyCategories"/>
    Public Sub SaveAsXml(ByVal filename As String, ByVal propertyCategories As PropertyCategories)
        Dim fileStream As New FileStream(filename, IO.FileMode.Create, IO.FileAccess.Write)
        Try
            Me.SaveAsXml(stream:=fileStream, propertyCategories:=propertyCategories)

        Finally
            fileStream.Close()

        End Try
    End Sub

#End Region ' Save To Stream/File ( AS XML )

#End Region ' Loading And Saving

    Private Sub System_Runtime_Serialization_ISerializable_GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements ISerializable.GetObjectData
        Dim categories As PropertyCategories = If(TypeOf context.Context Is PropertyCategories, DirectCast(context.Context, PropertyCategories), PropertyCategories.All)

        If ShouldSerializeBorderStyle() Then
            Infragistics.Shared.Serialization.Utils.SerializeProperty(info, SERIALIZATIONENTRY_BORDERSTYLE, Me.BorderStyle)
        End If
        If ShouldSerializeKey() Then
            Infragistics.Shared.Serialization.Utils.SerializeProperty(info, SERIALIZATIONENTRY_KEY, Me.Key)
        End If

        MyBase.SerializeTag(info)

        If ShouldSerializeAddNewBox() Then
            Infragistics.Shared.Serialization.Utils.SerializeProperty(info, SERIALIZATIONENTRY_ADDNEWBOX, Me.AddNewBox)
        End If
        If ShouldSerializeAutoFitColumns() Then
            Infragistics.Shared.Serialization.Utils.SerializeProperty(info, SERIALIZATIONENTRY_AUTOFITCOLUMNS, Me._autoFitColumns)
        End If
        If ShouldSerializeGroupByBox() Then
            Infragistics.Shared.Serialization.Utils.SerializeProperty(info, SERIALIZATIONENTRY_GROUPBYBOX, Me.GroupByBox)
        End If
        If ShouldSerializeBorderStyleCaption() Then
            Infragistics.Shared.Serialization.Utils.SerializeProperty(info, SERIALIZATIONENTRY_BORDERSTYLECAPTION, Me.BorderStyleCaption)
        End If
        If (256 And CInt(categories)) <> 0 Then
            If Not Me._appearanceHolders Is Nothing Then
                For i As Integer = 0 To Me._appearanceHolders.Length - 1
                    If Not (Me._appearanceHolders(i) Is Nothing) Then
                        If Me._appearanceHolders(i).ShouldSerialize Then

                            Infragistics.Shared.Serialization.Utils.SerializeProperty(info, i.ToString(), Me._appearanceHolders(i))
                        End If
                    End If
                Next i
            End If
        End If
        If ShouldSerializeInterBandSpacing() Then
            Infragistics.Shared.Serialization.Utils.SerializeProperty(info, SERIALIZATIONENTRY_INTERBANDSPACING, Me.InterBandSpacing)
        End If
        If ShouldSerializeMaxColScrollRegions() Then
            Infragistics.Shared.Serialization.Utils.SerializeProperty(info, SERIALIZATIONENTRY_MAXCOLSCROLLREGIONS, Me.MaxColScrollRegions)
        End If
        If ShouldSerializeMaxRowScrollRegions() Then
            Infragistics.Shared.Serialization.Utils.SerializeProperty(info, SERIALIZATIONENTRY_MAXROWSCROLLREGIONS, Me.MaxRowScrollRegions)
        End If
        If ShouldSerializeOverride() Then
            Infragistics.Shared.Serialization.Utils.SerializeProperty(info, SERIALIZATIONENTRY_OVERRIDE, Me.Override)
        End If
        If ShouldSerializeRowConnectorColor() Then
            Infragistics.Shared.Serialization.Utils.SerializeProperty(info, SERIALIZATIONENTRY_ROWCONNECTORCOLOR, Me.RowConnectorColor)
        End If
        If ShouldSerializeRowConnectorStyle() Then
            Infragistics.Shared.Serialization.Utils.SerializeProperty(info, SERIALIZATIONENTRY_ROWCONNECTORSTYLE, Me.RowConnectorStyle)
        End If
        If ShouldSerializeScrollbars() Then
            Infragistics.Shared.Serialization.Utils.SerializeProperty(info, SERIALIZATIONENTRY_SCROLLBARS, Me.Scrollbars)
        End If
        If ShouldSerializeTabNavigation() Then
            Infragistics.Shared.Serialization.Utils.SerializeProperty(info, SERIALIZATIONENTRY_TABNAVIGATION, Me.TabNavigation)
        End If
        If ShouldSerializeViewStyle() Then
            Infragistics.Shared.Serialization.Utils.SerializeProperty(info, SERIALIZATIONENTRY_VIEWSTYLE, Me.ViewStyle)
        End If
        If ShouldSerializeViewStyleBand() Then
            Infragistics.Shared.Serialization.Utils.SerializeProperty(info, SERIALIZATIONENTRY_VIEWSTYLEBAND, Me.ViewStyleBand)
        End If
        If ShouldSerializeMaxBandDepth() Then
            Infragistics.Shared.Serialization.Utils.SerializeProperty(info, SERIALIZATIONENTRY_MAXBANDDEPTH, Me.MaxBandDepth)
        End If
        If ShouldSerializeScrollStyle() Then
            Infragistics.Shared.Serialization.Utils.SerializeProperty(info, SERIALIZATIONENTRY_SCROLLSTYLE, Me.ScrollStyle)
        End If
        If ShouldSerializePriorityScrolling() Then
            Infragistics.Shared.Serialization.Utils.SerializeProperty(info, SERIALIZATIONENTRY_PRIORITYSCROLLING, Me.PriorityScrolling)
        End If
        If (256 And CInt(categories)) <> 0 Then
            If Me.ShouldSerializeScrollBarLook Then
                Infragistics.Shared.Serialization.Utils.SerializeProperty(info, SERIALIZATIONENTRY_SCROLLBARLOOK, Me.ScrollBarLook)
            End If
        End If

        If ((categories And PropertyCategories.AppearanceCollection) <> 0) Then
            If Me.ShouldSerializeAppearances Then
                Infragistics.Shared.Serialization.Utils.SerializeProperty(info, SERIALIZATIONENTRY_APPEARANCES, Me.Appearances)
            End If
        End If
        If ((categories And PropertyCategories.Bands) <> 0) Then
            If Me.ShouldSerializeBands Then
                Infragistics.Shared.Serialization.Utils.SerializeProperty(info, SERIALIZATIONENTRY_BANDS, Me.Bands)
            End If
        End If
        If ((categories And PropertyCategories.ColScrollRegions) <> 0) Then
            If Me.ShouldSerializeColScrollRegions Then
                Infragistics.Shared.Serialization.Utils.SerializeProperty(info, SERIALIZATIONENTRY_COLSCROLLREGIONS, Me.ColScrollRegions)
            End If
        End If
        If ((categories And PropertyCategories.RowScrollRegions) <> 0) Then
            If Me.ShouldSerializeRowScrollRegions Then
                Infragistics.Shared.Serialization.Utils.SerializeProperty(info, SERIALIZATIONENTRY_ROWSCROLLREGIONS, Me.RowScrollRegions)
            End If
        End If
        If ((categories And PropertyCategories.ValueLists) <> 0) Then
            If Me.ShouldSerializeValueLists Then
                Infragistics.Shared.Serialization.Utils.SerializeProperty(info, SERIALIZATIONENTRY_VALUELISTS, Me.ValueLists)
            End If
        End If
        If ShouldSerializeSummaryButtonImage() Then
            Infragistics.Shared.Serialization.Utils.SerializeProperty(info, SERIALIZATIONENTRY_SUMMARYBUTTONIMAGE, Me.SummaryButtonImage)
        End If
        If ShouldSerializeFilterDropDownButtonImage() Then
            Infragistics.Shared.Serialization.Utils.SerializeProperty(info, SERIALIZATIONENTRY_FILTERDROPDOWNBUTTONIMAGE, Me.FilterDropDownButtonImage)
        End If
        If ShouldSerializeFilterDropDownButtonImageActive() Then
            Infragistics.Shared.Serialization.Utils.SerializeProperty(info, SERIALIZATIONENTRY_FILTERDROPDOWNBUTTONIMAGEACTIVE, Me.FilterDropDownButtonImageActive)
        End If
        If ShouldSerializeUseFixedHeaders() Then
            Infragistics.Shared.Serialization.Utils.SerializeProperty(info, SERIALIZATIONENTRY_USEFIXEDHEADERS, Me._useFixedHeaders)
        End If
        If Me.ShouldSerializeFixedHeaderOnImage Then
            Infragistics.Shared.Serialization.Utils.SerializeProperty(info, SERIALIZATIONENTRY_FIXEDHEADERONIMAGE, Me.FixedHeaderOnImage)
        End If
        If Me.ShouldSerializeFixedHeaderOffImage Then
            Infragistics.Shared.Serialization.Utils.SerializeProperty(info, SERIALIZATIONENTRY_FIXEDHEADEROFFIMAGE, Me.FixedHeaderOffImage)
        End If
        If ShouldSerializeColumnScrollbarSmallChange Then
            Infragistics.Shared.Serialization.Utils.SerializeProperty(info, SERIALIZATIONENTRY_COLUMNSCROLLBARSMALLCHANGE, Me._columnScrollbarSmallChange)
        End If
        If ShouldSerializeUseScrollWindow() Then
            Infragistics.Shared.Serialization.Utils.SerializeProperty(info, SERIALIZATIONENTRY_USESCROLLWINDOW, Me._useScrollWindow)
        End If
        If ShouldSerializeScrollBounds Then
            Infragistics.Shared.Serialization.Utils.SerializeProperty(info, SERIALIZATIONENTRY_SCROLLBOUNDS, Me._scrollBounds)
        End If
    End Sub

    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        Me._appearanceHolders = Nothing

        Me.grid = Nothing
        Me.overrideObj = Nothing
        Me._bands = Nothing
        Me.loadedBands = Nothing
        Me.rows = Nothing
        Me.bandCardViewVersion = 0
        Me._colScrollRegions = Nothing
        Me._rowScrollRegions = Nothing
        Me._valuelists = Nothing
        Me._appearances = Nothing
        Me.selectionStrategyCell = Nothing
        Me.selectionStrategyRow = Nothing
        Me.selectionStrategyGroupByRow = Nothing
        Me.selectionStrategyColumn = Nothing

        Me.element = Nothing

        Me._autoFitColumns = False

        Me.viewStyleImpl = Nothing

        Me.snaking = False

        Me.cachedFontHeight = 0
        Me.cachedBaseFontHeight = 0

        Me.initializingAllSubItems = False

        Me.scrollingColumns = False
        Me.scrollColIntoViewPending = False

        Me.loadedBandsApplied = False

        Me._addNewBox = Nothing
        Me._groupByBox = Nothing

        Me.scrollableRowCountManager = Nothing

        Me.textControlPositionDirty = False

        Me.gettingFirstCell = False

        Me.togglingByKybd = False
        Me.ignoreDataSourePositionChange = False

        Me.scrollRowPositionVersion = 0
        Me.scrollableRowCountVersion = 0

        Me._scrollbarLook = Nothing

        Me.autoSizeCursor = Nothing
        Me.rowAutoSizeCursor = Nothing
        Me.lineUpCursor = Nothing
        Me.lineDownCursor = Nothing

        Me.cellChildElementsCacheVersion = 0

        Me._scrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Deferred

        Me.dontFireCellChangeEvent = False

        ' initialize maxBandDepth fields
        '
        Me._maxBandDepth = UltraGridBand.MAX_BAND_DEPTH
        Me.maxBandDepthCurrentlyEnforced = UltraGridBand.MAX_BAND_DEPTH

        Me.editorWithMask = Nothing
        Me.editorWithText = Nothing
        Me.colorPickerEditor = Nothing
        Me.checkEditor = Nothing
        Me.checkEditorTriState = Nothing
        Me.dateTimeEditor = Nothing
        Me.imageRenderer = Nothing

        Me.embeddableElementBeingEdited = Nothing
        Me.embeddableElementBeingEdited_RowScrollRegion = Nothing
        Me.embeddableElementBeingEdited_ColScrollRegion = Nothing

        Me.cancellingEditOperationFlag = False
        Me.forceExitEditOperationFlag = False

        Me.lastHookedEditor = Nothing

        Me.embeddableEditor_BeforeEnterEditModeEventHandler = Nothing
        Me.embeddableEditor_AfterEnterEditModeEventHandler = Nothing
        Me.embeddableEditor_BeforeExitEditModeEventHandler = Nothing
        Me.embeddableEditor_AfterExitEditModeEventHandler = Nothing
        Me.embeddableEditor_BeforeDropDownEventHandler = Nothing
        Me.embeddableEditor_AfterCloseupEventHandler = Nothing
        Me.embeddableEditor_KeyDownEventHandler = Nothing
        Me.embeddableEditor_KeyUpEventHandler = Nothing
        Me.embeddableEditor_KeyPressEventHandler = Nothing
        Me.embeddableEditor_SelectionChangedEventHandler = Nothing

        Me._priorityScrolling = False

        Me._filterDropDownButtonImage = Nothing
        Me._filterDropDownButtonImageActive = Nothing
        Me.defaultActiveFilterDropDownButtonImage = Nothing
        Me.sigmaImage = Nothing
        Me.filterDropDownButtonImageFromResource = Nothing
        Me.sigmaImageFromResource = Nothing

        Me.cardExpansionImage = Nothing
        Me.cardExpansionImageInverse = Nothing

        Me.rowFiltersVersionNumber = 0

        Me.dontUpdateWhenSelecting = False

        Me.lastAutoSizeEditEventArgs = Nothing

        Me.lastResolvedCellRow = Nothing
        Me.lastResolvedCellColumn = Nothing
        Me.lastResolvedCellAppData = Nothing
        Me.lastResolvedCellFlags = CType(0, AppearancePropFlags)

        Me.in_EnsureDataSourceAttached = False
        Me.dataSourceAttachedAtLeastOnce = False

        Me.retainRowPropertyCategories = RowPropertyCategories.None

        Me.rowLayoutVersion = 0

        Me.isExportLayout = False

        Me.cellGoingIntoEditMode = Nothing
        Me.goingIntoEditModeByMouse = False

        Me._useFixedHeaders = False

        Me._fixedHeaderOnImage = Nothing
        Me._fixedHeaderOffImage = Nothing

        Me.fixedHeaderOnImageFromResource = Nothing
        Me.fixedHeaderOffImageFromResource = Nothing

        Me._columnScrollbarSmallChange = ColScrollRegion.HORIZONTAL_SCROLLBAR_SMALL_CHANGE
        Me._useScrollWindow = Infragistics.Win.UltraWinGrid.UseScrollWindow.Both
        Me._scrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem

        Me.grandVerifyVersion = 0

        Me.drawSequence = 1
        Me.drawing = False

        Me.lastScrollPositionRow = Nothing

        Dim categories As PropertyCategories = If(TypeOf context.Context Is PropertyCategories, DirectCast(context.Context, PropertyCategories), PropertyCategories.All)

        Me.Reset()

        Dim entry As SerializationEntry
        For Each entry In info
            If entry.ObjectType Is GetType(Infragistics.Win.AppearanceHolder) Then
                Dim index As Integer = Integer.Parse(entry.Name)

                Dim apphldr As AppearanceHolder = CType(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(AppearanceHolder), Nothing), AppearanceHolder)
                If Not apphldr Is Nothing AndAlso index >= 0 AndAlso index < Me.AppearanceHolders.Length Then
                    Me.AppearanceHolders(index) = apphldr
                    AddHandler apphldr.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
                End If
            Else
                Select Case entry.Name
                    Case SERIALIZATIONENTRY_KEY
                        Me.Key = CStr(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(String), Me.Key))

                    Case SERIALIZATIONENTRY_TAG
                        MyBase.DeserializeTag(entry)

                    Case SERIALIZATIONENTRY_AUTOFITCOLUMNS
                        Me._autoFitColumns = CBool(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(Boolean), Me._autoFitColumns))

                    Case SERIALIZATIONENTRY_BORDERSTYLE
                        Me.BorderStyle = CType(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(UIElementBorderStyle), Me.BorderStyle), UIElementBorderStyle)

                    Case SERIALIZATIONENTRY_BORDERSTYLECAPTION
                        Me.BorderStyleCaption = CType(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(UIElementBorderStyle), Me.BorderStyleCaption), UIElementBorderStyle)

                    Case SERIALIZATIONENTRY_INTERBANDSPACING
                        Me.InterBandSpacing = CInt(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(Integer), Me.InterBandSpacing))

                    Case SERIALIZATIONENTRY_MAXCOLSCROLLREGIONS
                        Me.MaxColScrollRegions = CInt(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(Integer), Me.MaxColScrollRegions))

                    Case SERIALIZATIONENTRY_MAXROWSCROLLREGIONS
                        Me.MaxRowScrollRegions = CInt(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(Integer), Me.MaxRowScrollRegions))

                    Case SERIALIZATIONENTRY_ROWCONNECTORCOLOR
                        Me.RowConnectorColor = CType(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(System.Drawing.Color), Me.RowConnectorColor), System.Drawing.Color)

                    Case SERIALIZATIONENTRY_ROWCONNECTORSTYLE
                        Me.RowConnectorStyle = CType(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(Infragistics.Win.UltraWinGrid.RowConnectorStyle), Me.RowConnectorStyle), Infragistics.Win.UltraWinGrid.RowConnectorStyle)

                    Case SERIALIZATIONENTRY_TABNAVIGATION
                        Me.TabNavigation = CType(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(Infragistics.Win.UltraWinGrid.TabNavigation), Me.TabNavigation), Infragistics.Win.UltraWinGrid.TabNavigation)

                    Case SERIALIZATIONENTRY_VIEWSTYLE
                        Me.ViewStyle = CType(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(Infragistics.Win.UltraWinGrid.ViewStyle), Me.ViewStyle), Infragistics.Win.UltraWinGrid.ViewStyle)

                    Case SERIALIZATIONENTRY_VIEWSTYLEBAND
                        Me.ViewStyleBand = CType(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(Infragistics.Win.UltraWinGrid.ViewStyleBand), Me.ViewStyleBand), Infragistics.Win.UltraWinGrid.ViewStyleBand)

                    Case SERIALIZATIONENTRY_SCROLLBARS
                        Me.Scrollbars = CType(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(Infragistics.Win.UltraWinGrid.Scrollbars), Me.Scrollbars), Infragistics.Win.UltraWinGrid.Scrollbars)

                    Case SERIALIZATIONENTRY_APPEARANCES
                        If ((categories And PropertyCategories.AppearanceCollection) <> 0) Then
                            Me._appearances = CType(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(AppearancesCollection), Nothing), AppearancesCollection)
                            Me._appearances = CType(entry.Value, AppearancesCollection)
                        End If

                    Case SERIALIZATIONENTRY_ADDNEWBOX
                        Me._addNewBox = CType(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(Infragistics.Win.UltraWinGrid.AddNewBox), Nothing), Infragistics.Win.UltraWinGrid.AddNewBox)

                    Case SERIALIZATIONENTRY_GROUPBYBOX
                        Me._groupByBox = CType(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(Infragistics.Win.UltraWinGrid.GroupByBox), Nothing), Infragistics.Win.UltraWinGrid.GroupByBox)

                    Case SERIALIZATIONENTRY_BANDS
                        If ((categories And PropertyCategories.Bands) <> 0) Then
                            Me._bands = CType(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(BandsCollection), Nothing), BandsCollection)

                        End If

                    Case SERIALIZATIONENTRY_COLSCROLLREGIONS
                        If ((categories And PropertyCategories.ColScrollRegions) <> 0) Then
                            If Not Me._colScrollRegions Is Nothing Then
                                RemoveHandler CType(Me._colScrollRegions, Infragistics.Shared.SubObjectBase).SubObjectPropChanged, AddressOf MyBase.SubObjectPropChangeHandler
                            End If

                            Me._colScrollRegions = CType(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(ColScrollRegionsCollection), Nothing), ColScrollRegionsCollection)

                            If Not Me._colScrollRegions Is Nothing Then
                                AddHandler CType(Me._colScrollRegions, Infragistics.Shared.SubObjectBase).SubObjectPropChanged, AddressOf MyBase.SubObjectPropChangeHandler
                            End If
                        End If


                    Case SERIALIZATIONENTRY_ROWSCROLLREGIONS

                        If ((categories And PropertyCategories.RowScrollRegions) <> 0) Then
                            If Not Me._rowScrollRegions Is Nothing Then
                                RemoveHandler CType(Me._rowScrollRegions, Infragistics.Shared.SubObjectBase).SubObjectPropChanged, AddressOf MyBase.SubObjectPropChangeHandler
                            End If

                            Me._rowScrollRegions = CType(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(RowScrollRegionsCollection), Nothing), RowScrollRegionsCollection)

                            If Not Me._rowScrollRegions Is Nothing Then
                                AddHandler CType(Me._rowScrollRegions, Infragistics.Shared.SubObjectBase).SubObjectPropChanged, AddressOf MyBase.SubObjectPropChangeHandler

                            End If
                        End If

                    Case SERIALIZATIONENTRY_VALUELISTS
                        If ((categories And PropertyCategories.ValueLists) <> 0) Then
                            Me._valuelists = CType(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(Infragistics.Win.ValueListsCollection), Nothing), ValueListsCollection)

                        End If

                    Case SERIALIZATIONENTRY_OVERRIDE
                        Me.overrideObj = CType(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(UltraGridOverride), Nothing), UltraGridOverride)

                    Case SERIALIZATIONENTRY_SCROLLBARLOOK
                        Me._scrollbarLook = CType(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(Infragistics.Win.UltraWinScrollBar.ScrollBarLook), Nothing), Infragistics.Win.UltraWinScrollBar.ScrollBarLook)

                    Case SERIALIZATIONENTRY_MAXBANDDEPTH
                        Me._maxBandDepth = CInt(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(Integer), Me._maxBandDepth))

                    Case SERIALIZATIONENTRY_PRIORITYSCROLLING
                        Me._priorityScrolling = CBool(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(Boolean), Me._priorityScrolling))

                    Case SERIALIZATIONENTRY_SCROLLSTYLE
                        Me._scrollStyle = CType(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(Infragistics.Win.UltraWinGrid.ScrollStyle), Me._scrollStyle), Infragistics.Win.UltraWinGrid.ScrollStyle)

                    Case SERIALIZATIONENTRY_SUMMARYBUTTONIMAGE
                        Me.SummaryButtonImage = CType(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(System.Drawing.Image), Nothing), System.Drawing.Image)

                    Case SERIALIZATIONENTRY_FILTERDROPDOWNBUTTONIMAGE
                        Me.FilterDropDownButtonImage = CType(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(System.Drawing.Image), Nothing), System.Drawing.Image)

                    Case SERIALIZATIONENTRY_FILTERDROPDOWNBUTTONIMAGEACTIVE
                        Me.FilterDropDownButtonImageActive = CType(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(System.Drawing.Image), Nothing), System.Drawing.Image)

                    Case SERIALIZATIONENTRY_USEFIXEDHEADERS
                        Me._useFixedHeaders = CBool(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(Boolean), Me._useFixedHeaders))

                    Case SERIALIZATIONENTRY_FIXEDHEADERONIMAGE
                        Me.FixedHeaderOnImage = CType(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(System.Drawing.Image), Nothing), System.Drawing.Image)

                    Case SERIALIZATIONENTRY_FIXEDHEADEROFFIMAGE
                        Me.FixedHeaderOffImage = CType(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(System.Drawing.Image), Nothing), System.Drawing.Image)

                    Case SERIALIZATIONENTRY_COLUMNSCROLLBARSMALLCHANGE
                        Me._columnScrollbarSmallChange = CInt(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(Integer), Me._columnScrollbarSmallChange))

                    Case SERIALIZATIONENTRY_USESCROLLWINDOW
                        Me._useScrollWindow = CType(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(Infragistics.Win.UltraWinGrid.UseScrollWindow), Me._useScrollWindow), Infragistics.Win.UltraWinGrid.UseScrollWindow)

                    Case SERIALIZATIONENTRY_SCROLLBOUNDS
                        Me._scrollBounds = CType(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(Infragistics.Win.UltraWinGrid.ScrollBounds), Me._scrollBounds), Infragistics.Win.UltraWinGrid.ScrollBounds)
                End Select
            End If
        Next entry

    End Sub

    Private Function System_ICloneable_Clone() As Object Implements ICloneable.Clone
        Dim layout As UltraGridLayout = CType(MyBase.MemberwiseClone(), UltraGridLayout)
        layout.InitializeFrom(Me, PropertyCategories.All)
        Return layout
    End Function

End Class

#End Region
