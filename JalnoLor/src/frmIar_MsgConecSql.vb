Namespace JalnoLor
Public Class frmIar_MsgConecSql

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' This works like the auditing window: it shows modelessly and DoEvents repaints it before
    ''' returning.
    ''' </summary>
    Public Overloads Sub Show(ByVal Message As String)
        lblStatus.Text = Message
        Show()
        System.Windows.Forms.Application.DoEvents()
    End Sub
End Class
End Namespace
