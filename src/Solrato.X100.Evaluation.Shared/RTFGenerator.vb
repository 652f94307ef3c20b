' Builds a formatted RTF string from lines queued by the Add methods: bold headers, key/value
' items aligned in two tab columns, and plain text blocks. GetRTF first measures every item key to
' place a common value column. It then writes each queued line into a shared RichTextBox with the
' matching font, tabs and hanging indent, and reads back the box's Rtf. The queued lines stay in
' the instance, so GetRTF can be called again and rebuilds from an empty box each time.
Option Strict On
Option Explicit On 

Imports System.Drawing
Imports System.Text
Imports System.Windows.Forms

Public Class RTFGenerator
    ''' <summary>
    ''' One box is shared by all instances and is created on first use by RTFBox; GetRTF clears it
    ''' both before and after use.
    ''' </summary>
    Private Shared _rtfBox As RichTextBox
    ''' <summary>
    ''' Immutable record of one queued line: items use Key and Value, headers and text use Text, and
    ''' the unused fields hold empty strings.
    ''' </summary>
    Private Class RTFLine

        Private _type As LineType
        Private _key As String
        Private _value As String
        Private _text As String

        Public Shared Function NewLine(ByVal type As LineType, ByVal key As String, ByVal value As String) As RTFLine
            Dim line As New RTFLine
            line._type = type
            line._key = key
            line._value = value
            line._text = ""
            Return line
        End Function

        Public Shared Function NewLine(ByVal type As LineType, ByVal text As String) As RTFLine
            Dim line As New RTFLine
            line._type = type
            line._key = ""
            line._value = ""
            line._text = text
            Return line
        End Function

        Public ReadOnly Property Type() As LineType
            Get
                Return Me._type
            End Get
        End Property

        Public ReadOnly Property Key() As String
            Get
                Return Me._key
            End Get
        End Property

        Public ReadOnly Property Value() As String
            Get
                Return Me._value
            End Get
        End Property

        Public ReadOnly Property Text() As String
            Get
                Return Me._text
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Chooses the formatting in GetRTF: both header kinds are bold, Item lines are tab-aligned,
    ''' and Text lines are plain.
    ''' </summary>
    Private enum LineType
        ItemHeader
        Item
        TextHeader
        Text
    End Enum

    Private ReadOnly Property RTFBox() As RichTextBox
        Get
            If _rtfBox Is Nothing Then
                _rtfBox = New RichTextBox
            End If
            Return _rtfBox
        End Get
    End Property

    Private _rtfLines As ArrayList
    Private Const _FONT_NAME As String = "Arial"
    Private Const _FONT_SIZE As Integer = 10

    Public Sub New()
        Me._rtfLines = New ArrayList
    End Sub

    Public Sub AddItemHeader(ByVal header As String)
        Me._rtfLines.Add(RTFLine.NewLine(LineType.ItemHeader, header))
    End Sub

    Public Sub AddItem(ByVal key As String, ByVal value As String)
        ' The key is trimmed and gets a colon here, so the colon counts in the label width
        ' measured in GetRTF; " Name " becomes "Name:".
        Me._rtfLines.Add(RTFLine.NewLine(LineType.Item, key.Trim & ":", value))
    End Sub

    Public Sub AddItem(ByVal value As String)
        ' A single-space key keeps a value-only line in the same value column as keyed items.
        Me._rtfLines.Add(RTFLine.NewLine(LineType.Item, " ", value))
    End Sub

    Public Sub AddText(ByVal header As String, ByVal text As String)
        Me._rtfLines.Add(rtfline.NewLine(LineType.TextHeader, header))
        Me._rtfLines.Add(rtfline.NewLine(LineType.Text, text))
    End Sub

    Public Function GetRTF() As String
        'Create the Fonts to be used while writing text to RichTextBox
        Dim normalFont As New Font(_FONT_NAME, _FONT_SIZE, FontStyle.Regular)
        Dim boldFont As New Font(normalFont, FontStyle.Bold)

        Dim treeIndentWidth As Integer
        Dim labelIndentWidth As Integer

        With RTFBox
            .Clear()

            Dim maxWidthOfRecordLabel As Single = 0

            ' Measuring uses the box's own Graphics, which is disposed once all widths are known
            ' and before any text is written.
            Dim g As Graphics = .CreateGraphics

            'Calculate the Indentation Width of Item Label
            Dim stringSize As SizeF = g.MeasureString("  ", normalFont)
            treeIndentWidth = CInt(stringSize.Width)

            'Find the maximum length of Item Label of the RTFLine.
            Dim line As RTFLine
            For Each line In Me._rtfLines
                ' Only Item keys set the column, so a long header never pushes the values to the
                ' right.
                If line.Type = LineType.Item Then
                    stringSize = g.MeasureString(line.Key, normalFont)
                    maxWidthOfRecordLabel = System.Math.Max(stringSize.Width, maxWidthOfRecordLabel)
                End If
            Next

            'Calculate the Indentation width of Item Value 
            stringSize = g.MeasureString("  ", normalFont)
            ' Values start past the first tab stop, the widest label and two spaces. For example,
            ' a 6 px indent, a widest label of 60 px and two spaces of 6 px put values at 72 px.
            labelIndentWidth = CInt(treeIndentWidth + maxWidthOfRecordLabel + stringSize.Width)
            g.Dispose()
            g = Nothing

            For Each line In Me._rtfLines
                Dim text As New StringBuilder

                Select Case line.Type
                    Case LineType.ItemHeader, LineType.TextHeader
                        ' Every header except one written into an empty box gets a blank line
                        ' before it to separate the sections.
                        If .Text.Length > 0 Then
                            text.Append(vbCrLf)
                        End If
                        text.Append(line.Text)
                        text.Append(ControlChars.CrLf)
                        ' The font set just before SelectedText applies to the text inserted by
                        ' that assignment.
                        .SelectionFont = boldFont
                        .SelectedText = text.ToString
                    Case LineType.Item
                        text.Append(ControlChars.Tab)
                        text.Append(line.Key)
                        text.Append(ControlChars.Tab)
                        text.Append(line.Value)
                        text.Append(ControlChars.CrLf)

                        ' The first tab stop indents the key and the second starts the value
                        ' column. The hanging indent makes a wrapped value continue under that
                        ' column rather than at the margin.
                        .SelectionTabs = New Integer() {treeIndentWidth, labelIndentWidth}
                        .SelectionFont = normalFont
                        .SelectionHangingIndent = labelIndentWidth
                        .SelectedText = text.ToString
                    Case LineType.Text
                        text.Append(line.Text)
                        text.Append(ControlChars.CrLf)

                        .SelectionFont = normalFont
                        .SelectedText = text.ToString
                End Select

            Next
            ' Read before the box is cleared below.
            Dim rtf As String = .Rtf
            ' The box keeps drawing with the fonts it was given, so it lets go of them first.
            .Clear()
            normalFont.Dispose()
            boldFont.Dispose()
            Return rtf
        End With
    End Function
End Class
