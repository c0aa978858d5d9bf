Namespace JalnoLor
''' <summary>
''' Sums up the reference table after it is loaded: terminals times five-length plus gives the
''' rows expected (modTotReg), modReg the rows registered, and the difference the rows missing.
''' </summary>
Public Class frmIar_MsgTabRef

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

    End Sub

    Private Sub frmIar_MsgTabRef_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblPos.Text = modPos.ToString
        lblPlus.Text = modTotPlus.ToString
        lblTotReg.Text = modTotReg.ToString
        lblReg.Text = modReg.ToString
        lblFal.Text = (modTotReg - modReg).ToString
    End Sub

    Private Sub btnAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAceptar.Click
        Me.Close()
    End Sub
End Class
End Namespace
