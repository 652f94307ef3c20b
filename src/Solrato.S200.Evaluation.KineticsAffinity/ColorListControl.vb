' Provides an owner-drawn list box of the Color-typed properties of System.Drawing.Color, each
' drawn as a swatch followed by its name, plus shared helpers that build this list and look
' colours up by RGB. The list's items and GetMatchingIndex both call CreateColorArray. An index
' found by matching therefore points to the same entry in the list as long as reflection returns
' the properties in the same order each time.
Imports Solrato.Utilities
Imports Solrato.ExceptionManagement
Imports System.Reflection
Imports Solrato.S200.Evaluation.EvaluationManagement

'----------------------------------------------
' ColorListControl
'-----------------------------------------------

Friend Class ColorListControl
	Inherits ListBox

	Public Sub New()
		MyBase.New()

		Me.InitializeComponent()

		Me.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
		' The extra 2 pixels leave room for the 12-pixel swatch drawn 2 pixels below the item's
		' top.
		Me.ItemHeight += 2
		Me.Items.AddRange(ColorRenderer.CreateColorArray())
	End Sub

	Public Property SelectedColor() As Color
		Get
			' With no selection, SelectedIndex is -1 and the getter returns Color.Empty.
			If -1 < Me.SelectedIndex Then
				Return CType(Me.Items(Me.SelectedIndex), Color)
			End If
			Return Color.Empty
		End Get
		Set(ByVal value As Color)
			' Throws ArgumentException if no listed colour has the same RGB value.
			Me.SelectedIndex = ColorRenderer.GetMatchingIndex(value)
		End Set
	End Property

	Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
		MyBase.OnDrawItem(e)
		Try
			e.DrawBackground()
			' Any exception here, including an Index of -1, which owner drawing can pass when the
			' list is empty, is shown in a dialog and not propagated.
			Dim color As Color = CType(Me.Items(e.Index), Color)
			ColorRenderer.Draw(e.Graphics, color, If(((e.State And DrawItemState.Selected) > 0), Brushes.White, Brushes.Black), e.Font, e.Bounds)
			e.DrawFocusRectangle()
		Catch ex As Exception
			Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
		End Try
	End Sub
End Class

Friend Class ColorRenderer
	Private Sub New()
	End Sub

	Public Shared Sub Draw(ByVal g As Graphics, ByVal color As Color, ByVal brush As Brush, ByVal font As Font, ByVal bounds As Rectangle)
		Using b As New SolidBrush(color)
			g.FillRectangle(b, bounds.X + 2, bounds.Y + 2, 25, 12)
		End Using
		g.DrawRectangle(Pens.Black, bounds.X + 2, bounds.Y + 2, 25, 12)
		g.DrawString(color.Name, font, brush, New RectangleF(bounds.X + 30, bounds.Y + 2, bounds.Width - 30, bounds.Height - 2), StringFormat.GenericDefault)
	End Sub

	Public Shared Function CreateColorArray() As Object()
		Dim colorType As Type = GetType(Color)
		' Keeps only the Color-typed properties, reads each static value, and then drops the first
		' one that reflection returns.
		Return colorType.GetProperties().Where(Function(info) _
		 info.PropertyType Is colorType).Select(Of Object)(Function(info) _
		  info.GetValue(Nothing, Nothing)).Skip(1).ToArray
	End Function

	Public Shared Function GetMatchingIndex(ByVal trialColor As Color) As Integer
		Dim index As Integer = 0
		For Each o As Object In CreateColorArray()
			Dim color As Color = CType(o, Color)

			' Alpha is ignored, and the first listed colour with equal R, G and B wins, even if
			' later entries share the same RGB.
			If color.R = trialColor.R AndAlso color.G = trialColor.G AndAlso color.B = trialColor.B Then
				Return index
			End If

			index = index + 1
		Next
		Throw New ArgumentException("trialColor")
	End Function
	Public Shared Function GetMatchingColor(ByVal trialColor As Color) As Color
		For Each o As Object In CreateColorArray()
			Dim color As Color = CType(o, Color)

			If color.R = trialColor.R AndAlso color.G = trialColor.G AndAlso color.B = trialColor.B Then
				Return color
			End If
		Next
		Throw New ArgumentException("trialColor")
	End Function
End Class
