' Wraps the first two sample elements from DataProviderForPP in feature view models tied to the
' shared workspace. Only a NullReferenceException is caught; any other exception passes to the
' caller. Get_VM_Feature returns Nothing.
Imports System.Windows
Imports GalraTix.IXVIVANMessDataProvider
Imports GalraTix.IXVIVANMessData
Imports GalraTix.IXVIVANMessData.BasisData
Imports System

Namespace IXVIVANMessDataProvider
  Public Class DataProvider_VM

    Public Shared Function Get_VM_Features() As GalraTix.ViewModel.ViewModel_Features

      Dim obj As ViewModel.ViewModel_Features = Nothing
      Try

        ' The instance created here is discarded at once and replaced by the provider returned on
        ' the next line.
        Dim objIXVIVANMessElemente_Provider As New DataProviderForPP
        objIXVIVANMessElemente_Provider = DataProviderForPP.GetIXVIVANMessDataForPP()

        ' The collection is created before the indexing below. If the provider is Nothing, the
        ' NullReferenceException is caught and an empty feature collection is returned.
        obj = New ViewModel.ViewModel_Features
        ' Positions 0 and 1 require at least two elements. Any exception from a shorter provider
        ' other than NullReferenceException leaves the method.
        obj.Add(New ViewModel.ViewModel_Feature(objIXVIVANMessElemente_Provider(0), ViewModel.ViewModel_Workspace.Workspace))
        obj.Add(New ViewModel.ViewModel_Feature(objIXVIVANMessElemente_Provider(1), ViewModel.ViewModel_Workspace.Workspace))

      Catch ex As NullReferenceException
        MessageBox.Show(ex.Message, "Get_VM_Features", MessageBoxButton.OK, MessageBoxImage.Warning)
      End Try

      Return obj

    End Function

    Public Shared Function Get_VM_Feature() As GalraTix.ViewModel.ViewModel_Feature

      ' Nothing is returned; no feature view model is created here.
      Dim obj As ViewModel.ViewModel_Feature = Nothing

    Return obj

  End Function

  End Class
End Namespace
