Partial Public Class ctlPIPSmall

End Class
