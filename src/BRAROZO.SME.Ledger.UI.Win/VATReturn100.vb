' Loads a Crystal report layout from the embedded VATReturn100.rpt resource and exposes it as a
' typed class. Callers reach its sections and parameter fields through named properties instead of
' raw indices. Each property is a positional lookup into the ReportDefinition or DataDefinition
' collections that ReportClass fills from the resource. A property name is therefore only correct
' while the element order inside the .rpt file stays the same.
Imports System
Imports System.ComponentModel
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared


''' <summary>
''' Adds no state of its own. Everything it exposes is read from the layout that ReportClass locates
''' through ResourceName.
''' </summary>
Public Class VATReturn100
    Inherits ReportClass

    Public Sub New()
    End Sub

    Public Overrides Property ResourceName() As String
        Get
            ' The setter discards assignments, so this name is fixed. It must match the embedded
            ' resource file name exactly, and renaming the .rpt means changing this string.
            Return "VATReturn100.rpt"
        End Get
        Set(ByVal value As String)
            ' 何もしません
        End Set
    End Property

    ''' <summary>
    ''' These attributes hide the property from the property grid and keep designer-generated code
    ''' from serializing it. The value is computed from the loaded layout, not stored.
    ''' </summary>
    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section1() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(0)
        End Get
    End Property

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section2() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(1)
        End Get
    End Property

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section8() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            ' Section8 sits at index 2, between Section2 and Section3. The numbers in the property
            ' names do not follow index order, so do not assume SectionN is Sections(N-1).
            Return Me.ReportDefinition.Sections(2)
        End Get
    End Property

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section3() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(3)
        End Get
    End Property

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section4() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(4)
        End Get
    End Property

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section5() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(5)
        End Get
    End Property

    ''' <summary>
    ''' Parameter indices follow the order the parameters are declared in this .rpt file. Here that
    ''' runs from pfCompanyName at 0 to pfMode at 6, which is not the order used by every sibling
    ''' VAT report.
    ''' </summary>
    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_pfCompanyName() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(0)
        End Get
    End Property

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_pfTitle() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(1)
        End Get
    End Property

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_pfRangeType() As CrystalDecisions.Shared.IParameterField
        Get
            ' Index 2 is pfRangeType here, but VATReturn101 has pfPrintDate at index 2. Code that
            ' sets parameters by index must not be shared between these report classes.
            Return Me.DataDefinition.ParameterFields(2)
        End Get
    End Property

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_pfRangeStart() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(3)
        End Get
    End Property

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_pfRangeEnd() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(4)
        End Get
    End Property

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_pfPrintDate() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(5)
        End Get
    End Property

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_pfMode() As CrystalDecisions.Shared.IParameterField
        Get
            ' pfMode is the last of seven parameter fields. Inserting a parameter before it in the
            ' layout would shift this index and every one after the insertion point.
            Return Me.DataDefinition.ParameterFields(6)
        End Get
    End Property

End Class
