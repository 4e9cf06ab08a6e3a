Namespace ViewModel
    ''' <summary>
    ''' Members a view binds to for one dimension. Only F9Command and ScaleTransform are read-only,
    ''' so a caller or a binding can replace any other member.
    ''' </summary>
    Public Interface IViewModel_Dimension
        ReadOnly Property F9Command As RelayCommand
        Property ID As String
        Property Image As System.Windows.Media.Imaging.BitmapImage
        Property DimensionCommand As PCDLRN.DimensionCmd
        Property Feat1 As PCDLRN.Command
        ''' <summary>
        ''' A plain List raises no change notice, so a bound view sees added or removed features
        ''' only when the whole list is assigned again.
        ''' </summary>
        Property ReferencedFeatures As List(Of PCDLRN.Command)
        Property IsChangeOn_Dimension As Boolean
        Property IsChangeOn_Dimension_Reason As String
        Property Nominal As Double
        Property VM_Feature As ViewModel_Feature
        Property Workplane As ENUM_WORKPLANE
        Property VW_Workspace As ViewModel_Workspace
        ReadOnly Property ScaleTransform As System.Windows.Media.ScaleTransform
        Property VM_FeatureInPP As ViewModel_FeatureInPP
    End Interface
End Namespace
