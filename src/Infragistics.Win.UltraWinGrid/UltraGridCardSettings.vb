' Holds a grid band's card-view settings: each property keeps a private field, and its setter
' checks the value and calls NotifyPropChange only when the value really changes. Defaults are
' stated in three places that must agree: the field initializers, the Reset methods and the
' ShouldSerialize methods. GetObjectData writes only the values that differ from those defaults,
' and the deserialization constructor reads them back by name through the property setters. While
' no band is attached, CaptionField is stored without a column check and the Style setter skips
' its width adjustment, so a band should be attached through the public constructor or InitBand
' before those checks are relied on.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Infragistics.Shared
Imports Infragistics.Shared.Serialization


'---------------------------------------------------------------------------------------------
' UltraGridCardSettings
'---------------------------------------------------------------------------------------------
'
<Serializable(), TypeConverter(GetType(ExpandableObjectConverter))> _
Public Class UltraGridCardSettings
	Inherits Infragistics.Shared.SubObjectBase
	Implements ISerializable

	''' <summary>
	''' Constructor used during deserialization.
	''' </summary>
	''' <param name="info"></param>
	''' <param name="context"></param>
	''' <remarks></remarks>
	Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
		' Fields are set to their defaults before Reset runs, so every setter called from Reset
		' sees an unchanged value and raises no change notification.
		Me._captionField = Nothing
		Me._allowLabelSizing = True
		Me._allowSizing = True
		Me._autoFit = False
		Me._captionLines = 1
		Me._labelWidth = Nothing
		Me._maxCardAreaRows = Nothing
		Me._maxCardAreaCols = Nothing
		Me._showCaption = True
		Me._style = Infragistics.Win.UltraWinGrid.CardStyle.MergedLabels
		Me._width = Nothing
		Me._cardScrollbars = UltraWinGrid.CardScrollbars.Horizontal


		Me.Reset()
		' The band stays Nothing during deserialization, so CaptionField is accepted without
		' checking that the column exists; the band is attached later through InitBand.
		Me.band = Nothing

		Dim coll As SerializationInfoEnumerator
		Dim entry As SerializationEntry

		coll = info.GetEnumerator()

		' Each stored entry is matched by name; an entry that was never written keeps its default
		' value.
		Do While (coll.MoveNext())

			entry = coll.Current

			Select Case entry.Name

				Case "AllowLabelSizing"
					' The current property value is passed to DeserializeProperty as the fallback,
					' which is the default value set just above.
					Me.AllowLabelSizing = CType(Utils.DeserializeProperty(entry, GetType(Boolean), Me.AllowLabelSizing), System.Boolean)

				Case "AllowSizing"
					Me.AllowSizing = CType(Utils.DeserializeProperty(entry, GetType(Boolean), Me.AllowSizing), System.Boolean)

				Case "AutoFit"
					Me.AutoFit = CType(Utils.DeserializeProperty(entry, GetType(Boolean), Me.AutoFit), System.Boolean)

				Case "CaptionField"
					Me.CaptionField = CType(Utils.DeserializeProperty(entry, GetType(System.String), Me.CaptionField), System.String)

				Case "CaptionLines"
					Me.CaptionLines = CType(Utils.DeserializeProperty(entry, GetType(System.Int32), Me.CaptionLines), System.Int32)

				Case "LabelWidth"
					Me.LabelWidth = CType(Utils.DeserializeProperty(entry, GetType(System.Int32), Me.LabelWidth), System.Int32)

				Case "MaxCardAreaCols"
					Me.MaxCardAreaCols = CType(Utils.DeserializeProperty(entry, GetType(System.Int32), Me.MaxCardAreaCols), System.Int32)

				Case "MaxCardAreaRows"
					Me.MaxCardAreaRows = CType(Utils.DeserializeProperty(entry, GetType(System.Int32), Me.MaxCardAreaRows), System.Int32)

				Case "ShowCaption"
					Me.ShowCaption = CType(Utils.DeserializeProperty(entry, GetType(System.Boolean), Me.ShowCaption), System.Boolean)

				Case "Style"
					Me.Style = CType(Utils.DeserializeProperty(entry, GetType(Infragistics.Win.UltraWinGrid.CardStyle), Me.Style), Infragistics.Win.UltraWinGrid.CardStyle)

				Case "Width"
					Me.Width = CType(Utils.DeserializeProperty(entry, GetType(System.Int32), Me.Width), System.Int32)

				Case "Tag"
					Me.DeserializeTag(entry)

				Case "CardScrollbars"
					' Unlike the other cases, the fallback here comes from the field rather than
					' the property, though both hold the same value.
					Me.CardScrollbars = CType(Utils.DeserializeProperty(entry, GetType(CardScrollbars), Me._cardScrollbars), CardScrollbars)

				Case Else
					' An unknown entry name only trips a debug assertion; in a release build it is
					' skipped and reading continues with the next entry.
					Debug.Assert(False, "Invalid entry in UltraGridCardSettings de-serialization ctor: " + entry.Name)

			End Select
		Loop

	End Sub

	Private Sub ISerializable_GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData

		' Values are written only when the streaming context carries no object or carries
		' PropertyCategories; for any other context object nothing is written.
		If (context.Context Is Nothing OrElse TypeOf context.Context Is PropertyCategories) Then

			Dim intendedFor As PropertyCategories = If(TypeOf context.Context Is PropertyCategories, CType(context.Context, PropertyCategories), PropertyCategories.All)

			' Each value is written only when its ShouldSerialize check reports a non-default
			' value, so a round trip through the deserialization constructor restores the omitted
			' properties from their defaults.
			If Me.ShouldSerializeAllowLabelSizing() Then
				Utils.SerializeProperty(info, "AllowLabelSizing", Me._allowLabelSizing)
			End If

			If Me.ShouldSerializeAllowSizing() Then
				Utils.SerializeProperty(info, "AllowSizing", Me._allowSizing)
			End If

			If Me.ShouldSerializeAutoFit() Then
				Utils.SerializeProperty(info, "AutoFit", Me._autoFit)
			End If

			If Me.ShouldSerializeCaptionField() Then
				Utils.SerializeProperty(info, "CaptionField", Me._captionField)
			End If

			If Me.ShouldSerializeCaptionLines() Then
				Utils.SerializeProperty(info, "CaptionLines", Me._captionLines)
			End If

			If Me.ShouldSerializeLabelWidth() Then
				Utils.SerializeProperty(info, "LabelWidth", Me._labelWidth)
			End If

			If Me.ShouldSerializeMaxCardAreaCols() Then
				Utils.SerializeProperty(info, "MaxCardAreaCols", Me._maxCardAreaCols)
			End If

			If Me.ShouldSerializeMaxCardAreaRows() Then
				Utils.SerializeProperty(info, "MaxCardAreaRows", Me._maxCardAreaRows)
			End If

			If Me.ShouldSerializeShowCaption() Then
				Utils.SerializeProperty(info, "ShowCaption", Me._showCaption)
			End If

			If Me.ShouldSerializeStyle() Then
				Utils.SerializeProperty(info, "Style", Me._style)
			End If

			If Me.ShouldSerializeWidth() Then
				Utils.SerializeProperty(info, "Width", Me._width)
			End If

			' The property is read here, not the field, but the getter returns the field
			' unchanged.
			If Me.ShouldSerializeCardScrollbars Then
				Utils.SerializeProperty(info, "CardScrollbars", Me.CardScrollbars)
			End If

			Me.SerializeTag(info)

		End If

	End Sub

	Public Sub New(ByVal band As UltraGridBand)
		' The band is assigned before Reset, although the field initializers already hold the
		' defaults, so Reset changes nothing here.
		Me.band = band
		Me.Reset()
	End Sub

	''' <summary>
	''' Attaches the owning band after deserialization or copying, which turns on the CaptionField
	''' column check and the band-dependent getters.
	''' </summary>
	Friend Sub InitBand(ByVal band As UltraGridBand)
		Me.band = band
	End Sub

	''' <summary>
	''' Copies the fields directly, so no setter validation runs and no change notification is
	''' raised; the band is not copied and stays as it is.
	''' </summary>
	Friend Sub InitializeFrom(ByVal source As UltraGridCardSettings, ByVal propertyCategories As PropertyCategories)
		Me._allowLabelSizing = source._allowLabelSizing
		Me._allowSizing = source._allowSizing
		Me._autoFit = source._autoFit
		Me._captionField = source._captionField
		Me._captionLines = source._captionLines
		Me._labelWidth = source._labelWidth
		Me._maxCardAreaCols = source._maxCardAreaCols
		Me._maxCardAreaRows = source._maxCardAreaRows
		Me._showCaption = source._showCaption
		Me._style = source._style
		Me._width = source._width
		Me._cardScrollbars = source._cardScrollbars

		' The tag is copied only when the source has one to write; otherwise this object keeps its
		' own tag.
		If source.ShouldSerializeTag Then
			Me.tagValue = source.Tag
		End If
	End Sub

	''' <summary>
	''' Each reset goes through the property setter, so a value that actually changes raises its
	''' normal notification.
	''' </summary>
	Public Sub Reset()

		Me.ResetAllowLabelSizing()
		Me.ResetAllowSizing()
		Me.ResetAutoFit()
		Me.ResetCaptionField()
		Me.ResetCaptionLines()
		Me.ResetLabelWidth()
		Me.ResetMaxCardAreaCols()
		Me.ResetMaxCardAreaRows()
		Me.ResetShowCaption()
		Me.ResetStyle()
		Me.ResetWidth()
		Me.ResetCardScrollbars()

	End Sub

	Public Sub ResetCardScrollbars()
		Me.CardScrollbars = UltraWinGrid.CardScrollbars.Horizontal
	End Sub

	Public Sub ResetWidth()
		Me.Width = 0
	End Sub

	<EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
	Public Sub ResetStyle()
		Me.Style = Infragistics.Win.UltraWinGrid.CardStyle.MergedLabels
	End Sub

	Public Sub ResetShowCaption()
		Me.ShowCaption = True
	End Sub

	Public Sub ResetMaxCardAreaRows()
		Me.MaxCardAreaRows = 0
	End Sub

	Public Sub ResetMaxCardAreaCols()
		Me.MaxCardAreaCols = 0
	End Sub

	Public Sub ResetLabelWidth()
		Me.LabelWidth = 0
	End Sub

	Public Sub ResetCaptionLines()
		Me.CaptionLines = 1
	End Sub

	Public Sub ResetCaptionField()
		Me.CaptionField = Nothing
	End Sub

	Public Sub ResetAutoFit()
		Me.AutoFit = False
	End Sub

	Public Sub ResetAllowSizing()
		Me.AllowSizing = True
	End Sub

	Public Sub ResetAllowLabelSizing()
		Me.AllowLabelSizing = True
	End Sub

	''' <summary>
	''' Returns True if any property, including Tag, differs from its default, so a caller can skip
	''' writing the whole settings object when nothing was changed.
	''' </summary>
	Protected Friend Function ShouldSerialize() As Boolean
		Return Me.ShouldSerializeAllowLabelSizing OrElse Me.ShouldSerializeAllowSizing() OrElse _
			Me.ShouldSerializeAutoFit() OrElse Me.ShouldSerializeCaptionField() OrElse _
			Me.ShouldSerializeCaptionLines() OrElse Me.ShouldSerializeLabelWidth() OrElse _
			Me.ShouldSerializeMaxCardAreaCols() OrElse Me.ShouldSerializeMaxCardAreaRows() OrElse _
			Me.ShouldSerializeShowCaption() OrElse Me.ShouldSerializeStyle() OrElse _
			Me.ShouldSerializeTag() OrElse Me.ShouldSerializeWidth() OrElse _
			Me.ShouldSerializeCardScrollbars()
	End Function

	Protected Function ShouldSerializeCardScrollbars() As Boolean
		Return Me._cardScrollbars <> UltraWinGrid.CardScrollbars.Horizontal
	End Function

	Protected Function ShouldSerializeWidth() As Boolean
		' Width and LabelWidth are Integers, so comparing with Nothing means comparing with 0; any
		' nonzero value, negative included, is written.
		Return Me._width <> Nothing
	End Function

	Protected Function ShouldSerializeStyle() As Boolean
		Return Me._style <> Infragistics.Win.UltraWinGrid.CardStyle.MergedLabels
	End Function

	Protected Function ShouldSerializeShowCaption() As Boolean
		Dim defaultValue As Boolean
		defaultValue = True
		Return defaultValue <> Me._showCaption
	End Function

	Protected Function ShouldSerializeMaxCardAreaRows() As Boolean
		' Rows and columns cannot be set below 0, so only a positive limit is written.
		Return Me._maxCardAreaRows > 0
	End Function

	Protected Function ShouldSerializeMaxCardAreaCols() As Boolean
		Return Me._maxCardAreaCols > 0
	End Function

	Protected Function ShouldSerializeLabelWidth() As Boolean
		Return Me._labelWidth <> Nothing
	End Function

	Protected Function ShouldSerializeCaptionLines() As Boolean
		' CaptionLines cannot be set below 1, so only values above the default of 1 are written.
		Return Me._captionLines > 1
	End Function

	Protected Function ShouldSerializeAllowSizing() As Boolean
		Dim defaultValue As Boolean
		defaultValue = True
		Return defaultValue <> Me._allowSizing
	End Function

	Protected Function ShouldSerializeAllowLabelSizing() As Boolean
		Dim defaultValue As Boolean
		defaultValue = True
		Return defaultValue <> Me._allowLabelSizing
	End Function

	Protected Function ShouldSerializeCaptionField() As Boolean
		' Both Nothing and an empty string count as the default, so neither is written.
		Return Not (Me._captionField Is Nothing) AndAlso (Me._captionField.Length > 0)
	End Function

	<LocalizedCategory("LC_Appearance"), _
	 LocalizedDescription("LD_UltraGridCardSettings_P_CaptionField")> _
	Public Property CaptionField() As String
		Get
			' When no caption field has been set, a Compressed card with an attached band falls
			' back to the key of the band's scroll tip column. ShouldSerializeCaptionField checks
			' the field, not this getter, so the fallback key is never written.
			If Me._captionField Is Nothing AndAlso Infragistics.Win.UltraWinGrid.CardStyle.Compressed = Me.Style AndAlso Not Me.band Is Nothing Then

				Dim scrollTipCol As UltraGridColumn = Me.band.ScrollTipCol

				If Not scrollTipCol Is Nothing Then
					Return scrollTipCol.Key
				End If
			End If

			Return _captionField
		End Get
		Set(ByVal Value As String)
			If Not String.Equals(Me._captionField, Value) Then

				' Without a band or layout the column cannot be checked yet
				' 
				If Me.band Is Nothing OrElse Me.band.Layout Is Nothing Then
					Me._captionField = Value
					Return
				End If

				Try
					' If the value is not nothing, make sure the specified column
					' exists in the band
					'
					If Value Is Nothing OrElse Value.Length < 1 OrElse Me.band.Columns.Exists(Value) Then
						Me._captionField = Value
						Me.NotifyPropChange(PropertyIds.CaptionField)
					Else
						Throw New System.ArgumentException(SR.GetString("LER_Exception_315", Value))
					End If
				Catch
					Throw New System.ArgumentException(SR.GetString("LER_Exception_315", Value))
				End Try
			End If
		End Set
	End Property

	<LocalizedCategory("LC_Behavior"), _
	 LocalizedDescription("LD_UltraGridCardSettings_P_AllowLabelSizing")> _
	Public Property AllowLabelSizing() As Boolean
		Get
			Return Me._allowLabelSizing
		End Get
		Set(ByVal Value As Boolean)
			If Value <> Me._allowLabelSizing Then
				Me._allowLabelSizing = Value
				Me.NotifyPropChange(PropertyIds.AllowLabelSizing)
			End If
		End Set
	End Property

	<LocalizedCategory("LC_Behavior"), _
	 LocalizedDescription("LD_UltraGridCardSettings_P_AllowSizing")> _
	Public Property AllowSizing() As Boolean
		Get
			Return Me._allowSizing
		End Get
		Set(ByVal Value As Boolean)
			If Value <> Me._allowSizing Then
				Me._allowSizing = Value
				Me.NotifyPropChange(PropertyIds.AllowSizing)
			End If
		End Set
	End Property

	<LocalizedCategory("LC_Behavior"), _
	 LocalizedDescription("LD_UltraGridCardSettings_P_AutoFit")> _
	Public Property AutoFit() As Boolean
		Get
			Return Me._autoFit
		End Get
		Set(ByVal Value As Boolean)
			If Value <> Me._autoFit Then
				Me._autoFit = Value
				Me.NotifyPropChange(PropertyIds.AutoFit)
			End If
		End Set
	End Property

	<LocalizedCategory("LC_Appearance"), _
	 LocalizedDescription("LD_UltraGridCardSettings_P_CaptionLines")> _
	Public Property CaptionLines() As Integer
		Get
			Return Me._captionLines
		End Get
		Set(ByVal Value As Integer)
			If Value <> Me._captionLines Then
				' Zero and negative line counts are rejected, so a stored CaptionLines value is
				' always at least 1.
				If (Value <= 0) Then
					Throw New System.ArgumentOutOfRangeException(SR.GetString("LE_ArgumentOutOfRangeException_24"), SR.GetString("LE_ArgumentOutOfRangeException_306"))
				End If
				Me._captionLines = Value
				Me.NotifyPropChange(PropertyIds.CaptionLines)
			End If
		End Set
	End Property

	<LocalizedCategory("LC_Appearance"), _
	 LocalizedDescription("LD_UltraGridCardSettings_P_LabelWidth")> _
	Public Property LabelWidth() As Integer
		Get
			Return Me._labelWidth
		End Get
		Set(ByVal Value As Integer)
			If Value <> Me._labelWidth Then
				Me._labelWidth = Value
				Me.NotifyPropChange(PropertyIds.LabelWidth)
			End If
		End Set
	End Property

	<LocalizedCategory("LC_Appearance"), _
	 LocalizedDescription("LD_UltraGridCardSettings_P_MaxCardAreaRows")> _
	Public Property MaxCardAreaRows() As Integer
		Get
			Return Me._maxCardAreaRows
		End Get
		Set(ByVal Value As Integer)
			If Value <> Me._maxCardAreaRows Then
				' Negative values are rejected; 0 is allowed and is the default that is never
				' written.
				If (Value < 0) Then
					Throw New System.ArgumentOutOfRangeException(SR.GetString("LE_ArgumentOutOfRangeException_26"), SR.GetString("LE_ArgumentOutOfRangeException_307"))
				End If
				Me._maxCardAreaRows = Value
				Me.NotifyPropChange(PropertyIds.MaxCardAreaRows)
			End If
		End Set
	End Property

	<LocalizedCategory("LC_Appearance"), _
	 LocalizedDescription("LD_UltraGridCardSettings_P_MaxCardAreaCols")> _
	Public Property MaxCardAreaCols() As Integer
		Get
			Return Me._maxCardAreaCols
		End Get
		Set(ByVal Value As Integer)
			If Value <> Me._maxCardAreaCols Then
				If (Value < 0) Then
					Throw New System.ArgumentOutOfRangeException(SR.GetString("LE_ArgumentOutOfRangeException_28"), SR.GetString("LE_ArgumentOutOfRangeException_308"))
				End If
				Me._maxCardAreaCols = Value
				Me.NotifyPropChange(PropertyIds.MaxCardAreaCols)
			End If
		End Set
	End Property

	<LocalizedCategory("LC_Appearance"), _
	 LocalizedDescription("LD_UltraGridCardSettings_P_ShowCaption")> _
	Public Property ShowCaption() As Boolean
		Get
			' A Compressed resolved style always reports True, whatever was stored; the stored
			' value is still kept and written if it differs from the default.
			If Infragistics.Win.UltraWinGrid.CardStyle.Compressed = Me.StyleResolved Then
				Return True
			End If
			Return Me._showCaption
		End Get
		Set(ByVal Value As Boolean)
			If Value <> Me._showCaption Then
				Me._showCaption = Value
				Me.NotifyPropChange(PropertyIds.ShowCaption)
			End If
		End Set
	End Property

	<LocalizedCategory("LC_Appearance"), _
	 LocalizedDescription("LD_UltraGridCardSettings_P_Width")> _
	Public Property Width() As Integer
		Get
			Return Me._width
		End Get
		Set(ByVal Value As Integer)
			If Value <> Me._width Then
				Me._width = Value
				Me.NotifyPropChange(PropertyIds.Width)
			End If
		End Set
	End Property

	<LocalizedCategory("LC_Behavior"), _
	 LocalizedDescription("LD_UltraGridCardSettings_P_Style")> _
	Public Property Style() As Infragistics.Win.UltraWinGrid.CardStyle
		Get
			Return Me._style
		End Get
		Set(ByVal Value As Infragistics.Win.UltraWinGrid.CardStyle)
			' Undefined enum values are rejected before the comparison, so even a value equal to
			' the current one is checked.
			If [Enum].IsDefined(GetType(CardStyle), Value) = False Then
				Throw New ArgumentException(SR.GetString("LE_ArgumentException_86"))
			End If
			If Me._style <> Value Then
				' When switching to or from merged labels, adjust the
				' width by the label width before the style is changed.
				Debug.Assert(Not Me.band Is Nothing)
				' The width is adjusted only when a band with a layout is attached, the width is
				' nonzero and the band does not use row layout. The band's resolved widths are
				' read while _style still holds the old style. For example, with a resolved card
				' width of 200 and a label width of 80, leaving MergedLabels sets Width to 280,
				' and switching to MergedLabels sets it to 120.
				If Not Me.band Is Nothing AndAlso _
					Not Me.band.Layout Is Nothing AndAlso _
					Me._width <> 0 Then
					If Me.band Is Nothing OrElse Not Me.band.UseRowLayoutResolved Then
						If Infragistics.Win.UltraWinGrid.CardStyle.MergedLabels = Me._style Then
							' Setting the Width property raises its own change notification before
							' the style notification below.
							Me.Width = Me.band.CardWidthResolved + Me.band.CardLabelWidthResolved
						ElseIf CardStyle.MergedLabels = Value Then
							Me.Width = Me.band.CardWidthResolved - Me.band.CardLabelWidthResolved
						End If
					End If
				End If

				Me._style = Value

				Me.NotifyPropChange(PropertyIds.CardStyle, Nothing)
			End If
		End Set
	End Property

	Friend ReadOnly Property StyleResolved() As CardStyle
		Get
			' VariableHeight is reported as StandardLabels when the attached band uses row layout;
			' every other combination returns the stored style unchanged.
			If CardStyle.VariableHeight = Me.Style AndAlso _
				Not Me.band Is Nothing AndAlso _
				Me.band.UseRowLayoutResolved Then

				Return CardStyle.StandardLabels
			End If

			Return Me.Style
		End Get
	End Property


	''' <summary>
	''' Returns or sets the conditions under which scrollbars will be displayed within the card area.
	''' </summary>
	Public Property CardScrollbars() As CardScrollbars
		Get
			Return Me._cardScrollbars
		End Get
		Set(ByVal value As CardScrollbars)
			' The enum value is checked only after it has been found to differ, so setting the
			' current value again never throws.
			If Me._cardScrollbars <> value Then

				If [Enum].IsDefined(GetType(CardScrollbars), value) = False Then
					Throw New System.ComponentModel.InvalidEnumArgumentException("CardScrollbars", CInt(value), GetType(CardScrollbars))
				End If

				Me._cardScrollbars = value
				Me.NotifyPropChange(PropertyIds.CardScrollbars)
			End If
		End Set
	End Property

	Public Overrides Function ToString() As String
		' Always returns an empty string, whatever the settings hold.
		Return String.Empty
	End Function

	' Member variables

	Private band As UltraGridBand
	''' <summary>
	''' These initializers must match the values set in Reset and tested in the ShouldSerialize
	''' methods. Integer fields set to Nothing start at 0.
	''' </summary>
	Private _captionField As String = Nothing
	Private _allowLabelSizing As Boolean = True
	Private _allowSizing As Boolean = True
	Private _autoFit As Boolean = False
	Private _captionLines As Integer = 1
	Private _labelWidth As Integer = Nothing
	Private _maxCardAreaRows As Integer = Nothing
	Private _maxCardAreaCols As Integer = Nothing
	Private _showCaption As Boolean = True
	Private _style As CardStyle = CardStyle.MergedLabels
	Private _width As Integer = Nothing
	Private _cardScrollbars As CardScrollbars = UltraWinGrid.CardScrollbars.Horizontal

End Class
