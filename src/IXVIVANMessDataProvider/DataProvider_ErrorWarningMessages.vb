' Get_ErrorWarningMessages returns Nothing and creates no view model, so callers must handle a
' Nothing result.
Namespace IXVIVANMessDataProvider
  Public Class DataProvider_ErrorWarningMessages

    Public Shared Function Get_ErrorWarningMessages() As ViewModel.ViewModel_ErrorWarningMessages
      Dim objVMErrorWarningMessages As ViewModel.ViewModel_ErrorWarningMessages = Nothing

      Return objVMErrorWarningMessages

    End Function

  End Class
End Namespace
