' Stand-in for the Crystal Reports viewer control (CrystalDecisions.Windows.Forms.CrystalReportViewer).
' Crystal Reports is a report renderer that can't be had here: the viewer shows the report given in
' ReportSource as the text ReportDocument.ExportToDisk writes.
Namespace CrystalDecisions.Windows.Forms

Public Class CrystalReportViewer
    Inherits System.Windows.Forms.Control

    Private ReadOnly txtReporte As New System.Windows.Forms.TextBox
    Private objFuente As Object

    Public Sub New()
        txtReporte.Multiline = True
        txtReporte.ReadOnly = True
        txtReporte.WordWrap = False
        txtReporte.ScrollBars = System.Windows.Forms.ScrollBars.Both
        txtReporte.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Controls.Add(txtReporte)
    End Sub

    Public Property ReportSource() As Object
        Get
            Return objFuente
        End Get
        Set(ByVal value As Object)
            objFuente = value
            txtReporte.Text = CType(value, CrystalDecisions.CrystalReports.Engine.ReportDocument).Texto_Reporte()
        End Set
    End Property
End Class

End Namespace
