' Turns grid contents into tab-separated text and wraps named tables into XML. Both Grid2String
' overloads walk an inclusive rectangle of cells and skip hidden rows and columns. They write
' number cells with invariant formatting and all other cells as their formatted text, then join
' the rows with line feeds. Table2XML builds a Table element that has a Name attribute, numbered
' column and row caption nodes, and a CDATA data node. A Grid2String result is a plain string and
' can be passed in as that data.
Imports Solrato.XmlManagement
Imports System.Collections.Specialized
Imports System.Globalization
Imports System.Xml
Imports Syncfusion.Windows.Forms.Grid

Public Class Table2ExportXML


    ''' <summary>
    ''' Extracts data from the grid (start cell-end cell) and return this data as 
    ''' a string with the cell values separated by the "tabulatur"-character and
    ''' the rows separated by the "newline"-character
    ''' </summary>
    ''' <param name="grid">Grid</param>
    ''' <param name="startRow">First row</param>
    ''' <param name="startColumn">First column</param>
    ''' <param name="endRow">Last row</param>
    ''' <param name="endColumn">Last column</param>
    Public Shared Function Grid2String(ByVal grid As GridDataBoundGrid, ByVal startRow As Integer, ByVal startColumn As Integer, ByVal endRow As Integer, ByVal endColumn As Integer) As String
        Dim line As String = ""
        Dim result As String = ""
        Dim row As Integer = 0
        Dim column As Integer = 0
        Dim firstField As Boolean = True
        ' Both bounds are inclusive. If startRow is greater than endRow, the loop never runs and
        ' an empty string is returned.
        For row = startRow To endRow
            If Not grid.Model.Rows.Hidden(row) Then
                For column = startColumn To endColumn
                    If Not grid.Model.Cols.Hidden(column) Then
                        ' This overload decides by the cell's declared value type, not by the
                        ' value it currently holds. The GridControl overload instead tests the
                        ' runtime type of CellValue.
                        If grid(row, column).CellValueType Is GetType(Double) Then
                            ' An empty number cell still adds a tab, so the field count stays
                            ' right. For example, cells "a", empty, "b" build "a", then "a" plus a
                            ' tab, then "a", two tabs and "b", which is three fields.
                            If grid(row, column).Text.Length > 0 Then
                                If firstField Then
                                    ' Invariant formatting writes 1.5 as "1.5" even under a
                                    ' culture that uses a decimal comma.
                                    line = CType(grid(row, column).CellValue, Double).ToString(NumberFormatInfo.InvariantInfo)
                                Else
                                    line += vbTab & CType(grid(row, column).CellValue, Double).ToString(NumberFormatInfo.InvariantInfo)
                                End If
                            Else
                                ' Add empty cell
                                line += vbTab
                            End If
                        Else
                            If firstField Then
                                line = grid(row, column).FormattedText
                            Else
                                line += vbTab & grid(row, column).FormattedText
                            End If
                        End If
                        firstField = False
                    End If
                Next column

                ' Whether a separator is added depends on result being empty, not on a row count.
                ' So if the first visible row produces an empty line, it adds nothing, and no line
                ' feed is put before the next row.
                If result.Length = 0 Then
                    result = line
                Else
                    result += vbLf & line
                End If
                line = ""
                ' firstField is reset here so that each new row starts without a leading tab.
                firstField = True
            End If
        Next row
        Return result
    End Function

    ''' <summary>
    ''' Same walk and formatting as the data-bound overload; only the test for number cells differs.
    ''' </summary>
    Public Shared Function Grid2String(ByVal grid As GridControl, ByVal startRow As Integer, ByVal startColumn As Integer, ByVal endRow As Integer, ByVal endColumn As Integer) As String
        Dim line As String = ""
        Dim result As String = ""
        Dim row As Integer = 0
        Dim column As Integer = 0
        Dim firstField As Boolean = True
        For row = startRow To endRow
            If Not grid.Model.Rows.Hidden(row) Then
                For column = startColumn To endColumn
                    If Not grid.Model.Cols.Hidden(column) Then
                        ' A cell whose value is Nothing fails this TypeOf test and is written
                        ' through FormattedText.
                        If TypeOf (grid(row, column).CellValue) Is Double Then
                            If grid(row, column).Text.Length > 0 Then
                                If firstField Then
                                    line = CType(grid(row, column).CellValue, Double).ToString(NumberFormatInfo.InvariantInfo)
                                Else
                                    line += vbTab & CType(grid(row, column).CellValue, Double).ToString(NumberFormatInfo.InvariantInfo)
                                End If
                            Else
                                ' Add empty cell
                                line += vbTab
                            End If
                        Else
                            If firstField Then
                                line = grid(row, column).FormattedText
                            Else
                                line += vbTab & grid(row, column).FormattedText
                            End If
                        End If
                        firstField = False
                    End If
                Next column

                If result.Length = 0 Then
                    result = line
                Else
                    result += vbLf & line
                End If
                line = ""
                firstField = True
            End If
        Next row
        Return result
    End Function


    ''' <summary>
    ''' Caption nodes are numbered from 1 in the order of their collection. If columns or rows is
    ''' Nothing, no nodes of that kind are added.
    ''' </summary>
    Public Shared Function Table2XML(ByVal name As String, ByVal columns As StringCollection, ByVal rows As StringCollection, ByVal data As String) As XmlElement
        Dim col As Integer = 0
        Dim row As Integer = 0
        Dim table As XmlSection = New XmlSection("<Table></Table>")

        table.AddAttribute("Name", name)

        If Not columns Is Nothing Then
            For Each s As String In columns
                col += 1
                ' For example, columns "Time" and "Resp" give nodes named Column1 and Column2 that
                ' hold those texts.
                table.AddChildNode("Column" & col, s, XmlSectionValueNodeType.Text)
            Next s
        End If

        If Not rows Is Nothing Then
            For Each s As String In rows
                row += 1
                table.AddChildNode("Row" & row, s, XmlSectionValueNodeType.Text)
            Next s
        End If

        ' The data goes into a CDATA node, so the tab and line-feed separators from Grid2String
        ' stay as written text.
        table.AddChildNode("Data", data, XmlSectionValueNodeType.CDATA)
        Return table.Root
    End Function

End Class
