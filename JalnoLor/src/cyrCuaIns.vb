Namespace JalnoLor
'''<summary>
'''The “cyrCuaIns” report.
'''</summary>
Public Class cyrCuaIns
    Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

    ''' <summary>
    ''' The constructor sets no parameter values. All eleven parameters exposed below are left for
    ''' the caller to fill before the report runs.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    
    ''' <summary>
    ''' Get the name of embedded .rpt file.
    ''' </summary>
    ''' <value>Name of the .rpt file.</value>
    ''' <remarks>Either set the ReportSource property with this string, or Load this string.</remarks>
    Public Overrides Property ResourceName() As String
        Get
            ' The setter discards its value, so this name is fixed. It has to stay the same as the
            ' .rpt file embedded in the assembly.
            Return "cyrCuaIns.rpt"
        End Get
        Set
            ' Do nothing
        End Set
    End Property
    
    ''' <summary>
    ''' Gets a value indicating whether the report uses the new generator.
    ''' </summary>
    ''' <value>Always <c>true</c>.</value>
    Public Overrides Property NewGenerator() As Boolean
        Get
            ' Always true. Values assigned to this property are ignored.
            Return true
        End Get
        Set
            ' Do nothing
        End Set
    End Property

    ''' <summary>
    ''' Gets the fully qualified name of the embedded .rpt file.
    ''' </summary>
    ''' <value>The full name of original report source.</value>
    ''' <remarks><para> The FullResourceName has the format like "Namespace.ResourceName"</para></remarks>
    Public Overrides Property FullResourceName() As String
        Get
            ' The report layout is matched by this exact string, including the JalnoLor namespace
            ' prefix. If the namespace, the class or the .rpt file is renamed without changing
            ' this value, the name no longer matches the embedded resource.
            Return "JalnoLor.cyrCuaIns.rpt"
        End Get
        Set
            ' Do nothing
        End Set
    End Property
    
    '''<summary>
    '''Returns the Section object represented by the PH section in this report definition.
    '''</summary>
    <System.ComponentModel.Browsable(false), System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property Section1() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            ' Sections are fetched by position, not by name. Section1 to Section5 map to positions
            ' 0 to 4, in the order PH, GH1, D, F, GF1. Adding, removing or moving a section in the
            ' .rpt changes what each of these properties returns.
            Return Me.ReportDefinition.Sections(0)
        End Get
    End Property
    
    '''<summary>
    '''Returns the Section object represented by the GH1 section in this report definition.
    '''</summary>
    <System.ComponentModel.Browsable(false), System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property Section2() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(1)
        End Get
    End Property
    
    '''<summary>
    '''Returns the Section object represented by the D section in this report definition.
    '''</summary>
    <System.ComponentModel.Browsable(false), System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property Section3() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(2)
        End Get
    End Property
    
    '''<summary>
    '''Returns the Section object represented by the F section in this report definition.
    '''</summary>
    <System.ComponentModel.Browsable(false), System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property Section4() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(3)
        End Get
    End Property
    
    '''<summary>
    '''Returns the Section object represented by the GF1 section in this report definition.
    '''</summary>
    <System.ComponentModel.Browsable(false), System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property Section5() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(4)
        End Get
    End Property
    
    '''<summary>
    '''Returns the Parameter Field Definition object represented by the NombreEmpresa parameter field.
    '''</summary>
    <System.ComponentModel.Browsable(false), System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property Parameter_NombreEmpresa() As CrystalDecisions.Shared.IParameterField
        Get
            ' Parameters are also fetched by position. Indexes 0 to 10 follow this order:
            ' NombreEmpresa, Tipo, Grupo, NombreGrupo, Sup, Cat, Sub, Plu, Filtro, Porc, FecVta.
            ' The parameter order in the .rpt must stay the same, or each property hands back a
            ' different parameter than its name says.
            Return Me.DataDefinition.ParameterFields(0)
        End Get
    End Property
    
    '''<summary>
    '''Returns the Parameter Field Definition object represented by the Tipo parameter field.
    '''</summary>
    <System.ComponentModel.Browsable(false), System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property Parameter_Tipo() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(1)
        End Get
    End Property
    
    '''<summary>
    '''Returns the Parameter Field Definition object represented by the Grupo parameter field.
    '''</summary>
    <System.ComponentModel.Browsable(false), System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property Parameter_Grupo() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(2)
        End Get
    End Property
    
    '''<summary>
    '''Returns the Parameter Field Definition object represented by the NombreGrupo parameter field.
    '''</summary>
    <System.ComponentModel.Browsable(false), System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property Parameter_NombreGrupo() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(3)
        End Get
    End Property
    
    '''<summary>
    '''Returns the Parameter Field Definition object represented by the Sup parameter field.
    '''</summary>
    <System.ComponentModel.Browsable(false), System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property Parameter_Sup() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(4)
        End Get
    End Property
    
    '''<summary>
    '''Returns the Parameter Field Definition object represented by the Cat parameter field.
    '''</summary>
    <System.ComponentModel.Browsable(false), System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property Parameter_Cat() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(5)
        End Get
    End Property
    
    '''<summary>
    '''Returns the Parameter Field Definition object represented by the Sub parameter field.
    '''</summary>
    <System.ComponentModel.Browsable(false), System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property Parameter_Sub() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(6)
        End Get
    End Property
    
    '''<summary>
    '''Returns the Parameter Field Definition object represented by the Plu parameter field.
    '''</summary>
    <System.ComponentModel.Browsable(false), System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property Parameter_Plu() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(7)
        End Get
    End Property
    
    '''<summary>
    '''Returns the Parameter Field Definition object represented by the Filtro parameter field.
    '''</summary>
    <System.ComponentModel.Browsable(false), System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property Parameter_Filtro() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(8)
        End Get
    End Property
    
    '''<summary>
    '''Returns the Parameter Field Definition object represented by the Porc parameter field.
    '''</summary>
    <System.ComponentModel.Browsable(false), System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property Parameter_Porc() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(9)
        End Get
    End Property
    
    '''<summary>
    '''Returns the Parameter Field Definition object represented by the FecVta parameter field.
    '''</summary>
    <System.ComponentModel.Browsable(false), System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property Parameter_FecVta() As CrystalDecisions.Shared.IParameterField
        Get
            ' FecVta is the last of the eleven parameters, at index 10. A layout with fewer
            ' parameter fields has no entry at this index.
            Return Me.DataDefinition.ParameterFields(10)
        End Get
    End Property
