''' <summary>
''' Exposes a report layout as a typed class, so callers can reach its 21 sections and 7 parameter
''' fields by name instead of by number. The resource-name properties give the base report class the
''' name it uses to find the embedded report, and their setters throw away any assigned value. Each
''' section or parameter property reads one fixed position in the base class's
''' ReportDefinition.Sections or DataDefinition.ParameterFields collection. These properties
''' therefore match their names only while the stored layout keeps exactly this order. Eight nested
''' group headers sit at positions 2 to 9 and the detail section at 10, with the matching group
''' footers in reverse order at 11 to 18.
''' </summary>
Public Class sinfBalanzaDeComprobación14
    Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

    ''' <summary>
    ''' The getter builds the name on every read by calling Global.p.a with a fixed numeric
    ''' argument. Nothing is cached, and the empty setter means an assignment has no effect, so
    ''' every instance always reports the same resource name.
    ''' </summary>
    Public Overrides Property ResourceName() As String
        Get
            ' Changing this number changes which resource name is returned, and so which embedded
            ' report the base class tries to load.
            Return Global.p.a(1665440172)
        End Get
        Set(ByVal value As String)
            ' Do nothing
        End Set
    End Property

    ''' <summary>
    ''' Always returns True and discards any assigned value, so this flag cannot be switched off for
    ''' an instance.
    ''' </summary>
    Public Overrides Property NewGenerator() As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            ' Do nothing
        End Set
    End Property

    ''' <summary>
    ''' Works like ResourceName, with a different fixed argument to Global.p.a, and it also ignores
    ''' assignments through its empty setter.
    ''' </summary>
    Public Overrides Property FullResourceName() As String
        Get
            Return Global.p.a(1665440374)
        End Get
        Set(ByVal value As String)
            ' Do nothing
        End Set
    End Property


    ''' <summary>
    ''' These attributes keep the section objects out of designer serialization and out of the
    ''' property browser. The objects belong to the loaded report definition, so the designer must
    ''' not try to save them as state of this class.
    ''' </summary>
    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden), Global.System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property ReportHeaderSection1() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            ' Position 0 is the report header, which comes first in the layout. Every accessor
            ' below depends on the same stored order, so adding or removing a section in the
            ' layout shifts every later index.
            Return Me.ReportDefinition.Sections(0)
        End Get
    End Property

    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden), Global.System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property PageHeaderSection1() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            ' The page header comes second, at position 1, right after the report header.
            Return Me.ReportDefinition.Sections(1)
        End Get
    End Property

    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden), Global.System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property GroupHeaderSection1() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            ' Group headers run from the outermost group down. GroupHeaderSectionN sits at
            ' position N+1, so header 1 is at 2 and header 5, further down, is at 6.
            Return Me.ReportDefinition.Sections(2)
        End Get
    End Property

    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden), Global.System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property GroupHeaderSection2() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(3)
        End Get
    End Property

    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden), Global.System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property GroupHeaderSection3() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(4)
        End Get
    End Property

    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden), Global.System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property GroupHeaderSection4() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            ' Group header 4 is at position 5, following the N+1 rule.
            Return Me.ReportDefinition.Sections(5)
        End Get
    End Property

    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden), Global.System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property GroupHeaderSection5() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(6)
        End Get
    End Property

    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden), Global.System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property GroupHeaderSection6() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(7)
        End Get
    End Property

    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden), Global.System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property GroupHeaderSection7() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            ' Group header 7 is at position 8. The innermost group header, 8, comes next at
            ' position 9.
            Return Me.ReportDefinition.Sections(8)
        End Get
    End Property

    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden), Global.System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property GroupHeaderSection8() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(9)
        End Get
    End Property

    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden), Global.System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property DetailSection1() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            ' The detail section, at position 10, sits between the innermost group header and the
            ' innermost group footer. It is the only section between the header block and the
            ' footer block.
            Return Me.ReportDefinition.Sections(10)
        End Get
    End Property

    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden), Global.System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property GroupFooterSection8() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            ' Footers run in reverse, because the innermost group closes first.
            ' GroupFooterSectionN is at position 19−N, so footer 8 is at 11 and footer 1 is at 18.
            Return Me.ReportDefinition.Sections(11)
        End Get
    End Property

    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden), Global.System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property GroupFooterSection7() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(12)
        End Get
    End Property

    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden), Global.System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property GroupFooterSection6() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(13)
        End Get
    End Property

    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden), Global.System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property GroupFooterSection5() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            ' Footer 5 is at 19−5 = 14, which mirrors header 5 at position 6 around the detail
            ' section.
            Return Me.ReportDefinition.Sections(14)
        End Get
    End Property

    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden), Global.System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property GroupFooterSection4() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(15)
        End Get
    End Property

    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden), Global.System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property GroupFooterSection3() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(16)
        End Get
    End Property

    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden), Global.System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property GroupFooterSection2() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(17)
        End Get
    End Property

    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden), Global.System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property GroupFooterSection1() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            ' The outermost group footer comes last among the group footers, at 18.
            Return Me.ReportDefinition.Sections(18)
        End Get
    End Property

    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden), Global.System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property ReportFooterSection1() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            ' The report footer comes before the page footer here, at 19 and 20. That is the
            ' reverse of the header pair, where the report header at 0 precedes the page header at
            ' 1.
            Return Me.ReportDefinition.Sections(19)
        End Get
    End Property

    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden), Global.System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property PageFooterSection1() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            ' The page footer is the last section, at position 20, so the layout is expected to
            ' hold exactly 21 sections for all these accessors to line up.
            Return Me.ReportDefinition.Sections(20)
        End Get
    End Property

    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden), Global.System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Parameter_ANIO() As CrystalDecisions.Shared.IParameterField
        Get
            ' Parameter fields are looked up by position, not by parameter name. The year
            ' parameter must be first, at index 0. If the parameters in the layout are reordered,
            ' each property silently returns a different parameter than its name says.
            Return Me.DataDefinition.ParameterFields(0)
        End Get
    End Property

    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden), Global.System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Parameter_MES() As CrystalDecisions.Shared.IParameterField
        Get
            ' Index 1 holds the month parameter, so ANIO and MES together sit at the front of the
            ' list.
            Return Me.DataDefinition.ParameterFields(1)
        End Get
    End Property

    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden), Global.System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Parameter_DEPTO() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(2)
        End Get
    End Property

    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden), Global.System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Parameter_CUENTACONTABLE() As CrystalDecisions.Shared.IParameterField
        Get
            ' Index 3 holds the CUENTACONTABLE parameter, after DEPTO at 2.
            Return Me.DataDefinition.ParameterFields(3)
        End Get
    End Property

    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden), Global.System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Parameter_AGRUPAR_COLECTIVAS() As CrystalDecisions.Shared.IParameterField
        Get
            ' The two parameters AGRUPAR_COLECTIVAS and QUITAR_CEROS follow at 4 and 5. Only their
            ' positions are fixed here; their value types and allowed values come from the layout.
            Return Me.DataDefinition.ParameterFields(4)
        End Get
    End Property

    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden), Global.System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Parameter_QUITAR_CEROS() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(5)
        End Get
    End Property

    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden), Global.System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Parameter_NIVEL() As CrystalDecisions.Shared.IParameterField
        Get
            ' NIVEL is the last parameter, at index 6. Inserting a new parameter ahead of it in
            ' the layout would shift its index, so this number would need to change too.
            Return Me.DataDefinition.ParameterFields(6)
        End Get
    End Property

End Class
