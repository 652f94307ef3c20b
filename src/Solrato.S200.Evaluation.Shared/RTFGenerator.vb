' Builds a formatted rich-text block from lines queued in order: headers, key-value items and free
' text. Callers queue lines with the Add methods. GetRTF then measures every item key to find a
' common value column, writes each line into a RichTextBox with its font, tabs and indent, and
' returns the box's RTF. The queued lines are never cleared, so a later call renders the same
' lines again plus any added since.
Imports System.Text

Public Class RTFGenerator

    ''' <summary>
    ''' Shared by every instance and created on first use by RTFBox. GetRTF clears it before and
    ''' after writing, so no text carries over from one call to the next.
    ''' </summary>
    Private Shared _rtfBox As RichTextBox
    Private _rtfLines As New ArrayList
    Private Const _FONT_NAME As String = "Arial"
    Private Const _FONT_SIZE As Integer = 10

    Private ReadOnly Property RTFBox() As RichTextBox
        Get
            If _rtfBox Is Nothing Then
                _rtfBox = New RichTextBox
            End If
            Return _rtfBox
        End Get
    End Property

    Public Sub AddItemHeader(ByVal header As String)
        _rtfLines.Add(RTFLine.NewLine(LineType.ItemHeader, header))
    End Sub

    Public Sub AddItem(ByVal key As String, ByVal value As String)
        ' The key is trimmed and given a trailing colon before it is stored, so the measured key
        ' widths include that colon. The key must not be Nothing, or Trim throws.
        _rtfLines.Add(RTFLine.NewLine(LineType.Item, key.Trim() & ":", value))
    End Sub

    Public Sub AddItem(ByVal value As String)
        ' A single space stands in for the key so that the value still lands in the same value
        ' column as keyed items.
        _rtfLines.Add(RTFLine.NewLine(LineType.Item, " ", value))
    End Sub

    Public Sub AddText(ByVal header As String, ByVal text As String)
        ' The header and its text are queued together, so the header always comes directly before
        ' its text.
        _rtfLines.Add(RTFLine.NewLine(LineType.TextHeader, header))
        _rtfLines.Add(RTFLine.NewLine(LineType.Text, text))
    End Sub

    Public Function GetRTF() As String
        Dim regularFont As New Font(_FONT_NAME, _FONT_SIZE, FontStyle.Regular)
        Dim boldFont As New Font(regularFont, FontStyle.Bold)
        Dim tabIndent, keyTabStop As Integer
        Dim box As RichTextBox = RTFBox
        box.Clear()
        Dim maxKeyWidth As Single = 0
        Dim g As Graphics = box.CreateGraphics()
        Dim size As SizeF = g.MeasureString("  ", regularFont)
        ' tabIndent, the width of two spaces, is where each key starts.
        tabIndent = CInt(size.Width)

        For Each line As RTFLine In _rtfLines
            If line.Type = LineType.Item Then
                size = g.MeasureString(line.Key, regularFont)
                maxKeyWidth = System.Math.Max(size.Width, maxKeyWidth)
            End If
        Next

        size = g.MeasureString("  ", regularFont)
        ' The value column starts two spaces past the widest key. For example, if the widest key
        ' measures 80 and two spaces measure 6, values start at 86. With no items, maxKeyWidth
        ' stays 0 and the stop is just two spaces wide.
        keyTabStop = CInt(maxKeyWidth + size.Width)
        g.Dispose()
        g = Nothing

        For Each line As RTFLine In _rtfLines
            Dim sb As New StringBuilder
            Select Case line.Type
                Case LineType.ItemHeader, LineType.TextHeader
                    ' A blank line goes before a header only when text already exists, so the
                    ' output never starts with an empty line.
                    If box.Text.Length > 0 Then
                        sb.Append(vbCrLf)
                    End If
                    sb.Append(line.Text)
                    sb.Append(vbCrLf)
                    box.SelectionFont = boldFont
                    box.SelectedText = sb.ToString()
                Case LineType.Item
                    sb.Append(ControlChars.Tab)
                    sb.Append(line.Key)
                    sb.Append(ControlChars.Tab)
                    sb.Append(line.Value)
                    sb.Append(vbCrLf)
                    ' The first tab moves the key to tabIndent and the second moves the value to
                    ' keyTabStop. The hanging indent makes a wrapped value continue at the value
                    ' column instead of the left margin.
                    box.SelectionTabs = New Integer() {tabIndent, keyTabStop}
                    box.SelectionFont = regularFont
                    box.SelectionHangingIndent = keyTabStop
                    box.SelectedText = sb.ToString()
                Case LineType.Text
                    sb.Append(line.Text)
                    sb.Append(vbCrLf)
                    ' Clears the hanging indent left by item lines so that free text wraps back to
                    ' the left margin.
                    box.SelectionHangingIndent = 0
                    box.SelectionFont = regularFont
                    box.SelectedText = sb.ToString()
            End Select
        Next

        Dim rtf As String = box.Rtf
        ' The box keeps drawing with the fonts it was given, so it lets go of them first.
        box.Clear()
        boldFont.Dispose()
        regularFont.Dispose()
        Return rtf
    End Function

    Private Class RTFLine
        Private _type As LineType
        Private _key As String
        Private _value As String
        Private _text As String

        ''' <summary>
        ''' The key-value form leaves Text empty. The text form below leaves Key and Value empty,
        ''' and header and text lines are built with it.
        ''' </summary>
        Public Shared Function NewLine(ByVal type As LineType, ByVal key As String, ByVal value As String) As RTFLine
            Return New RTFLine With {._type = type, ._key = key, ._value = value, ._text = ""}
        End Function

        Public Shared Function NewLine(ByVal type As LineType, ByVal text As String) As RTFLine
            Return New RTFLine With {._type = type, ._key = "", ._value = "", ._text = text}
        End Function

        Public ReadOnly Property Type() As LineType
            Get
                Return _type
            End Get
        End Property

        Public ReadOnly Property Key() As String
            Get
                Return _key
            End Get
        End Property

        Public ReadOnly Property Value() As String
            Get
                Return _value
            End Get
        End Property

        Public ReadOnly Property Text() As String
            Get
                Return _text
            End Get
        End Property
    End Class

    Private Enum LineType As Integer
        ItemHeader = 0
        Item = 1
        TextHeader = 2
        Text = 3
    End Enum

End Class
