Public Class Bars3VRCalB

End Class
