''' <summary>
''' Builds the text of an evaluation item preview, row by row; rows end with LF.
''' </summary>
Public Class EvalItemPreviewGenerator

    Private _text As String = ""

    Private Const LINE_BREAK As String = Microsoft.VisualBasic.Chr(10)
    Private Const LINE_CHAR As Char = Microsoft.VisualBasic.ChrW(175)
    Private Const SPACE_CHAR As Char = Microsoft.VisualBasic.Chr(32)
    ''' <summary>
    ''' The right-hand texts start in this column (fixed-pitch font).
    ''' </summary>
    Private Const FIRST_COL_WIDTH As Integer = 36
    Private Const INDENT_WIDTH As Integer = 2
    Private Const LENGTH_EVAL_ITEM_SEPARATOR As Integer = 80

    Public Overrides Function ToString() As String
        Return _text
    End Function

    Public Sub AddEmptyRow()
        _text &= LINE_BREAK
    End Sub

    Public Sub AddRow(ByVal text As String)
        _text &= text & LINE_BREAK
    End Sub

    Public Sub AddRow(ByVal leftText As String, ByVal rightText As String)
        _text &= leftText & New String(SPACE_CHAR, FIRST_COL_WIDTH - leftText.Length) & rightText & LINE_BREAK
    End Sub

    Public Sub AddUnderlinedRow(ByVal text As String)
        _text &= text & LINE_BREAK & New String(LINE_CHAR, text.Length) & LINE_BREAK
    End Sub

    Public Sub AddIndentedRow(ByVal text As String)
        _text &= New String(SPACE_CHAR, INDENT_WIDTH) & text & LINE_BREAK
    End Sub

    Public Sub AddIndentedRow(ByVal leftText As String, ByVal rightText As String)
        _text &= New String(SPACE_CHAR, INDENT_WIDTH) & leftText & _
            New String(SPACE_CHAR, FIRST_COL_WIDTH - leftText.Length - INDENT_WIDTH) & rightText & LINE_BREAK
    End Sub

    ''' <summary>
    ''' The line between two evaluation items; returned, not appended.
    ''' </summary>
    Public Shared Function EvalItemSeparator() As String
        Return LINE_BREAK & New String(LINE_CHAR, LENGTH_EVAL_ITEM_SEPARATOR) & LINE_BREAK & LINE_BREAK
    End Function
End Class
