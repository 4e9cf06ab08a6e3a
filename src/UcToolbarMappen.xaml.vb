Partial Public Class UcToolbarMappen

End Class