End Class

''' <summary>
''' This component wraps cyrCuaIns as a cacheable report source. Its toolbox icon is the report.bmp
''' resource, looked up against the type that defines ExportOptions.
''' </summary>
<System.Drawing.ToolboxBitmap(GetType(CrystalDecisions.[Shared].ExportOptions), "report.bmp")>  _
Public Class CachedcyrCuaIns
    Inherits System.ComponentModel.Component
    Implements CrystalDecisions.ReportSource.ICachedReport

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Always True. The setter discards its value, so caching cannot be turned off through this
    ''' property.
    ''' </summary>
    Public Overridable Property IsCacheable() As Boolean Implements CrystalDecisions.ReportSource.ICachedReport.IsCacheable
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)
            ' Do nothing
        End Set
    End Property

    ''' <summary>
    ''' Always False, so database logon information is not shared. Assignments are ignored.
    ''' </summary>
    Public Overridable Property ShareDBLogonInfo() As Boolean Implements CrystalDecisions.ReportSource.ICachedReport.ShareDBLogonInfo
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)
            ' Do nothing
        End Set
    End Property

    Public Overridable Property CacheTimeOut() As System.TimeSpan Implements CrystalDecisions.ReportSource.ICachedReport.CacheTimeOut
        Get
            ' Returns the library's default timeout. A value set on this property has no effect.
            Return CrystalDecisions.ReportSource.CachedReportConstants.DEFAULT_TIMEOUT
        End Get
        Set(ByVal Value As System.TimeSpan)
            ' Do nothing
        End Set
    End Property

    ''' <summary>
    ''' Each call builds a new cyrCuaIns. This class keeps no reference to the report it returns.
    ''' </summary>
    Public Overridable Function CreateReport() As CrystalDecisions.CrystalReports.Engine.ReportDocument Implements CrystalDecisions.ReportSource.ICachedReport.CreateReport
        Dim rpt As cyrCuaIns = New cyrCuaIns()
        ' The new report takes the same site as this component, so it belongs to the same
        ' container.
        rpt.Site = Me.Site
        Return rpt
    End Function

    Public Overridable Function GetCustomizedCacheKey(ByVal request As CrystalDecisions.Shared.RequestContext) As String Implements CrystalDecisions.ReportSource.ICachedReport.GetCustomizedCacheKey
        ' No custom key is built, and the request argument is never read. Nothing is returned for
        ' every request.
        Dim key As String = Nothing
        Return key
    End Function
End Class

End Namespace
