' Pane view model that shows a header-data object (Kopfdaten) in the docking layout. The
' parameterized constructor takes the localization object and the pane title from the workspace,
' makes the pane visible and not closable, and loads an embedded icon; any failure ends in an
' error box captioned with this class's name. It also offers a close command and an open-SOL-file
' command. Both are created on first access and cached. Their handlers only write trace output.
Imports System.ComponentModel.DataAnnotations
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Input
Imports AvalonDock.Presentation.ViewModel
Imports GalraTix.IXVIVANMessData
Imports CommunityToolkit.Mvvm.ComponentModel
Imports Xceed.Wpf.Toolkit.PropertyGrid.Attributes

Namespace ViewModel
    <Serializable()>
    Partial Public Class ViewModel_Kopfdaten
        Inherits PaneViewModel

        ''' <summary>
        ''' Set only by the parameterized constructor. After the parameterless New it stays Nothing,
        ''' as do Localize and Title.
        ''' </summary>
        Private ReadOnly WorkspacePresenter As ViewModel_Workspace

        Private _Kopfdaten As IXVIVANMessData.IXVIVANMessKopfdaten

        Public ReadOnly Property Localize As Localize

        ''' <summary>
        ''' Leaves Kopfdaten, WorkspacePresenter and Localize as Nothing and sets no pane state.
        ''' </summary>
        Public Sub New()

        End Sub

        Public Sub New(_Kopfdaten As IXVIVANMessData.IXVIVANMessKopfdaten, _WorkspacePresenter As ViewModel_Workspace)
            Try
                ' Assigned through the property, so PropertyChanged is raised for "Kopfdaten".
                Me.Kopfdaten = _Kopfdaten
                WorkspacePresenter = _WorkspacePresenter
                ' _Localize is the backing field of the ReadOnly auto-property Localize; writing
                ' it here is how the constructor fills that property.
                _Localize = WorkspacePresenter.Localize
                ' Throws NullReferenceException when the workspace or its Localize is Nothing; the
                ' catch below then shows the message and leaves the remaining pane settings unset.
                Title = WorkspacePresenter.Localize.DocumentTitle.Kopfdaten
                Me.CanClose = False
                Me.IsVisible = True
                Dim conv As New System.Windows.Media.ImageSourceConverter()
                ' The image has to be built as a resource of the GalraTix assembly under Images,
                ' or this URI does not resolve.
                Me.IconSource = New System.Windows.Media.Imaging.BitmapImage(New Uri("pack://application:,,,/GalraTix;component/Images/Header.png"))
            Catch ex As Exception
                ' The caption is the full name of the type that declares this constructor, so the
                ' user can see which view model failed.
                MessageBox.Show(ex.Message, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, MessageBoxButton.OK, MessageBoxImage.Error)
            End Try
        End Sub


#Region "Properties"

        Public Property Kopfdaten As IXVIVANMessData.IXVIVANMessKopfdaten
            Set(ByVal value As IXVIVANMessData.IXVIVANMessKopfdaten)
                _Kopfdaten = value
                Me.OnPropertyChanged("Kopfdaten")
            End Set
            Get
                Return _Kopfdaten
            End Get
        End Property


        '  Represents the method that will handle the command.
        '     parameter: In MVVM you can attach any kind of object
        '     to parameter to be passed between the view and the 
        '     view model. parameter represents the object attached
        '     to the CommandParameter of the Button or Menu Item
        '     in the View.  parameter is not used in the example.
        Public Shadows ReadOnly Property CloseCommand As ICommand
            Get
                ' The command is created on the first read and cached, so every binding gets the
                ' same instance. Shadows hides the base member only when the property is accessed
                ' through a ViewModel_Kopfdaten reference.
                If _closeCommand Is Nothing Then
                    ' Executing only writes an empty trace line, and can-execute always returns
                    ' True, so the command is always enabled.
                    _closeCommand = New RelayCommand(Sub(parameter)
                                                         Trace.WriteLine("")
                                                     End Sub, Function(parameter)
                                                                  Return True
                                                              End Function)
                End If
                Return _closeCommand
            End Get
        End Property

#End Region

#Region "Commands"

        Private _Command_OpenSOLFile As RelayCommand
        ''' <summary>
        ''' XmlIgnore keeps XmlSerializer from including the command when this view model is
        ''' serialized.
        ''' </summary>
        <Xml.Serialization.XmlIgnore>
        Public ReadOnly Property Command_OpenSOLFile As RelayCommand
            Get
                ' Same create-once caching as CloseCommand; both delegates forward to the private
                ' handlers below.
                If _Command_OpenSOLFile Is Nothing Then
                    _Command_OpenSOLFile = New RelayCommand(Sub(parameter)
                                                                OnClickExecute_OpenSOLFile()
                                                            End Sub, Function(parameter)
                                                                         Return OnClickCanExecute_OpenSOLFile()
                                                                     End Function)
                End If
                Return _Command_OpenSOLFile
            End Get
        End Property

        ''' <summary>
        ''' Always returns True, so the bound button or menu item is never disabled.
        ''' </summary>
        Private Function OnClickCanExecute_OpenSOLFile() As Boolean
            Trace.Write("")
            Return True
        End Function

        Private Sub OnClickExecute_OpenSOLFile()
            Try
                Trace.Write("OnClickExecute_OpenSOLFile")
            Catch ex As Exception
                ' Exceptions go to the shared handler, with the handler's name passed as context.
                Module_GlobalDeclarations.GenericExeptionMessage(ex, "OnClickExecute_OpenSOLFile")
            End Try
        End Sub

#End Region

    End Class

End Namespace
