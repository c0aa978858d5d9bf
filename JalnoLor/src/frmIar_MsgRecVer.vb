Namespace JalnoLor
''' <summary>
''' Status window in the form of frmIar_MsgConecSql:
''' the report screens keep one ready while the recipes are checked.
''' </summary>
Public Class frmIar_MsgRecVer

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

    End Sub
End Class
End Namespace
