' Holds the shared view-model state of one measurement-program dimension for a WPF view, and opens
' that dimension's command dialog when F9Command runs. ViewModel_DimensionClass keeps the
' dimension command, its referenced features, nominal value, workplane and image, plus links to
' the feature and workspace view models; most setters raise PropertyChanged. Feat1 and
' IsChangeOn_Dimension test the runtime type and reach into the location or distance model of a
' derived class, so they only take effect in those two subclasses. F9Command starts a
' BackgroundWorker that passes DimensionCommand to bwAsync_DoWork_F9. ViewModel_DimensionsClass is
' a BlockingCollection of these view models that also raises PropertyChanged.
Imports System.ComponentModel
Imports System.Windows
Imports PCDLRN
Imports System.Collections.Concurrent
Imports Common.Math
Imports System.Windows.Media.Imaging
Imports Common.MTObservableCollection

Namespace ViewModel

Public Class ViewModel_DimensionClass : Implements IViewModel_Dimension, INotifyPropertyChanged

#Region "F9Command for ReNominal Datum"

    ''' <summary>
    ''' Worker of the most recent F9 run. It is replaced on each accepted click and checked for
    ''' IsBusy, so a second click during a run does nothing.
    ''' </summary>
    Private i_AsyncWorker As BackgroundWorker

    ''' <summary>
    ''' Runs on the worker's thread, with e.Argument being the DimensionCommand passed to
    ''' RunWorkerAsync. It follows Parent links from the dimension to its command, then to the
    ''' command collection and the PartProgram. It puts the insertion point after the command,
    ''' selects it in the edit window and opens its dialog. A dimension without a parent command is
    ''' skipped without any message. Exceptions are caught and shown here, so they do not arrive as
    ''' e.Error in the completed handler.
    ''' </summary>
    Public Sub bwAsync_DoWork_F9(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        Try
            Dim Arg_DimCommand As DimensionCmd = e.Argument
            Dim cmd As Command = Arg_DimCommand.Parent
            If Not IsNothing(cmd) Then
                Dim Commands As Commands = cmd.Parent
                Dim mEW As EditWindow = CType(Commands.Parent, PartProgram).EditWindow
                Commands.InsertionPointAfter(cmd)
                mEW.SelectCommand()
                cmd.Dialog()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "bwAsync_DoWork_F9", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Only an error reported by the worker produces output; cancelled and normal completion take
    ''' no action.
    ''' </summary>
    Public Sub bwAsync_RunWorkerCompleted_F9(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try

            If Not (e.Error Is Nothing) Then
                MessageBox.Show(e.Error.Message)
            ElseIf e.Cancelled Then

            Else

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "bwAsync_RunWorkerCompleted_F9", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    Public Sub bwAsync_ProgressChanged_F9(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs)
    End Sub


    ''' <summary>
    ''' Each call, unless an earlier run is still busy, builds a new BackgroundWorker with its
    ''' handlers and passes DimensionCommand as the argument. DoWork therefore works on the command
    ''' that is current at the moment of the click.
    ''' </summary>
    Private Sub OnClickExecute_ChangeManagerVerify()

        Try
            Trace.Write("OnClickExecute_ChangeManagerVerify")
            Dim aString As String = ID
            ' Guards against overlapping runs: while the previous worker is busy, the click is
            ' ignored rather than queued.
            If i_AsyncWorker IsNot Nothing AndAlso i_AsyncWorker.IsBusy Then
                Exit Sub
            End If
            i_AsyncWorker = New BackgroundWorker

            AddHandler i_AsyncWorker.ProgressChanged, AddressOf bwAsync_ProgressChanged_F9
            AddHandler i_AsyncWorker.RunWorkerCompleted, AddressOf bwAsync_RunWorkerCompleted_F9
            AddHandler i_AsyncWorker.DoWork, AddressOf bwAsync_DoWork_F9
            i_AsyncWorker.WorkerReportsProgress = True

            If (i_AsyncWorker.IsBusy = True) Then
                i_AsyncWorker.CancelAsync()

            Else
                i_AsyncWorker.RunWorkerAsync(DimensionCommand)
            End If

        Catch ex As Exception
            Call GenericExeptionMessage(ex, "F9Command Sub()")
        End Try
    End Sub

    Private _F9Command As RelayCommand
    Public ReadOnly Property F9Command As RelayCommand Implements IViewModel_Dimension.F9Command
        Get
            ' Created on first read and cached. The can-execute predicate always returns True, so
            ' the command is never disabled.
            If _F9Command Is Nothing Then
                _F9Command = New RelayCommand(Sub() OnClickExecute_ChangeManagerVerify(), Function() True)
            End If
            Return _F9Command
        End Get
    End Property
#End Region


#Region "INotifyPropertyChanged Members"
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raises PropertyChanged with the given name; derived classes such as the distance view model
    ''' use it for their own properties too.
    ''' </summary>
    Protected Overridable Overloads Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub

#End Region

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _ID As String
    Public Property ID As String Implements IViewModel_Dimension.ID
        Get
            Return _ID
        End Get
        Set(value As String)
            _ID = value
            OnPropertyChanged("ID")
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _Image As New System.Windows.Media.Imaging.BitmapImage
    Public Property Image As System.Windows.Media.Imaging.BitmapImage Implements IViewModel_Dimension.Image
        Get
            Return _Image
        End Get
        Set(value As System.Windows.Media.Imaging.BitmapImage)
            _Image = value
            OnPropertyChanged("Image")
        End Set
    End Property

    Private _DimensionCommand As PCDLRN.DimensionCmd
    ''' <summary>
    ''' The setter raises no PropertyChanged, so bindings to DimensionCommand do not refresh when it
    ''' is replaced.
    ''' </summary>
    Public Property DimensionCommand As PCDLRN.DimensionCmd Implements IViewModel_Dimension.DimensionCommand
        Get
            Return _DimensionCommand
        End Get
        Set(value As PCDLRN.DimensionCmd)
            _DimensionCommand = value
        End Set
    End Property

    ''' <summary>
    ''' Dispatches on the runtime type: in a location or distance view model the value lives in that
    ''' model's FeatCommand1, so LocationDimension or DistanceDimension must be set before Feat1 is
    ''' read or written. On any other type the getter returns Nothing, and the setter stores nothing
    ''' but still raises PropertyChanged.
    ''' </summary>
    Public Property Feat1 As PCDLRN.Command Implements IViewModel_Dimension.Feat1
        Get
            If TypeOf Me Is ViewModel_LocationDimensionClass Then
                Return CType(Me, ViewModel_LocationDimensionClass).LocationDimension.FeatCommand1
            ElseIf TypeOf Me Is ViewModel_DistanceDimensionClass Then
                Return CType(Me, ViewModel_DistanceDimensionClass).DistanceDimension.FeatCommand1
            Else
                Return Nothing
            End If
        End Get
        Set(value As PCDLRN.Command)
            If TypeOf Me Is ViewModel_LocationDimensionClass Then
                CType(Me, ViewModel_LocationDimensionClass).LocationDimension.FeatCommand1 = value
            End If
            If TypeOf Me Is ViewModel_DistanceDimensionClass Then
                CType(Me, ViewModel_DistanceDimensionClass).DistanceDimension.FeatCommand1 = value
            End If
            OnPropertyChanged("Feat1")
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _ReferencedFeatures As New List(Of PCDLRN.Command)
    ''' <summary>
    ''' Filled by the subclass constructors with the commands the dimension refers to. The getter
    ''' hands out the field's own list instance, so callers' changes affect this view model.
    ''' </summary>
    Public Property ReferencedFeatures As List(Of PCDLRN.Command) Implements IViewModel_Dimension.ReferencedFeatures
        Get
            Return _ReferencedFeatures
        End Get
        Set(value As List(Of PCDLRN.Command))
            _ReferencedFeatures = value
            OnPropertyChanged("ReferencedFeatures")
        End Set
    End Property


    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _IsChangeOn_Dimension As Boolean
    ''' <summary>
    ''' Setting the flag also copies it to IsNeedsUpdate on the underlying location or distance
    ''' model, keeping the two in step; other types keep only the local field.
    ''' </summary>
    Public Property IsChangeOn_Dimension As Boolean Implements IViewModel_Dimension.IsChangeOn_Dimension
        Get
            Return _IsChangeOn_Dimension
        End Get
        Set(value As Boolean)
            _IsChangeOn_Dimension = value
            If TypeOf Me Is ViewModel_LocationDimensionClass Then
                CType(Me, ViewModel_LocationDimensionClass).LocationDimension.IsNeedsUpdate = value
            End If
            If TypeOf Me Is ViewModel_DistanceDimensionClass Then
                CType(Me, ViewModel_DistanceDimensionClass).DistanceDimension.IsNeedsUpdate = value
            End If
            OnPropertyChanged("IsChangeOn_Dimension")
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _IsChangeOn_Dimension_Reason As New List(Of String)
    ''' <summary>
    ''' Works as an accumulating log rather than a plain value: each non-empty assignment appends a
    ''' line, and Nothing or an empty string clears all lines. For example, setting "A" then "B"
    ''' reads back as "A" &amp; vbCrLf &amp; "B", and assigning "" afterwards reads back as an empty
    ''' string. Duplicate lines are kept.
    ''' </summary>
    Public Property IsChangeOn_Dimension_Reason As String Implements IViewModel_Dimension.IsChangeOn_Dimension_Reason
        Get
            Return String.Join(vbCrLf, _IsChangeOn_Dimension_Reason)
        End Get
        Set(value As String)
            If String.IsNullOrEmpty(value) Then
                _IsChangeOn_Dimension_Reason.Clear()
            Else
                _IsChangeOn_Dimension_Reason.Add(value)
            End If
            OnPropertyChanged("IsChangeOn_Dimension_Reason")
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _Nominal As Double
    ''' <summary>
    ''' Set by the subclasses from feature coordinates; the distance view model computes it in
    ''' GetCalculatedNominalsFromFeatures.
    ''' </summary>
    Public Property Nominal As Double Implements IViewModel_Dimension.Nominal
        Get
            Return _Nominal
        End Get
        Set(value As Double)
            _Nominal = value
            OnPropertyChanged("Nominal")
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _VM_Feature As ViewModel_Feature
    Public Property VM_Feature As ViewModel_Feature Implements IViewModel_Dimension.VM_Feature
        Get
            Return _VM_Feature
        End Get
        Set(value As ViewModel_Feature)
            _VM_Feature = value
            OnPropertyChanged("VM_Feature")
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _Workplane As ENUM_WORKPLANE = Nothing
    Public Property Workplane As ENUM_WORKPLANE Implements IViewModel_Dimension.Workplane
        Get
            Return _Workplane
        End Get
        Set(value As ENUM_WORKPLANE)
            _Workplane = value
            OnPropertyChanged("Workplane")
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _VW_Workspace As ViewModel_Workspace
    Public Property VW_Workspace As ViewModel_Workspace Implements IViewModel_Dimension.VW_Workspace
        Get
            Return _VW_Workspace
        End Get
        Set(value As ViewModel_Workspace)
            _VW_Workspace = value
            OnPropertyChanged("VW_Workspace")
        End Set
    End Property

    ''' <summary>
    ''' Passes through the workspace's ScaleTransform, so VW_Workspace must be assigned first or
    ''' reading this throws NullReferenceException.
    ''' </summary>
    Public ReadOnly Property ScaleTransform As System.Windows.Media.ScaleTransform Implements IViewModel_Dimension.ScaleTransform
        Get
            Return VW_Workspace.ScaleTransform
        End Get
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _VM_FeatureInPP As ViewModel_FeatureInPP
    Public Property VM_FeatureInPP As ViewModel_FeatureInPP Implements IViewModel_Dimension.VM_FeatureInPP
        Get
            Return _VM_FeatureInPP
        End Get
        Set(value As ViewModel_FeatureInPP)
            _VM_FeatureInPP = value
            OnPropertyChanged("VM_FeatureInPP")
        End Set
    End Property

End Class


''' <summary>
''' Collection of dimension view models built on BlockingCollection, whose Add and Take may be
''' called concurrently from several threads.
''' </summary>
Public Class ViewModel_DimensionsClass : Inherits BlockingCollection(Of ViewModel_DimensionClass) : Implements INotifyPropertyChanged

#Region "INotifyPropertyChanged Members"
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler _
                                           Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Overridable Overloads Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
#End Region


    Sub New(ByVal _ViewModel_FeatureInPP As ViewModel_FeatureInPP)

    End Sub
End Class

End Namespace
