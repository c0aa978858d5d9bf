Option Explicit On
Option Strict On
Namespace JalnoLor
''' <summary>
''' Typed wrapper over the embedded cyrLocalizaciones.rpt, report 15 of frmIar_ImpReportes: the list of
''' the locations (frmIar_ConsultarLocs), headed by the company name and the filter in use.
''' </summary>
Public Class cyrLocalizaciones
    Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

    ''' <summary>
    ''' Short name of the embedded report. The setter discards any value, so the name cannot change.
    ''' </summary>
    Public Overrides Property ResourceName() As String
        Get
            Return "cyrLocalizaciones.rpt"
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    ''' <summary>
    ''' Namespace-qualified manifest name used to load cyrLocalizaciones.rpt from the assembly.
    ''' </summary>
    Public Overrides Property FullResourceName() As String
        Get
            Return "JalnoLor.cyrLocalizaciones.rpt"
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    ''' <summary>
    ''' Index 0 must match the report's first parameter field, which holds the company name.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public ReadOnly Property Parameter_NombreEmpresa() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(0)
        End Get
    End Property

    ''' <summary>
    ''' Index 1 is the second parameter field, which holds the filter text.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public ReadOnly Property Parameter_Filtro() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(1)
        End Get
    End Property

End Class
End Namespace
