Public Class Bars3VRPos7

End Class
