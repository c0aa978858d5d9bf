Namespace dllInstServSierra
''' <summary>
''' The Sierra service class under the name the main form declares: it is claseInstServSierra.
''' </summary>
Public Class claInstServSierra
    Inherits JalnoLor.claseInstServSierra
End Class
End Namespace
