Namespace JalnoLor
'''<summary>
'''The “cyrCuaInsAlm” report.
'''</summary>
Public Class cyrCuaInsAlm
    Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

    ''' <summary>
    ''' The parameter list is the same as in cyrCuaIns and cyrCuaInsIns, but this layout has seven
    ''' sections instead of five.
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
            ' The setter discards its value. This name has to stay the same as the embedded .rpt
            ' file.
            Return "cyrCuaInsAlm.rpt"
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
            ' The layout is matched by this exact string, namespace prefix included. Renaming the
            ' namespace, the class or the .rpt file without updating this value breaks the match.
            Return "JalnoLor.cyrCuaInsAlm.rpt"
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
            ' Sections are fetched by position, and the property numbers do not follow that
            ' position. Section1 is 0, Section2 is 1, Section6 is 2, Section3 is 3, Section7 is 4,
            ' Section4 is 5 and Section5 is 6. Go by the position in the .rpt, not by the number
            ' in the name.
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
    '''Returns the Section object represented by the Footer1 section in this report definition.
    '''</summary>
    <System.ComponentModel.Browsable(false), System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property Section6() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            ' Footer1 sits at position 2, between GH1 and D. So this property returns the third
            ' section even though its name ends in 6.
            Return Me.ReportDefinition.Sections(2)
        End Get
    End Property
    
    '''<summary>
    '''Returns the Section object represented by the D section in this report definition.
    '''</summary>
    <System.ComponentModel.Browsable(false), System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property Section3() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            ' D is at position 3 here, one place later than in the five-section reports, because
            ' Footer1 comes before it.
            Return Me.ReportDefinition.Sections(3)
        End Get
    End Property
    
    '''<summary>
    '''Returns the Section object represented by the F section in this report definition.
    '''</summary>
    <System.ComponentModel.Browsable(false), System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property Section7() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            ' Position 4 holds the F section. In this layout a second group header, GH1_2, follows
            ' it.
            Return Me.ReportDefinition.Sections(4)
        End Get
    End Property
    
    '''<summary>
    '''Returns the Section object represented by the GH1_2 section in this report definition.
    '''</summary>
    <System.ComponentModel.Browsable(false), System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property Section4() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            ' Section4 returns GH1_2 at position 5 here, while Section4 in cyrCuaIns and
            ' cyrCuaInsIns returns the F section. Code that handles sections across the three
            ' reports cannot rely on property names.
            Return Me.ReportDefinition.Sections(5)
        End Get
    End Property
    
    '''<summary>
    '''Returns the Section object represented by the GF1 section in this report definition.
    '''</summary>
    <System.ComponentModel.Browsable(false), System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property Section5() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            ' GF1 is the last section, at position 6. Removing any section before it in the .rpt
            ' moves it to a lower position.
            Return Me.ReportDefinition.Sections(6)
        End Get
    End Property
    
    '''<summary>
    '''Returns the Parameter Field Definition object represented by the NombreEmpresa parameter field.
    '''</summary>
    <System.ComponentModel.Browsable(false), System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property Parameter_NombreEmpresa() As CrystalDecisions.Shared.IParameterField
        Get
            ' Parameters are fetched by position. Indexes 0 to 10 follow this order:
            ' NombreEmpresa, Tipo, Grupo, NombreGrupo, Sup, Cat, Sub, Plu, Filtro, Porc, FecVta.
            ' The .rpt must keep this order, or each property returns a different parameter.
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
            ' FecVta is the last of the eleven parameters, at index 10.
            Return Me.DataDefinition.ParameterFields(10)
        End Get
    End Property
End Class

''' <summary>
''' This component wraps cyrCuaInsAlm as a cacheable report source. Its toolbox icon is the
''' report.bmp resource, looked up against the type that defines ExportOptions.
''' </summary>
<System.Drawing.ToolboxBitmap(GetType(CrystalDecisions.[Shared].ExportOptions), "report.bmp")>  _
Public Class CachedcyrCuaInsAlm
    Inherits System.ComponentModel.Component
    Implements CrystalDecisions.ReportSource.ICachedReport

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Always True. The setter discards its value, so caching cannot be turned off here.
    ''' </summary>
    Public Overridable Property IsCacheable() As Boolean Implements CrystalDecisions.ReportSource.ICachedReport.IsCacheable
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)
            ' Do nothing
        End Set
    End Property

    Public Overridable Property ShareDBLogonInfo() As Boolean Implements CrystalDecisions.ReportSource.ICachedReport.ShareDBLogonInfo
        Get
            ' Always False, so database logon information is not shared. Assignments are ignored.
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
    ''' Each call builds a new cyrCuaInsAlm, and no instance is kept by this class.
    ''' </summary>
    Public Overridable Function CreateReport() As CrystalDecisions.CrystalReports.Engine.ReportDocument Implements CrystalDecisions.ReportSource.ICachedReport.CreateReport
        Dim rpt As cyrCuaInsAlm = New cyrCuaInsAlm()
        ' The new report takes this component's site, so it belongs to the same container.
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
