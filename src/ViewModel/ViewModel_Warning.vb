' Defines warning entries, which are ViewModel_Error objects shown with a warning icon, and a
' collection of them that supports lookup by ID.
Option Strict On
Option Explicit On

Imports System.Windows
Imports System.Windows.Interop
Imports Common.MTObservableCollection

Namespace ViewModel
    Public Class ViewModel_Warnings
        Inherits MTObservableCollection(Of ViewModel_Warning)

        Public Function FindByID(ID As String) As ViewModel_Warning

            Dim oWarning As ViewModel_Warning = Nothing

            Try
                For Each oWarning In Me
                    ' Linear scan that returns the first match. String.Equals is ordinal and
                    ' case-sensitive, and two Nothing values count as equal, so a Nothing ID finds
                    ' the first warning whose ID is Nothing.
                    If String.Equals(oWarning.ID, ID) Then Return oWarning
                Next

            Catch ex As Exception
                ' After an exception during the scan a message box is shown and Nothing is
                ' returned, the same result as no match.
                MessageBox.Show(ex.Message, "ViewModel_Warnings- FindByID()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try

            Return Nothing

        End Function
    End Class

    Public Class ViewModel_Warning
        Inherits ViewModel_Error

        Sub New(ID As String, Line As Integer, Status As ENUM_STATUS, Description As String, Type As ENUM_STATUS_TYPE, File As String, VM_Feature As ViewModel_Feature)
            MyBase.New(ID, Line, Status, Description, Type, File, VM_Feature)
        End Sub

        Public Overrides ReadOnly Property Image As Windows.Media.Imaging.BitmapSource
            Get

                ' Using disposes the System.Drawing bitmap when the getter leaves, including on
                ' the Return path; only the frozen BitmapSource is handed out.
                Using oBitmap As System.Drawing.Bitmap = My.Resources.WarningImage
                    Dim bmp As Windows.Media.Imaging.BitmapSource = Converter.Converter_BitmapToBitmapImage.CreateBitmapSource(oBitmap)
                    bmp.Freeze()
                    Return bmp
                End Using
            End Get
        End Property

    End Class
End Namespace
