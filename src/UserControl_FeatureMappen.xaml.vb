Partial Public Class UserControl_FeatureMappen

End Class
