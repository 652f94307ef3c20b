' Builds a plain-text preview by appending to a single string. Ordinary rows are written at once,
' each ending in a line feed, and two-column rows start their right text at a fixed column. Tables
' are buffered instead: BeginTable resets the buffer, each AddTableRow call appends one row's
' cells in order (the first call supplies the headers), and EndTable measures the column widths
' and appends the formatted table. ToString returns everything written so far.
Imports System.Collections.Specialized

''' <summary>
''' Build text for the evaluation item preview.
''' </summary>
Public Class EvalItemPreviewGenerator

    Private _text As String = ""
    ''' <summary>
    ''' Cells of the current table, stored flat in row order, so cell (r, c) is at index r *
    ''' _tableCols + c.
    ''' </summary>
    Private _table As StringCollection
    Private _tableCols As Integer
    Private _tableIndent As Boolean

    Private Const LINE_BREAK As String = _
        Microsoft.VisualBasic.Chr(10)
    Private Const LINE_CHAR As Char = Microsoft.VisualBasic.ChrW(175)
    Private Const SPACE_CHAR As Char = Microsoft.VisualBasic.Chr(32)
    ''' <summary>
    ''' Right text of AddRow and of the two-argument AddIndentedRow starts at this column. Left text
    ''' may therefore be at most 36 characters, or 34 when indented, because a longer text gives a
    ''' negative space count and New String throws.
    ''' </summary>
    Private Const FIRST_COL_WIDTH As Integer = 36
    Private Const INDENT_WIDTH As Integer = 2
    Private Const LENGTH_EVAL_ITEM_SEPARATOR As Integer = 80
    Private Const PADDING_TABLE_COLUMNS As Integer = 3
   
    Public Overrides Function ToString() As String
        Return _text
    End Function

    Public Sub AddEmptyRow()
        _text &= LINE_BREAK
    End Sub

    Public Sub AddRow(ByVal text As String)
        _text &= text & LINE_BREAK
    End Sub

    Public Sub AddUnderlinedRow(ByVal text As String)
        Dim s As String = text
        _text &= s & LINE_BREAK & _
            New String(LINE_CHAR, s.Length) & LINE_BREAK
    End Sub

    Public Sub AddIndentedRow(ByVal text As String)
        _text &= New String(SPACE_CHAR, INDENT_WIDTH) & _
            text & LINE_BREAK
    End Sub

    ''' <summary>
    ''' The indent counts inside the first column. For example, "Name" gets 2 + 4 + 30 characters
    ''' before the right text, the same 36 as with AddRow.
    ''' </summary>
    Public Sub AddIndentedRow(ByVal leftText As String, _
                    ByVal rightText As String)
        _text &= New String(SPACE_CHAR, INDENT_WIDTH) & _
            leftText & _
            New String(SPACE_CHAR, FIRST_COL_WIDTH - leftText.Length - INDENT_WIDTH) & _
            rightText & LINE_BREAK
    End Sub

    Public Sub AddRow(ByVal leftText As String, _
                    ByVal rightText As String)
        Dim s As String = leftText
        _text &= s & _
            New String(SPACE_CHAR, FIRST_COL_WIDTH - s.Length) & _
            rightText & LINE_BREAK
    End Sub

    ''' <summary>
    ''' The add table row method must be called numberOfCols times,
    ''' before the Add table method is called.
    ''' </summary>
    Public Sub BeginTable(ByVal numberOfCols As Integer, _
                        ByVal indent As Boolean)
        If (numberOfCols < 1) Then
            Throw New ArgumentException
        End If
        _table = New StringCollection
        _tableCols = numberOfCols
        _tableIndent = indent
    End Sub

    ''' <summary>
    ''' Adds a table row. 
    ''' The row argument must hold as many strings as there 
    ''' are columns in the table.
    ''' </summary>
    Public Sub AddTableRow(ByVal row As StringCollection)
        If row.Count <> _tableCols Then
            Throw New ArgumentException
        End If
        Dim s As String
        Dim enu As StringEnumerator = row.GetEnumerator
        Do While enu.MoveNext
            s = enu.Current
            If s Is Nothing Then
                Throw New ArgumentException
            End If
            _table.Add(s)
        Loop
    End Sub

    Public Sub EndTable()
        Dim row As Integer
        Dim s As String
        Dim n As Integer

        ' Find max length for each col.
        Dim maxLengths As New ArrayList
        ' Do...Loop Until reads row 0 before testing, so the table needs at least its header row.
        ' Header lengths count toward each column's width.
        For col As Integer = 0 To _tableCols - 1
            row = 0
            n = -1
            Do
                s = _table.Item(row + col)
                n = System.Math.Max(n, s.Length)
                row = row + _tableCols
            Loop Until row >= _table.Count
            maxLengths.Add(n)
        Next col

        Dim table As String
        table = ""

        ' Build the headers.
        If _tableIndent Then
            table &= New String(SPACE_CHAR, INDENT_WIDTH)
        End If
        For col As Integer = 0 To _tableCols - 1
            n = CInt(maxLengths.Item(col))
            s = _table.Item(col)
            table &= s & New String(SPACE_CHAR, n - s.Length)
            If col < _tableCols - 1 Then
                table &= New String(SPACE_CHAR, PADDING_TABLE_COLUMNS)
            End If
        Next col
        table &= LINE_BREAK

        ' table.Length already includes the line break, so the underline is one character longer
        ' than the header line. When indented, the indent is left out of the count and written as
        ' spaces.
        If _tableIndent Then
            table &= New String(SPACE_CHAR, INDENT_WIDTH) & _
                New String(LINE_CHAR, table.Length - INDENT_WIDTH)
        Else
            table &= New String(LINE_CHAR, table.Length)
        End If
        table &= LINE_BREAK

        ' Start with first row after the headers.
        row = _tableCols
        Do While True
            If _tableIndent Then
                table &= New String(SPACE_CHAR, INDENT_WIDTH)
            End If
            ' Add row.
            For col As Integer = 0 To _tableCols - 1
                n = CInt(maxLengths.Item(col))
                s = _table.Item(row + col)
                table &= s & New String(SPACE_CHAR, n - s.Length)
                If col < _tableCols - 1 Then
                    table &= New String(SPACE_CHAR, PADDING_TABLE_COLUMNS)
                End If
            Next col
            row = row + _tableCols
            If row >= _table.Count Then
                Exit Do
            End If
            ' Finish previous row.
            table &= LINE_BREAK
        Loop
           
        ' Line breaks go only between rows, so the table ends without one and the next Add call
        ' continues on the last row's line.
        _text &= table
    End Sub
    ''' <summary>
    ''' A line break, 80 line characters, then a blank line.
    ''' </summary>
    Public Shared Function EvalItemSeparator() As String
        Return LINE_BREAK & New String(LINE_CHAR, LENGTH_EVAL_ITEM_SEPARATOR) & _
            LINE_BREAK & LINE_BREAK
    End Function
End Class
