' Models single entries of the error and warning list and the collection that holds error entries.
' ViewModel_ErrorWarningMessage stores ID, line, status, description, type and file, and raises
' PropertyChanged from its setters. ViewModel_Error adds a linked ViewModel_Feature, that
' feature's image and a fixed error icon. ViewModel_Errors collects such entries and keeps a
' reference to its workspace.
Option Strict On
Option Explicit On

Imports System.Windows
Imports System.Windows.Interop
Imports GalraTix.ViewModel
Imports Common.MTObservableCollection

Namespace ViewModel
    Public Class ViewModel_Error
        Inherits ViewModel_ErrorWarningMessage

        ''' <summary>
        ''' Not Nothing after the constructor runs, because a missing feature is replaced with a new
        ''' ViewModel_Feature. FeatureImage relies on this and does not check VM_Feature itself.
        ''' </summary>
        Protected _VM_Feature As ViewModel_Feature

        Sub New(ID As String, Line As Integer, Status As ENUM_STATUS, Description As String, Type As ENUM_STATUS_TYPE, File As String, Optional VM_Feature As ViewModel_Feature = Nothing)
            MyBase.New(ID, Line, Status, Description, Type, File)
            If VM_Feature Is Nothing Then VM_Feature = New ViewModel_Feature()
            _VM_Feature = VM_Feature
        End Sub

        ''' <summary>
        ''' Returns Nothing when the linked feature has no IXVIVANMessFeature, so bindings must
        ''' accept a missing image.
        ''' </summary>
        Public Overridable ReadOnly Property FeatureImage As Windows.Media.Imaging.BitmapImage
            Get
                Dim oImage As Windows.Media.Imaging.BitmapImage = Nothing

                ' Only IXVIVANMessFeature is tested; when it is Nothing the initial Nothing is
                ' returned.
                If VM_Feature.IXVIVANMessFeature IsNot Nothing Then oImage = VM_Feature.IXVIVANMessFeature.Image

                Return oImage

            End Get
        End Property

        Public Overridable ReadOnly Property Image As Windows.Media.Imaging.BitmapSource
            Get

                ' A new BitmapSource is built from the ErrorImage resource on every read, so each
                ' call returns a different object. Freeze makes it immutable, which WPF requires
                ' before a Freezable is used on a thread other than the one that created it.
                Dim bmp As Windows.Media.Imaging.BitmapSource = Converter.Converter_BitmapToBitmapImage.CreateBitmapSource(My.Resources.ErrorImage)
                bmp.Freeze()
                Return bmp
            End Get
        End Property

        Public ReadOnly Property VM_Feature As ViewModel_Feature
            Get
                Return _VM_Feature
            End Get
        End Property

    End Class

    Public Class ViewModel_Errors
        Inherits MTObservableCollection(Of ViewModel_Error)

        Private _VM_Workspace As ViewModel_Workspace

        Public Sub New(_ViewModel_Workspace As ViewModel_Workspace)

            Try

                Me.VM_Workspace = _ViewModel_Workspace

            Catch ex As Exception
                ' A failure is shown in a message box rather than rethrown, so construction
                ' continues without the workspace set.
                MessageBox.Show(ex.Message, "ViewModel_Errors - Sub New()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try

        End Sub

        Public Property VM_Workspace As ViewModel_Workspace
            Get
                Return Me._VM_Workspace
            End Get
            Set(value As ViewModel_Workspace)
                _VM_Workspace = value
            End Set
        End Property

    End Class

    Public Class ViewModel_ErrorWarningMessage
        Implements System.ComponentModel.INotifyPropertyChanged

        Protected _ID As String
        Protected _Line As Integer
        Protected _Description As String
        ''' <summary>
        ''' This STATUS_OK initializer is always overwritten, because the only constructor assigns
        ''' the Status argument.
        ''' </summary>
        Protected _Status As ENUM_STATUS = ENUM_STATUS.STATUS_OK
        Protected _Type As ENUM_STATUS_TYPE
        Protected _File As String

        Sub New(ID As String, Line As Integer, Status As ENUM_STATUS, Description As String, Type As ENUM_STATUS_TYPE, File As String)

            ' Fields are written directly, so initial values raise no PropertyChanged.
            _ID = ID
            _Line = Line
            _Status = Status
            _Description = Description
            _Type = Type
            _File = File

        End Sub

        Public Property ID As String
            Get
                Return _ID
            End Get
            Set(value As String)
                _ID = value
                ' Each setter raises PropertyChanged after storing and without comparing to the
                ' old value, so assigning an unchanged value still notifies listeners.
                OnPropertyChanged("ID")
            End Set
        End Property

        ''' <summary>
        ''' Zeilenummer, in der sich der Fehler befindet.
        ''' </summary>
        Public Property Line As Integer
            Get
                Return _Line
            End Get
            Set(value As Integer)
                _Line = value
                OnPropertyChanged("Line")
            End Set
        End Property

        Public Property Description As String
            Get
                Return _Description
            End Get
            Set(value As String)
                _Description = value
                OnPropertyChanged("Description")
            End Set
        End Property

        Public Property Status As ENUM_STATUS
            Get
                Return _Status
            End Get
            Set(value As ENUM_STATUS)
                _Status = value
                OnPropertyChanged("Status")
            End Set
        End Property

        Public Property Type As ENUM_STATUS_TYPE
            Get
                Return _Type
            End Get
            Set(value As ENUM_STATUS_TYPE)
                _Type = value
                OnPropertyChanged("Type")
            End Set
        End Property

        Public Property File As String
            Get
                Return _File
            End Get
            Set(value As String)
                _File = value
                OnPropertyChanged("File")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' The name passed must equal the property name for WPF bindings to refresh that property.
        ''' </summary>
        Protected Overridable Sub OnPropertyChanged(propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace
