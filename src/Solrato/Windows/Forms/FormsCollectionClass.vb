' Keeps closeable forms in the order they were added, so the last one added counts as the top
' form.
Namespace Windows.Forms
''' <summary>
''' This is just a wrapper for the <c>ArrayList</c>.
''' </summary>
''' <remarks></remarks>
Public Class FormsCollectionClass

	Private _formArray As New ArrayList

	Public Sub Add(ByVal form As ICloseableForm)
		_formArray.Add(form)
	End Sub

	Public Sub Remove(ByVal form As ICloseableForm)
		' Removes only the first matching entry, and does nothing if the form is absent.
		_formArray.Remove(form)
	End Sub

	Public Function GetTopForm() As ICloseableForm
		If _formArray.Count > 0 Then
			Return CType(_formArray(_formArray.Count - 1), ICloseableForm)
		Else
			' An empty list gives Nothing, so callers check Count before using the result.
			Return Nothing
		End If
	End Function

	Public Function Count() As Integer
		Return _formArray.Count
	End Function

End Class
End Namespace
