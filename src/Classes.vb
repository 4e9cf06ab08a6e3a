' Three messenger recipients react to application-wide messages, and each registers its handler in
' its own constructor. Creating ClsMessageListener also creates the other two through its field
' initializers, so one instance wires up all three handlers. The language handler switches the
' culture. The dock handler removes a closed document from the main window's workspace. The
' message-box handler shows a dialog for the sender and writes the user's choice back into the
' message, so the sender can read the result afterwards.
Imports GalraTix.Messages
Imports CommunityToolkit.Mvvm.ComponentModel
Imports CommunityToolkit.Mvvm.Messaging

Public Class ClsMessageListener
    Inherits ObservableRecipient

    Private Const ConstClassName As String = "ClsMessageListener"

#Region "const Message"

    ''' <summary>
    ''' These fields are declared without a type, so they are Object. They hold references to the
    ''' two other listeners for as long as this instance lives.
    ''' </summary>
    Public MessageListenerCommonBasisKlassen = New ClsMessageListenerCommonBasisKlassen()
    Public MessageListenerAvalonDockPresenter = New ClsMessageListenerAvalonDockPresenter()

#End Region

    Public Sub New()

        InitMessenger()

    End Sub

    ''' <summary>
    ''' The handler is registered directly on Messenger in the constructor rather than through
    ''' OnActivated, so it is active whether or not IsActive is ever set.
    ''' </summary>
    Private Sub InitMessenger()

        Dim _Messenger As IMessenger = Me.Messenger

        'Wahl der Sprache umschalten
        _Messenger.Register(Of SwitchLanguageMessage)(Me, Sub(r, m)
                                                          ' The culture comes ready-made from the message,
                                                          ' which parsed the culture name when it was built.
                                                          Application.ChangeCulture(m.CultureInfo)
                                                      End Sub)


    End Sub

    ''' <summary>
    ''' Returns the constant True, whatever state the listener is in.
    ''' </summary>
    Public ReadOnly Property BindableProperty As Boolean
        Get
            Return True
        End Get
    End Property
End Class

Public Class ClsMessageListenerAvalonDockPresenter
    Inherits ObservableRecipient

    Private Const ConstClassName As String = "ClsMessageListenerAvalonDockPresenter"

#Region "const Message"

#End Region

    Public Sub New()

        InitMessenger()

    End Sub

    Private Sub InitMessenger()

        Dim _Messenger As IMessenger = Me.Messenger

        _Messenger.Register(Of AvalonDock.Presentation.Messages.ClosePaneMessage)(Me, Sub(r, m)
                                                                                         Const klasse As String = "ClosePaneMessage"
                                                                                         ' Used only as the caption of the warning box, e.g.
                                                                                         ' "ClsMessageListenerAvalonDockPresenter -
                                                                                         ' ClosePaneMessage".
                                                                                         Dim o_clsFunc As String = String.Format("{0} - {1}", ConstClassName, klasse)

                                                                                         ' A lookup step that finds nothing ends the handler
                                                                                         ' quietly; only an exception reaches the warning
                                                                                         ' box.
                                                                                         Try

                                                                                             ' Returns early when the current main window is
                                                                                             ' missing or is not this application's MainWindow.
                                                                                             Dim WmwMessSDK = TryCast(Application.Current.MainWindow, MainWindow)
                                                                                             If (WmwMessSDK Is Nothing) Then
                                                                                                 Return
                                                                                             End If

                                                                                             Dim worksspacePresenter = TryCast(WmwMessSDK.DataContext, ViewModel.ViewModel_Workspace)
                                                                                             If (worksspacePresenter Is Nothing) Then
                                                                                                 Return
                                                                                             End If

                                                                                             ' Each open document's full runtime type name is
                                                                                             ' compared with the type carried in the message.
                                                                                             ' SingleOrDefault gives Nothing when none match and
                                                                                             ' throws when two or more match, which lands in the
                                                                                             ' Catch. The match is converted to
                                                                                             ' ClsLicenceInformationView, so a match of any other
                                                                                             ' type also ends in the Catch.
                                                                                             Dim misesview As Common.HexagonLicensingPresenter.ViewModel.ClsLicenceInformationView = CType(worksspacePresenter._Documents.Where(Function(x) String.Equals(x.GetType().FullName, m.Type.FullName)).SingleOrDefault(), Common.HexagonLicensingPresenter.ViewModel.ClsLicenceInformationView)

                                                                                             If (Not misesview Is Nothing) Then
                                                                                                 worksspacePresenter._Documents.Remove(misesview)
                                                                                             End If
                                                                                         Catch ex As Exception


                                                                                             System.Windows.MessageBox.Show(ex.Message, o_clsFunc, MessageBoxButton.OK, MessageBoxImage.Warning)
                                                                                         End Try
                                                                                     End Sub)


    End Sub

End Class

Public Class ClsMessageListenerCommonBasisKlassen
    Inherits ObservableRecipient

    Private Const ConstClassName As String = "ClsMessageListenerCommonBasisKlassen"

#Region "const Message"

#End Region

    Public Sub New()

        InitMessenger()

    End Sub

    Private Sub InitMessenger()

        Dim _Messenger As IMessenger = Me.Messenger

        _Messenger.Register(Of Common.BasisKlassen.Messages.SentMessagboxMessage)(Me, Sub(r, m)
                                                                                         Const klasse As String = "SentMessagboxMessage"
                                                                                         Dim o_clsFunc As String = String.Format("{0} - {1}", ConstClassName, klasse)

                                                                                         ' There are two levels of fallback. The custom box
                                                                                         ' is first shown owned by the main window, and then
                                                                                         ' without an owner if that fails. The plain WPF box,
                                                                                         ' showing the error with the original text, appears
                                                                                         ' only when the second attempt also fails.
                                                                                         Try

                                                                                             Try
                                                                                                 ' This is Nothing when the main window is not a
                                                                                                 ' MainWindow, and the owned call then receives
                                                                                                 ' Nothing as its owner.
                                                                                                 Dim WmwMessSDK = TryCast(Application.Current.MainWindow, MainWindow)

                                                                                                 ' The result is stored on the message object itself,
                                                                                                 ' so the sender reads it from the same instance once
                                                                                                 ' Send returns.
                                                                                                 m.MessageBoxResult = Common.WpfCustomControlLib.CustomMessageBox.Show(WmwMessSDK, m.Message, m.Caption, m.MessageBoxButton, m.MessageBoxImage)
                                                                                             Catch ex As Exception
                                                                                                 m.MessageBoxResult = Common.WpfCustomControlLib.CustomMessageBox.Show(m.Message, m.Caption, m.MessageBoxButton, m.MessageBoxImage)
                                                                                             End Try
                                                                                         Catch ex As Exception
                                                                                             ' Example: error "X" and message "Y" give "X", two
                                                                                             ' line breaks, then " Message = Y".
                                                                                             System.Windows.MessageBox.Show(String.Format("{0}{2}{2} Message = {1}", ex.Message, m.Message, Environment.NewLine), o_clsFunc, MessageBoxButton.OK, MessageBoxImage.Warning)
                                                                                         End Try


                                                                                     End Sub)


    End Sub

End Class
