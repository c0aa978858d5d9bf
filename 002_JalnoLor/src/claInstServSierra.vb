Namespace dllInstServSierra
''' <summary>
''' La clase del servicio Sierra con el nombre con que la declara el menú principal:
''' es claseInstServSierra.
''' </summary>
Public Class claInstServSierra
    Inherits JalnoLor.claseInstServSierra
End Class
End Namespace
