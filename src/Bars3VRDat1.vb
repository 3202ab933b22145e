Public Class Bars3VRDat1

End Class
