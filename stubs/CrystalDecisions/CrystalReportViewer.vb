' Stand-in for the Crystal Reports viewer control (CrystalDecisions.Windows.Forms.CrystalReportViewer).
' Crystal Reports is a report renderer that can't be had here: the viewer shows the report given in
' ReportSource (a report, or a cached report that makes one) as the text ReportDocument.ExportToDisk writes.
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
            RefreshReport()
        End Set
    End Property

    Public Sub RefreshReport()
        Dim rptDoc As CrystalDecisions.CrystalReports.Engine.ReportDocument = TryCast(objFuente, CrystalDecisions.CrystalReports.Engine.ReportDocument)

        If rptDoc Is Nothing AndAlso TypeOf objFuente Is CrystalDecisions.ReportSource.ICachedReport Then
            rptDoc = CType(objFuente, CrystalDecisions.ReportSource.ICachedReport).CreateReport()
        End If
        txtReporte.Text = If(rptDoc Is Nothing, "", rptDoc.Texto_Reporte())
    End Sub
End Class

End Namespace
