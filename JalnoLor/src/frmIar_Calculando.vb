Namespace JalnoLor
''' <summary>
''' Status window in the form of frmIar_MsgConecSql:
''' the report screens keep one ready while they compute.
''' </summary>
Public Class frmIar_Calculando

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

    End Sub
End Class
End Namespace
