''' <summary>
''' Wraps the embedded Crystal report layout InvoiceListDetailed.rpt as a typed ReportClass and
''' gives named access to its sections and parameter fields. ResourceName tells the base class which
''' embedded report to load. Each property then indexes by position into that loaded definition.
''' CachedInvoiceListDetailed creates instances of it. The four Parameter_ properties expose the
''' fields a caller fills in: company name, print date, contact type and report title.
''' </summary>
Public Class InvoiceListDetailed 
    Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

    Public Sub New() 
        MyBase.New
    End Sub

    ''' <summary>
    ''' The setter ignores its value, so the name stays fixed, and the base class always loads this
    ''' one embedded .rpt file.
    ''' </summary>
    Public Overrides Property ResourceName() As String 
        Get
            Return "InvoiceListDetailed.rpt"
        End Get
        Set
            ' Do nothing
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the property grid and from designer serialization, since the value is read from
    ''' the loaded report definition rather than kept as component state.
    ''' </summary>
    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section1() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(0)
        End Get
    End Property

    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section2() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(1)
        End Get
    End Property

    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section7() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            ' Section7 maps to index 2, not 7. The numbers in these names come from the report
            ' layout, while the index is the section's position, so Section3 to Section5 sit at
            ' indices 3 to 5.
            Return Me.ReportDefinition.Sections(2)
        End Get
    End Property

    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section3() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(3)
        End Get
    End Property

    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section4() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(4)
        End Get
    End Property

    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section5() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(5)
        End Get
    End Property

    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_pfCompanyName() As CrystalDecisions.Shared.IParameterField
        Get
            ' Parameter fields are looked up by position in the report's data definition. If the
            ' .rpt gains, loses or reorders parameters, the indices 0 to 3 here must be changed to
            ' match, or a property will return the wrong field.
            Return Me.DataDefinition.ParameterFields(0)
        End Get
    End Property

    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_pfPrintDate() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(1)
        End Get
    End Property

    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_pfContactType() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(2)
        End Get
    End Property

    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_pfReportTitle() As CrystalDecisions.Shared.IParameterField
        Get
            ' pfReportTitle must stay the fourth parameter of the .rpt for index 3 to reach it.
            Return Me.DataDefinition.ParameterFields(3)
        End Get
    End Property
End Class
