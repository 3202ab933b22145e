Public Class Bars3VRCal2

End Class
