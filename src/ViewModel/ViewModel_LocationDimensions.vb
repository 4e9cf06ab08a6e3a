' Builds the view model for a location dimension of one feature. It links the dimension to that
' feature's view models and registers the LocationDimensionClass with the feature's program-level
' location dimensions. The dimension command is taken from DIMENSION_START_LOCATION. The commands
' named by its Feat1 to Feat3 fields are looked up in the command collection and collected as
' ReferencedFeatures.
Imports System.Windows
Imports PCDLRN
Namespace ViewModel
Public Class ViewModel_LocationDimensionClass : Inherits ViewModel_DimensionClass

    ''' <summary>
    ''' VM_FeatureInPP must be set before VM_Feature is read from it, and LocationDimension before
    ''' DimensionCommand. An exception shows a message box and leaves the object partly built.
    ''' </summary>
    Public Sub New(_LocationDimension As LocationDimensionClass, _ViewModel_FeatureInPP As ViewModel_FeatureInPP)
        Try
            Image = m_Image_DimensionLocation

            ID = _LocationDimension.ID
            VM_FeatureInPP = _ViewModel_FeatureInPP

            VM_Feature = VM_FeatureInPP.VM_Feature
            VM_Feature.PPFeature.LocationDimensions.Add(_LocationDimension)
            Me.LocationDimension = _LocationDimension

            DimensionCommand = Me.LocationDimension.DIMENSION_START_LOCATION

            ' 27.08.2016 : Kann eigentlich so nicht mehr funktionieren !!!
            Dim Commands As Commands = DimensionCommand.Parent.Parent

            VW_Workspace = VM_Feature.VM_Workspace

            For i = 1 To 3
                Dim FeatID As String = DimensionCommand.Feat1

                Select Case i
                    Case 1
                        FeatID = DimensionCommand.Feat1
                    Case 2
                        FeatID = DimensionCommand.Feat2
                    Case 3
                        FeatID = DimensionCommand.Feat3
                End Select
                ' Only lookups that return a command are added.
                Dim CmdFromVM As Command = Commands.Item(FeatID)
                If Not IsNothing(CmdFromVM) Then
                    ReferencedFeatures.Add(CmdFromVM)
                End If
            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ViewModel_LocationDimensionClass - New()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

    Private _LocationDimension As LocationDimensionClass
    Public Property LocationDimension As LocationDimensionClass
        Get
            Return _LocationDimension
        End Get
        Set(value As LocationDimensionClass)
            _LocationDimension = value
        End Set
    End Property
End Class

Public Class ViewModel_LocationDimensionsClass

End Class
End Namespace
