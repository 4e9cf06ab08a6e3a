' Holds the bindable state of a progress bar: visibility, indeterminate mode, Minimum, Maximum and
' Value. A new instance starts collapsed and determinate, with all three numbers at 0. Each setter
' stores the value and raises PropertyChanged under the matching literal name, even when the value
' has not changed. The class does not check Value against Minimum and Maximum; any range handling
' is left to the bound control.
Imports System.ComponentModel
Imports System.Windows

Namespace ViewModel
<Serializable()>
Public Class ViewModel_ProgressBar
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' The workspace is only stored. No property of this class reads it.
    ''' </summary>
    Public Sub New(ByRef VM_Workspace As ViewModel_Workspace)

        Try

            i_VM_Workspace = VM_Workspace

        Catch ex As Exception
            ' A failure here shows a warning captioned "ViewModel_StatusBar - Sub New()", not this
            ' class's name.
            System.Windows.MessageBox.Show(ex.Message, "ViewModel_StatusBar - Sub New()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    Private i_VM_Workspace As ViewModel_Workspace

    ''' <summary>
    ''' False by default, so the bar shows Value within Minimum..Maximum until a caller switches it
    ''' to indeterminate mode.
    ''' </summary>
    Protected _IsIndeterminate As Boolean = False
    Public Property IsIndeterminate() As Boolean
        Get
            Return _IsIndeterminate
        End Get
        Set(ByVal value As Boolean)
            _IsIndeterminate = value
            OnPropertyChanged("IsIndeterminate")
        End Set
    End Property

    ''' <summary>
    ''' Collapsed by default, so the bar takes no layout space until a caller makes it visible.
    ''' </summary>
    Protected _Visibility As Visibility = Visibility.Collapsed
    Public Property Visibility As Visibility
        Get
            Return _Visibility
        End Get
        Set(ByVal value As Visibility)
            _Visibility = value
            OnPropertyChanged("Visibility")
        End Set
    End Property
    ''' <summary>
    ''' With Minimum and Maximum both left at 0, the range is empty until a caller sets them.
    ''' </summary>
    Protected _Minimum As Double
    Public Property Minimum() As Double
        Get
            Return _Minimum
        End Get
        Set(ByVal value As Double)
            _Minimum = value
            OnPropertyChanged("Minimum")
        End Set
    End Property
    Protected _Maximum As Double
    Public Property Maximum() As Double
        Get
            Return _Maximum
        End Get
        Set(ByVal value As Double)
            _Maximum = value
            OnPropertyChanged("Maximum")
        End Set
    End Property
    Protected _Value As Double
    Public Property Value() As Double
        Get
            Return _Value
        End Get
        Set(ByVal value As Double)
            _Value = value
            OnPropertyChanged("Value")
        End Set
    End Property

End Class
End Namespace
