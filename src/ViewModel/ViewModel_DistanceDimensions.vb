' Builds the view model for a distance dimension between two features and computes its nominal
' value from the features' coordinates. The constructor wires the dimension into both features'
' program and view-model collections and fills the referenced features from the dimension command.
' It then calls GetCalculatedNominalsFromFeatures, which reads both feature points, maps them back
' through the current alignment's CAD-to-part matrix, and picks a 3D, single-axis or in-plane
' distance. Feat1 and Feat2 store into the wrapped DistanceDimensionClass, so that object is
' assigned before the features are resolved. ViewModel_DistanceDimensionsClass is an
' MTObservableCollection of these view models.
Imports System.Windows
Imports PCDLRN
Imports Common.Math.WAI
Imports Common.Math
Imports Common.MTObservableCollection

Namespace ViewModel
Public Class ViewModel_DistanceDimensionClass : Inherits ViewModel_DimensionClass

    ''' <summary>
    ''' Order matters: Workplane, DimensionCommand and DistanceDimension are set before the loop and
    ''' the nominal calculation, which both read them. An exception stops construction at that step,
    ''' shows a message box and leaves the object partly filled, including any collection
    ''' registrations already made.
    ''' </summary>
    Sub New(_DistanceDimensionClass As DistanceDimensionClass, _ViewModel_Feature1 As ViewModel_Feature, _ViewModel_Feature2 As ViewModel_Feature, _Enum_Workplane As ENUM_WORKPLANE)
        Try
            ID = _DistanceDimensionClass.ID
            Image = m_Image_DimensionDistance
            Workplane = _Enum_Workplane

            DimensionCommand = _DistanceDimensionClass.DIMENSION_2D3D_DISTANCE

            DistanceDimension = _DistanceDimensionClass

            ' The workspace comes from the first feature only.
            VW_Workspace = _ViewModel_Feature1.VM_Workspace
            VM_Feature1 = _ViewModel_Feature1
            VM_Feature2 = _ViewModel_Feature2

            ' Registers the same dimension with both features: at program level, and in each
            ' feature's dimension and distance-dimension lists. If both arguments refer to one
            ' feature, the dimension is added twice to each list.
            VM_Feature1.PPFeature.DistanceDimensions.Add(_DistanceDimensionClass)
            VM_Feature2.PPFeature.DistanceDimensions.Add(_DistanceDimensionClass)
            VM_Feature1.VM_FeatureInPP.VM_Dimensions.Add(Me)
            VM_Feature2.VM_FeatureInPP.VM_Dimensions.Add(Me)
            VM_Feature1.VM_FeatureInPP.VM_DistanceDimensions.Add(Me)
            VM_Feature2.VM_FeatureInPP.VM_DistanceDimensions.Add(Me)

            ' Referenced features 1 to 3 are queried, and a missing one is skipped. Each command
            ' found is added to ReferencedFeatures. The command with the same ID, looked up in its
            ' parent collection, becomes Feat1, Feat2 or Feat3 according to its position.
            For i = 1 To 3
                Dim cmd As Command = DimensionCommand.GetReferencedFeature(i)
                If Not IsNothing(cmd) Then
                    ReferencedFeatures.Add(cmd)
                    Dim Commands As Commands = cmd.Parent
                    If i = 1 Then
                        ' Goes through the base Feat1 setter, which writes
                        ' DistanceDimension.FeatCommand1 because this object is a distance view
                        ' model.
                        Feat1 = Commands.Item(cmd.ID)
                    ElseIf i = 2 Then
                        Feat2 = Commands.Item(cmd.ID)
                    ElseIf i = 3 Then
                        Feat3 = Commands.Item(cmd.ID)
                    End If
                End If
            Next

            ' The return value is ignored; the result arrives through Nominal.
            GetCalculatedNominalsFromFeatures()


        Catch ex As Exception
            MessageBox.Show(ex.Message, "ViewModel_DistanceDimensionClass - New()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Stored in the wrapped DistanceDimension rather than in a field, so reading it before
    ''' DistanceDimension is set throws NullReferenceException.
    ''' </summary>
    Public Property Feat2 As PCDLRN.Command
        Get
            Return DistanceDimension.FeatCommand2
        End Get
        Set(value As PCDLRN.Command)
            DistanceDimension.FeatCommand2 = value
            OnPropertyChanged("Feat2")
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _Feat3 As PCDLRN.Command
    ''' <summary>
    ''' Unlike Feat1 and Feat2, this is kept only in the view model's own field and not in
    ''' DistanceDimension.
    ''' </summary>
    Public Property Feat3 As PCDLRN.Command
        Get
            Return _Feat3
        End Get
        Set(value As PCDLRN.Command)
            _Feat3 = value
            OnPropertyChanged("Feat3")
        End Set
    End Property

    Private _DistanceDimension As DistanceDimensionClass
    Public Property DistanceDimension As DistanceDimensionClass
        Get
            Return _DistanceDimension
        End Get
        Set(value As DistanceDimensionClass)
            _DistanceDimension = value
        End Set
    End Property

    ''' <summary>
    ''' View models of the two features the distance connects. Only the constructor sets them, and
    ''' the first one supplies the workspace.
    ''' </summary>
    Private _VM_Feature1 As ViewModel_Feature
    Public Property VM_Feature1 As ViewModel_Feature
        Get
            Return _VM_Feature1
        End Get
        Set(value As ViewModel_Feature)
            _VM_Feature1 = value
        End Set
    End Property

    Private _VM_Feature2 As ViewModel_Feature
    Public Property VM_Feature2 As ViewModel_Feature
        Get
            Return _VM_Feature2
        End Get
        Set(value As ViewModel_Feature)
            _VM_Feature2 = value
        End Set
    End Property

    ''' <summary>
    ''' Computes Nominal from the Feat1 and Feat2 points; the returned value is always -1, and the
    ''' result is written to Nominal. Feat1, Feat2 and Workplane must be set first. Errors, such as
    ''' a feature without a FeatureCommand, are shown in a message box and leave Nominal unchanged.
    ''' </summary>
    Private Function GetCalculatedNominalsFromFeatures() As Double
        Dim aValue As Double = -1

        Try


            Dim c As Command = DimensionCommand.Parent
            Dim Commands As Commands = c.Parent
            Dim aEnum_DimPerpParallel As ENUM_DIM_PERP_PARALLEL = DimensionCommand.ParallelPerpendicular

            ' Toggle field of the dimension's command. A value of 1 selects the axis- or
            ' plane-based branches below; any other value selects the straight 3D distance.
            Dim aUseLineCmd As Integer = c.GetToggleValue(ENUM_FIELD_TYPES.USELINECMD_TYPE, 0)
            Dim aPointData1 As PointData = CreateObject("PCDLRN.PointData")
            Dim aPointData2 As PointData = CreateObject("PCDLRN.PointData")

            Dim aFeatCmd As FeatCmd = Feat1.FeatureCommand
            aFeatCmd.GetData(aPointData1, FDATA_TYPES.GEODATA_COORDINATE, FDATA_DATASET.FDATA_TEMP1, FDATA_COORDSYS.COORDSYS_PART, "", ENUM_PLANE_TYPE.MASTER_PLANE)
            aFeatCmd = Feat2.FeatureCommand
            aFeatCmd.GetData(aPointData2, FDATA_TYPES.GEODATA_COORDINATE, FDATA_DATASET.FDATA_TEMP1, FDATA_COORDSYS.COORDSYS_PART, "", ENUM_PLANE_TYPE.MASTER_PLANE)

            ' Set before CurrentAlignment is read. Both points then pass through that alignment's
            ' CADToPartMatrix.TransformDataBack, so every distance below uses the transformed
            ' coordinates.
            Commands.InsertionPointAfter(c)
            With Commands.CurrentAlignment.AlignmentCommand
                .CADToPartMatrix.TransformDataBack(aPointData1, ENUM_TRANSFORMATION_TYPES.CMMTYPE_VECTOR, ENUM_PLANE_TYPE.MASTER_PLANE)
                .CADToPartMatrix.TransformDataBack(aPointData2, ENUM_TRANSFORMATION_TYPES.CMMTYPE_VECTOR, ENUM_PLANE_TYPE.MASTER_PLANE)
            End With

            Dim p1 As New Common.Math.WAI.Point(aPointData1)
            Dim p2 As New Common.Math.WAI.Point(aPointData2)
            Dim p1p2 As Common.Math.WAI.Vector

            Dim aFEAT_CmdText As String


            ' Straight 3D distance, the length of p1 - p2. For example, (0,0,0) and (3,4,12) give
            ' 13.
            If aUseLineCmd <> 1 Then
                p1 = New Common.Math.WAI.Point(aPointData1)
                p2 = New Common.Math.WAI.Point(aPointData2)

                p1p2 = (p1 - p2)
                Nominal = p1p2.Lenght

            Else

                ' The text of the FEAT_3 field at index 3 selects the reference: an axis name, the
                ' ID of Feat2, or anything else.
                aFEAT_CmdText = c.GetText(ENUM_FIELD_TYPES.FEAT_3_TYPE, 3)
                ' Axis cases take the absolute difference of a single coordinate, chosen by the
                ' axis text, the parallel or perpendicular flag, and the workplane; perpendicular
                ' takes the coordinate of the named axis. For example, Y values 2 and 7 give 5. Any
                ' combination without a matching case leaves Nominal at its previous value.
                If aFEAT_CmdText = "XAXIS" Then
                    If aEnum_DimPerpParallel = ENUM_DIM_PERP_PARALLEL.PARALLEL_DIM Then
                        p1 = New Common.Math.WAI.Point(aPointData1)
                        p2 = New Common.Math.WAI.Point(aPointData2)
                        ' XAXIS with PARALLEL_DIM uses Y on X and Z workplanes and Z on Y
                        ' workplanes; for example, on ZPLUS, Y values 1.5 and 4 give 2.5.
                        Select Case Workplane
                            Case ENUM_WORKPLANE.XPLUS, ENUM_WORKPLANE.XMINUS
                                Nominal = System.Math.Abs(p1.Y - p2.Y)
                            Case ENUM_WORKPLANE.YPLUS, ENUM_WORKPLANE.YMINUS
                                Nominal = System.Math.Abs(p1.Z - p2.Z)
                            Case ENUM_WORKPLANE.ZPLUS, ENUM_WORKPLANE.ZMINUS
                                Nominal = System.Math.Abs(p1.Y - p2.Y)
                        End Select
                    ElseIf aEnum_DimPerpParallel = ENUM_DIM_PERP_PARALLEL.PERPENDICULAR_DIM Then
                        p1 = New Common.Math.WAI.Point(aPointData1)
                        p2 = New Common.Math.WAI.Point(aPointData2)
                        Select Case Workplane
                            ' XAXIS with PERPENDICULAR_DIM uses the X difference on every
                            ' workplane. The YAXIS and ZAXIS perpendicular branches likewise use Y
                            ' and Z on every workplane.
                            Case ENUM_WORKPLANE.XPLUS, ENUM_WORKPLANE.XMINUS
                                Nominal = System.Math.Abs(p1.X - p2.X)
                            Case ENUM_WORKPLANE.YPLUS, ENUM_WORKPLANE.YMINUS
                                Nominal = System.Math.Abs(p1.X - p2.X)
                            Case ENUM_WORKPLANE.ZPLUS, ENUM_WORKPLANE.ZMINUS
                                Nominal = System.Math.Abs(p1.X - p2.X)
                        End Select
                    End If
                ElseIf aFEAT_CmdText = "YAXIS" Then
                    If aEnum_DimPerpParallel = ENUM_DIM_PERP_PARALLEL.PARALLEL_DIM Then
                        p1 = New Common.Math.WAI.Point(aPointData1)
                        p2 = New Common.Math.WAI.Point(aPointData2)
                        ' YAXIS with PARALLEL_DIM uses Z on X workplanes and X on Y and Z
                        ' workplanes.
                        Select Case Workplane
                            Case ENUM_WORKPLANE.XPLUS, ENUM_WORKPLANE.XMINUS
                                Nominal = System.Math.Abs(p1.Z - p2.Z)
                            Case ENUM_WORKPLANE.YPLUS, ENUM_WORKPLANE.YMINUS
                                Nominal = System.Math.Abs(p1.X - p2.X)
                            Case ENUM_WORKPLANE.ZPLUS, ENUM_WORKPLANE.ZMINUS
                                Nominal = System.Math.Abs(p1.X - p2.X)
                        End Select
                    ElseIf aEnum_DimPerpParallel = ENUM_DIM_PERP_PARALLEL.PERPENDICULAR_DIM Then
                        p1 = New Common.Math.WAI.Point(aPointData1.X, aPointData1.Y, aPointData1.Z)
                        p2 = New Common.Math.WAI.Point(aPointData2.X, aPointData2.Y, aPointData2.Z)
                        Select Case Workplane
                            Case ENUM_WORKPLANE.XPLUS, ENUM_WORKPLANE.XMINUS
                                Nominal = System.Math.Abs(p1.Y - p2.Y)
                            Case ENUM_WORKPLANE.YPLUS, ENUM_WORKPLANE.YMINUS
                                Nominal = System.Math.Abs(p1.Y - p2.Y)
                            Case ENUM_WORKPLANE.ZPLUS, ENUM_WORKPLANE.ZMINUS
                                Nominal = System.Math.Abs(p1.Y - p2.Y)
                        End Select
                    End If
                ElseIf aFEAT_CmdText = "ZAXIS" Then
                    If aEnum_DimPerpParallel = ENUM_DIM_PERP_PARALLEL.PARALLEL_DIM Then
                        p1 = New Common.Math.WAI.Point(aPointData1.X, aPointData1.Y, aPointData1.Z)
                        p2 = New Common.Math.WAI.Point(aPointData2.X, aPointData2.Y, aPointData2.Z)
                        ' ZAXIS with PARALLEL_DIM uses Y on X workplanes and X on Y and Z
                        ' workplanes.
                        Select Case Workplane
                            Case ENUM_WORKPLANE.XPLUS, ENUM_WORKPLANE.XMINUS
                                Nominal = System.Math.Abs(p1.Y - p2.Y)
                            Case ENUM_WORKPLANE.YPLUS, ENUM_WORKPLANE.YMINUS
                                Nominal = System.Math.Abs(p1.X - p2.X)
                            Case ENUM_WORKPLANE.ZPLUS, ENUM_WORKPLANE.ZMINUS
                                Nominal = System.Math.Abs(p1.X - p2.X)
                        End Select
                    ElseIf aEnum_DimPerpParallel = ENUM_DIM_PERP_PARALLEL.PERPENDICULAR_DIM Then
                        p1 = New Common.Math.WAI.Point(aPointData1.X, aPointData1.Y, aPointData1.Z)
                        p2 = New Common.Math.WAI.Point(aPointData2.X, aPointData2.Y, aPointData2.Z)
                        Select Case Workplane
                            Case ENUM_WORKPLANE.XPLUS, ENUM_WORKPLANE.XMINUS
                                Nominal = System.Math.Abs(p1.Z - p2.Z)
                            Case ENUM_WORKPLANE.YPLUS, ENUM_WORKPLANE.YMINUS
                                Nominal = System.Math.Abs(p1.Z - p2.Z)
                            Case ENUM_WORKPLANE.ZPLUS, ENUM_WORKPLANE.ZMINUS
                                Nominal = System.Math.Abs(p1.Z - p2.Z)
                        End Select
                    End If
                ElseIf aFEAT_CmdText = Feat2.ID Then
                    MessageBox.Show("Not yet supported : To Feature " & ID, "ViewModel_DistanceDimensionClass - GetCalculatedNominalsFromFeatures()", MessageBoxButton.OK, MessageBoxImage.Information)
                Else    ' Irgendein Part/Punkt im Raum
                    ' In-plane distance: the coordinate normal to the workplane is set to 0 on
                    ' both points before the length is taken. For example, on ZPLUS, (1,2,5) and
                    ' (4,6,9) become (1,2,0) and (4,6,0), giving 5.
                    Dim p1p2_temp As Common.Math.WAI.Vector = Nothing
                    Dim p1_temp As Common.Math.WAI.Point = Nothing
                    Dim p2_temp As Common.Math.WAI.Point = Nothing
                    p1 = New Common.Math.WAI.Point(aPointData1.X, aPointData1.Y, aPointData1.Z)
                    p2 = New Common.Math.WAI.Point(aPointData2.X, aPointData2.Y, aPointData2.Z)
                    Select Case Workplane
                        Case ENUM_WORKPLANE.XPLUS, ENUM_WORKPLANE.XMINUS
                            p1_temp = New Common.Math.WAI.Point(0.0, p1.Y, p1.Z)
                            p2_temp = New Common.Math.WAI.Point(0.0, p2.Y, p2.Z)
                        Case ENUM_WORKPLANE.YPLUS, ENUM_WORKPLANE.YMINUS
                            p1_temp = New Common.Math.WAI.Point(p1.X, 0.0, p1.Z)
                            p2_temp = New Common.Math.WAI.Point(p2.X, 0.0, p2.Z)
                        Case ENUM_WORKPLANE.ZPLUS, ENUM_WORKPLANE.ZMINUS
                            p1_temp = New Common.Math.WAI.Point(p1.X, p1.Y, 0.0)
                            p2_temp = New Common.Math.WAI.Point(p2.X, p2.Y, 0.0)
                    End Select
                    p1p2_temp = p1_temp - p2_temp
                    Nominal = p1p2_temp.Lenght
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ViewModel_DistanceDimensionClass - GetCalculatedNominalsFromFeatures()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
        Return aValue
    End Function

End Class

Public Class ViewModel_DistanceDimensionsClass : Inherits MTObservableCollection(Of ViewModel_DistanceDimensionClass)

End Class
End Namespace
