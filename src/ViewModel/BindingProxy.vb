' Wraps one object of any type in the Data dependency property of a Freezable, so a binding can
' store a value in it and other bindings can read that value back from it.
Imports System.Windows

Namespace ViewModel
    Public Class BindingProxy
        Inherits Freezable
        Protected Overrides Function CreateInstanceCore() As Freezable
            Return New BindingProxy()
        End Function

        ''' <summary>
        ''' The default value is Nothing, so Data reads as Nothing until something binds to it or
        ''' sets it.
        ''' </summary>
        Public Shared ReadOnly DataProperty As DependencyProperty = _
          DependencyProperty.Register("Data", GetType(Object), GetType(BindingProxy), _
          New UIPropertyMetadata(Nothing))

        Public Property Data() As Object
            Get
                Return GetValue(DataProperty)
            End Get
            Set(value As Object)
                SetValue(DataProperty, value)
            End Set
        End Property
    End Class
End Namespace
