' Event data passed while a report section is prepared. It exposes the section's variables and
' table rows and keeps the ListLabel engine and printer name for the helper methods. Handlers can
' ask the engine whether a field or variable is used, create a reference device context for the
' printer, and read an object's height or width directly from the section's layout text. Dispose
' clears the engine and section references. After that, the "is used" checks return True through
' their catch blocks, and GetVariableProperty throws.
Imports Solrato.Windows.Forms.ReportControl.Solrato.Components.Bvbutl

Public Class PrepareReportSectionEventArgs
    Inherits EventArgs
    Implements IDisposable

    Private _section As ReportSectionItem
    Private _ll As combit.ListLabel14.ListLabel
    Private _printerName As String

    Friend Sub New(ByVal section As ReportSectionItem, ByVal ll As combit.ListLabel14.ListLabel, ByVal printerName As String)
        _section = section
        _ll = ll
        _printerName = printerName
    End Sub

    Public ReadOnly Property ReportSection() As ReportSectionItem
        Get
            Return _section
        End Get
    End Property

    Public ReadOnly Property Variables() As VariableCollection
        Get
            Return _section.Variables
        End Get
    End Property

    Public ReadOnly Property TableRows() As TableRowCollection
        Get
            Return _section.TableRows
        End Get
    End Property

    ''' <summary>
    ''' Opens the printer by name and reads its driver name into a 1024-character buffer. It then
    ''' closes the printer and creates a DC from the driver and printer names. The raw handle is
    ''' wrapped in a ReferenceDC.
    ''' </summary>
    Public Function GetReferenceDC() As ReferenceDC
        Try
            Dim driverName As String = ""
            Dim printerHandle As Integer
            If OpenPrinter(_printerName, printerHandle, 0) Then
                driverName = Space(1024)
                Dim ln As Integer = uGetPrinterDriverName(printerHandle, driverName, driverName.Length)
                ' A non-negative result is taken as the name's length, and trimming to it removes
                ' the buffer's space padding.
                If (ln >= 0) Then
                    driverName = driverName.Substring(0, ln)
                End If
                ln = ClosePrinter(printerHandle)
            End If
            If driverName.Length = 0 Then
                Throw New PrepareReportException(PrepareReportExceptionType.FailedToCreateReferenceDC)
            Else
                Dim dc As Integer = CreateDC(driverName, _printerName, vbNullString, 0)
                If dc = 0 Then
                    Throw New PrepareReportException(PrepareReportExceptionType.FailedToCreateReferenceDC)
                End If
                Return New ReferenceDC(dc)
            End If
        Catch ex As Exception
            Throw New PrepareReportException(PrepareReportExceptionType.FailedToCreateReferenceDC)
        End Try
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _ll = Nothing
        _section = Nothing
    End Sub

    ''' <summary>
    ''' Any exception from the engine call makes this report the field as used.
    ''' </summary>
    Public Function IsColumnVariableUsed(ByVal columnVariableName As String) As Boolean
        Try
            Return _ll.Core.LlPrintIsFieldUsed(columnVariableName)
        Catch ex As Exception
            Return True
        End Try
    End Function

    Public Function IsVariableUsed(ByVal variableName As String) As Boolean
        Try
            Return _ll.Core.LlPrintIsVariableUsed(variableName)
        Catch ex As Exception
            Return True
        End Try
    End Function

    Public Function GetVariableProperty(ByVal variableName As String, ByVal variableProperty As VariableProperties) As Integer
        Dim property_Name As String
        Dim property_Value As Integer = 0
        Dim propStart As Integer
        Dim propEnd As Integer
        Dim objStart As Integer
        Dim layout As String = _section.ReportSectionLayout.Layout
        Dim idx As Integer

        ' Looks the name up in the declared variables first, then in the column variables, and
        ' replaces it with the stored Name. A name in neither throws VariableNameNotFound.
        If _section.ReportSectionParameters.Variables.Contains(variableName) Then
            variableName = _section.ReportSectionParameters.Variables(variableName).Name
        ElseIf _section.ReportSectionParameters.ColumnVariables.Contains(variableName) Then
            variableName = _section.ReportSectionParameters.ColumnVariables(variableName).Name
        Else
            Throw New PrepareReportException(PrepareReportExceptionType.VariableNameNotFound)
        End If

        ' A variable object is located by "Variablename=" followed by the name and a carriage
        ' return. The nearest "[Object]" header before that point marks where the object starts.
        idx = layout.IndexOf("Variablename=" & variableName & vbCr)
        If idx >= 0 Then
            objStart = layout.LastIndexOf("[Object]", idx, idx)
            If objStart = -1 Then
                Throw New PrepareReportException(PrepareReportExceptionType.UnknownFileFormat)
            End If
            If variableProperty = VariableProperties.ObjectHeigth Then
                property_Name = "Position/Height="
            Else
                property_Name = "Position/Width="
            End If
            property_Value = objStart

        Else
            ' Otherwise the name is treated as a table column: the first "Text=" plus name match
            ' leads back to the nearest "[Column]" header.
            idx = layout.IndexOf("Text=" & variableName)
            If idx = -1 Then
                Throw New PrepareReportException(PrepareReportExceptionType.VariableIsNotUsedInLayout)
            End If
            objStart = layout.LastIndexOf("[Column]", idx, idx)
            If objStart = -1 Then
                Throw New PrepareReportException(PrepareReportExceptionType.UnknownFileFormat)
            End If
            If variableProperty = VariableProperties.ObjectHeigth Then
                property_Name = "Height="
            Else
                property_Name = "Width="
            End If
            property_Value = objStart
        End If

        ' The search for the key starts at the object's header, so the first matching key after
        ' that header is read.
        propStart = layout.IndexOf(property_Name, property_Value)
        If propStart = -1 Then
            Throw New PrepareReportException(PrepareReportExceptionType.UnknownFileFormat)
        End If
        propStart += property_Name.Length

        ' The text after the key, up to the next carriage return, is converted with CInt and
        ' divided by 100. For example, "Height=2970" gives 29.7, which CInt rounds to 30.
        propEnd = CInt(layout.Substring(propStart).Split(vbCr.ToCharArray())(0))
        Return CInt(propEnd / 100)
    End Function

    ''' <summary>
    ''' Uses the same lookup, so a name declared both as a variable and as a column variable
    ''' resolves as a variable.
    ''' </summary>
    Public Function GetColumnVariableProperty(ByVal columnVariableName As String, ByVal variableProperty As VariableProperties) As Integer
        Return GetVariableProperty(columnVariableName, variableProperty)
    End Function
End Class
