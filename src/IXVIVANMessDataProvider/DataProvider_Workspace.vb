' Get_Workspace returns Nothing; the header data provider instead uses the shared
' ViewModel_Workspace.Workspace.
Namespace IXVIVANMessDataProvider
  Public Class DataProvider_Workspace

    Public Shared Function Get_Workspace() As ViewModel.ViewModel_Workspace
      Dim singleVMWorkspace As ViewModel.ViewModel_Workspace = Nothing

      Return singleVMWorkspace

    End Function

  End Class
End Namespace
