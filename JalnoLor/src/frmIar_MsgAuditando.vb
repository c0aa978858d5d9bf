Namespace JalnoLor
Public Class frmIar_MsgAuditando

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' It shows modelessly, and DoEvents repaints the label before the caller continues.
    ''' </summary>
    Public Overloads Sub Show(ByVal Message As String)
        lblStatus.Text = Message
        Show()
        System.Windows.Forms.Application.DoEvents()
    End Sub

End Class
End Namespace
