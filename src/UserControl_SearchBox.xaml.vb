Partial Public Class UserControl_SearchBox

End Class
