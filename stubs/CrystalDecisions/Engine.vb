' Stand-in for the Crystal Reports engine (CrystalDecisions.CrystalReports.Engine). Crystal Reports is a
' report renderer that can't be had here, so this holds only the members the program's report classes
' (cyr*.vb) call. A report keeps the data source and the parameter values it is given;
' ExportToDisk writes them out as plain text (whatever the format asked for) so that a report can be read.
Namespace CrystalDecisions.CrystalReports.Engine

Public Class ReportDocument
    Inherits System.ComponentModel.Component

    Private objDatos As Object
    Private ReadOnly repDef As New ReportDefinition
    Private ReadOnly datDef As New DataDefinition

    Public Overridable Property ResourceName() As String
    Public Overridable Property NewGenerator() As Boolean
    Public Overridable Property FullResourceName() As String

    Public ReadOnly Property ReportDefinition() As ReportDefinition
        Get
            Return repDef
        End Get
    End Property

    Public ReadOnly Property DataDefinition() As DataDefinition
        Get
            Return datDef
        End Get
    End Property

    ' Takes a DataSet or a DataView (a DataView with no table holds no rows).
    Public Sub SetDataSource(ByVal dataSet As Object)
        objDatos = dataSet
    End Sub

    Public Sub SetParameterValue(ByVal name As String, ByVal val As Object)
        datDef.ParameterFields(name).Valor = val
    End Sub

    Public Sub ExportToDisk(ByVal formatType As CrystalDecisions.Shared.ExportFormatType, ByVal fileName As String)
        System.IO.File.WriteAllText(fileName, Texto_Reporte(), System.Text.Encoding.UTF8)
    End Sub

    ' The report as text: its name, each parameter as name=value, then each table's
    ' column names and rows, tab-separated; Windows line ends.
    Friend Function Texto_Reporte() As String
        Dim sbTexto As New System.Text.StringBuilder
        Dim lstVistas As New List(Of DataView)

        sbTexto.AppendLine(If(ResourceName, Me.GetType.Name))
        For Each prmCampo As ParameterFieldDefinition In datDef.ParameterFields.lstCampos
            sbTexto.AppendLine(prmCampo.Name & "=" & Convert.ToString(prmCampo.Valor))
        Next

        If TypeOf objDatos Is DataSet Then
            For Each tabDatos As DataTable In CType(objDatos, DataSet).Tables
                lstVistas.Add(New DataView(tabDatos))
            Next
        ElseIf TypeOf objDatos Is DataView AndAlso CType(objDatos, DataView).Table IsNot Nothing Then
            lstVistas.Add(CType(objDatos, DataView))
        End If

        For Each visDatos As DataView In lstVistas
            Dim strColumnas As New List(Of String)
            For Each colDatos As DataColumn In visDatos.Table.Columns
                strColumnas.Add(colDatos.ColumnName)
            Next
            sbTexto.AppendLine(String.Join(vbTab, strColumnas))
            For Each drvDatos As DataRowView In visDatos
                Dim strValores As New List(Of String)
                For Each objValor As Object In drvDatos.Row.ItemArray
                    strValores.Add(Convert.ToString(objValor))
                Next
                sbTexto.AppendLine(String.Join(vbTab, strValores))
            Next
        Next
        Return sbTexto.ToString().Replace(Environment.NewLine, vbCrLf)
    End Function
End Class

Public Class ReportClass
    Inherits ReportDocument
End Class

' No report layout is loaded here, so a section holds nothing; Sections(n) makes it when first asked.
Public Class Section
End Class

Public Class Sections
    Private ReadOnly lstSecciones As New List(Of Section)

    Default Public ReadOnly Property Item(ByVal index As Integer) As Section
        Get
            Do While lstSecciones.Count <= index
                lstSecciones.Add(New Section)
            Loop
            Return lstSecciones(index)
        End Get
    End Property
End Class

Public Class ReportDefinition
    Private ReadOnly secDef As New Sections

    Public ReadOnly Property Sections() As Sections
        Get
            Return secDef
        End Get
    End Property
End Class

Public Class DataDefinition
    Private ReadOnly prmDef As New ParameterFieldDefinitions

    Public ReadOnly Property ParameterFields() As ParameterFieldDefinitions
        Get
            Return prmDef
        End Get
    End Property
End Class

Public Class ParameterFieldDefinition
    Implements CrystalDecisions.Shared.IParameterField

    Private ReadOnly strNombre As String
    Friend Valor As Object

    Friend Sub New(ByVal strNom As String)
        strNombre = strNom
    End Sub

    Public ReadOnly Property Name() As String Implements CrystalDecisions.Shared.IParameterField.Name
        Get
            Return strNombre
        End Get
    End Property
End Class

' Parameters exist once a value is set by name; by position, in the order they were set.
Public Class ParameterFieldDefinitions
    Friend ReadOnly lstCampos As New List(Of ParameterFieldDefinition)

    Default Public ReadOnly Property Item(ByVal index As Integer) As ParameterFieldDefinition
        Get
            Return lstCampos(index)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal fieldName As String) As ParameterFieldDefinition
        Get
            Dim prmCampo As ParameterFieldDefinition = lstCampos.Find(Function(p) String.Equals(p.Name, fieldName, StringComparison.OrdinalIgnoreCase))
            If prmCampo Is Nothing Then
                prmCampo = New ParameterFieldDefinition(fieldName)
                lstCampos.Add(prmCampo)
            End If
            Return prmCampo
        End Get
    End Property
End Class

End Namespace
