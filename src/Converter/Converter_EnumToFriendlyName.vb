' Shows an enum value as text by reading the LocalizableDescriptionAttribute on the matching enum
' field. It returns that attribute's description, or the member name when the description is
' missing. Reverse conversion throws.
Imports System.Reflection
Imports System.Windows.Data

Namespace Converter


	<ValueConversion(GetType(Object), GetType(String))>
	Public Class Converter_EnumToFriendlyName
		Implements System.Windows.Data.IValueConverter

		Public Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
			If value IsNot Nothing Then
				' ToString gives the member name, and GetField uses it to find the field of the
				' same name. An undefined number such as 5 turns into "5", which matches no field,
				' so the result falls through to an empty string.
				Dim fi As FieldInfo = value.GetType().GetField(value.ToString())
				If fi IsNot Nothing Then
					Dim attributes As FriendlyEnumValues.LocalizableDescriptionAttribute() = DirectCast(fi.GetCustomAttributes(GetType(FriendlyEnumValues.LocalizableDescriptionAttribute), False), FriendlyEnumValues.LocalizableDescriptionAttribute())
					' Only the first attribute found counts. An empty description falls back to
					' the member name.
					If attributes.Length > 0 AndAlso Not String.IsNullOrEmpty(attributes(0).Description) Then
						Return attributes(0).Description
					Else
						Return value.ToString()
					End If
				End If
			End If

			' Reached for null input and for names that match no field.
			Return String.Empty
		End Function

		Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
			Throw New System.Exception("Cant convert back")
		End Function
	End Class
End Namespace
