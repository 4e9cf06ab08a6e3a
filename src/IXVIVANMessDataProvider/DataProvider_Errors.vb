' Get_Errors returns Nothing rather than a collection, so callers must check for Nothing before
' adding errors or iterating over them.
Imports System.Collections.Concurrent
Imports Common.MTObservableCollection

Namespace IXVIVANMessDataProvider
  Public Class DataProvider_Errors

    Public Shared Function Get_Errors() As Common.MTObservableCollection.MTObservableCollection(Of ViewModel.ViewModel_Error)

      Dim obj As Common.MTObservableCollection.MTObservableCollection(Of ViewModel.ViewModel_Error) = Nothing

      Return obj

    End Function

  End Class
End Namespace
