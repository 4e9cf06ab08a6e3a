' Backs the dockable pane that lists errors, warnings and messages. It is an AvalonDock pane view
' model holding three collections: errors, created only when a workspace is supplied, and warnings
' and general messages, created with the object. Notices from the base pane and this class's own
' changes all leave through one PropertyChanged event.
Option Strict On
Option Explicit On

Imports GalraTix.ViewModel
Imports System.ComponentModel
Imports System.Windows
Imports Common.MTObservableCollection

Namespace ViewModel
    Public Class ViewModel_ErrorWarningMessages
        Inherits AvalonDock.Presentation.ViewModel.PaneViewModel
        Implements INotifyPropertyChanged


        Dim i_VM_Workspace As ViewModel_Workspace


        Protected _VM_Errors As ViewModel_Errors
        ''' <summary>
        ''' Warnings and messages are created at field initialization, so they are not Nothing
        ''' unless replaced through the setters. _VM_Errors stays Nothing after the parameterless
        ''' constructor or when the workspace is Nothing.
        ''' </summary>
        Protected _VM_Warnings As New ViewModel_Warnings
        Protected _VM_Messages As New MTObservableCollection(Of ViewModel_ErrorWarningMessage)

        Public Sub New()

        End Sub

        Public Sub New(VM_Worksapce As ViewModel_Workspace)

            Try
                If VM_Worksapce IsNot Nothing Then

                    i_VM_Workspace = VM_Worksapce

                    ' The title is read once here, so a later language change does not update it.
                    Me.Title = i_VM_Workspace.Localize.DocumentTitle.Title_ErrorWarningMessages

                    _VM_Errors = New ViewModel_Errors(VM_Worksapce)

                End If

            Catch ex As Exception
                ' Errors are shown, not thrown; fields assigned before the failure stay set.
                MessageBox.Show(ex.Message, "ViewModel_ErrorWarningMessages - Sub New()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try

        End Sub

        Public Property VM_Errors As ViewModel_Errors
            Get
                Return _VM_Errors
            End Get
            Set(value As ViewModel_Errors)
                _VM_Errors = value
                On_PropertyChanged("VM_Errors")
            End Set
        End Property

        Public Property VM_Warnings As ViewModel_Warnings
            Get
                Return _VM_Warnings
            End Get
            Set(value As ViewModel_Warnings)
                _VM_Warnings = value
                On_PropertyChanged("VM_Warnings")
                ' Replacing the collection also raises Visibility so bindings to it re-read.
                ' Adding or removing items inside the collection does not raise it from this
                ' class.
                On_PropertyChanged("Visibility")
            End Set
        End Property

        Public Property VM_Messages As MTObservableCollection(Of ViewModel_ErrorWarningMessage)
            Get
                Return _VM_Messages
            End Get
            Set(value As MTObservableCollection(Of ViewModel_ErrorWarningMessage))
                _VM_Messages = value
                On_PropertyChanged("VM_Messages")
                On_PropertyChanged("Visibility")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Overridable Sub On_PropertyChanged(propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub

        ''' <summary>
        ''' The pane's own notices (IsActive, IsSelected, Title ...) go out through this class's
        ''' PropertyChanged, the one bindings listen to.
        ''' </summary>
        Protected Overrides Sub OnPropertyChanged(name As String)
            On_PropertyChanged(name)
        End Sub

    End Class
End Namespace
