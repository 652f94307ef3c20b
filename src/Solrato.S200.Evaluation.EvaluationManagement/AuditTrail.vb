' Exposes an audit trail held in an AuditTrailSettings object, which keeps a block of unsaved
' change entries and a list of saved file versions, each with its own entries. The same data is
' rendered three ways: as an XML section, as rows on an Excel worksheet, and as rows of a report
' table. New entries, string persistence and committing are all forwarded to the settings object,
' and the dialogs receive both this instance and that settings object. AuditTrailEntryItem is the
' change-and-comment pair that every one of these paths reads.
Imports Solrato.S200.SharedModules.ExportToExcel
Imports Solrato.XmlManagement
Imports Solrato.Windows.Forms.ReportControl

Friend Class AuditTrail

#Region "Privates"
    ''' <summary>
    ''' Created once in the constructor and handed to every AuditTrailForm, so the dialogs and the
    ''' exports work on the same entries.
    ''' </summary>
    Private _auditTrailSettings As AuditTrailSettings
    Private _auditTrailForm As AuditTrailForm
    Private _currentVersion As Integer
#End Region 'Privates

#Region "Constructor"

    Friend Sub New()
        _auditTrailSettings = New AuditTrailSettings
    End Sub

#End Region 'Constructor

#Region "Public Methods Internal"

    ''' <summary>
    ''' Builds AuditTrail &gt; UnsavedChanges &gt; Change elements, then AuditTrail &gt;
    ''' SavedChanges &gt; FileVersions &gt; File elements with nested Change elements. The
    ''' UnsavedChanges and FileVersions elements are written even when they have no children.
    ''' </summary>
    Friend Function ExportToXML() As XmlSection
        Dim xSection As New XmlSection("<AuditTrail></AuditTrail>")
        Dim xSectionOfUnsavedChanges As New XmlSection("<UnsavedChanges></UnsavedChanges>")
        For Each anAuditTrailEntry As AuditTrailEntryItem In _auditTrailSettings.UnsavedAuditTrail.AuditTrailEntryItemCollection
            Dim xSectionOfAnAuditTrailEntry As New XmlSection("<Change></Change>")
            xSectionOfAnAuditTrailEntry.AddAttribute("Text", anAuditTrailEntry.Change)
            ' The comment is stored as CDATA, so free text containing markup characters stays
            ' intact.
            xSectionOfAnAuditTrailEntry.AddChildNode("Comment", anAuditTrailEntry.Comment, XmlSectionValueNodeType.CDataType)
            xSectionOfUnsavedChanges.AddChildSection(xSectionOfAnAuditTrailEntry)
        Next
        xSection.AddChildSection(xSectionOfUnsavedChanges)
        Dim xSectionOfSavedChanges As New XmlSection("<SavedChanges></SavedChanges>")
        Dim xSectionOfFileVersion As New XmlSection("<FileVersions></FileVersions>")
        For Each aFileVersionItem As FileVersionItem In _auditTrailSettings.FileVersionItemCollection
            Dim xSectionOfAFileVersion As New XmlSection("<File></File>")
            xSectionOfAFileVersion.AddAttribute("Version", aFileVersionItem.Version.ToString)
            ' The date is written with DateTime.ToString, so its format follows the current
            ' culture.
            xSectionOfAFileVersion.AddAttribute("Date", aFileVersionItem.DateAndTime.ToString)
            xSectionOfAFileVersion.AddAttribute("User", aFileVersionItem.User)
            For Each anAuditTrailEntry As AuditTrailEntryItem In aFileVersionItem.AuditTrailEntryItemCollection
                Dim xSectionOfAnAuditTrailEntry As New XmlSection("<Change></Change>")
                xSectionOfAnAuditTrailEntry.AddAttribute("Text", anAuditTrailEntry.Change)
                xSectionOfAnAuditTrailEntry.AddChildNode("Comment", anAuditTrailEntry.Comment, XmlSectionValueNodeType.CDataType)
                xSectionOfAFileVersion.AddChildSection(xSectionOfAnAuditTrailEntry)
            Next
            xSectionOfFileVersion.AddChildSection(xSectionOfAFileVersion)
        Next
        xSectionOfSavedChanges.AddChildSection(xSectionOfFileVersion)
        xSection.AddChildSection(xSectionOfSavedChanges)
        Return xSection
    End Function

    ''' <summary>
    ''' Writes a title and a blank row, then either the unsaved block or the "No Unsaved Changes"
    ''' line. The saved block is written only when saved changes exist.
    ''' </summary>
    Friend Sub ExportToExcel(ByVal workSheet As ExcelWorkSheet)
        workSheet.InsertTextRow("Audit Trail")
        workSheet.GotoNextRow()
        ' Unsaved Changes
        If (_auditTrailSettings.UnsavedChangesExist) Then
            workSheet.InsertTextRow("Unsaved Changes")
            workSheet.InsertTextRow("Change", "Comment")
            For Each anAuditTrailEntry As AuditTrailEntryItem In _auditTrailSettings.UnsavedAuditTrail.AuditTrailEntryItemCollection
                workSheet.InsertTextRow(anAuditTrailEntry.Change, anAuditTrailEntry.Comment)
            Next
            workSheet.GotoNextRow()
        Else
            workSheet.InsertTextRow("No Unsaved Changes")
        End If
        ' Saved Changes
        If (_auditTrailSettings.SavedChangesExist) Then
            workSheet.InsertTextRow("Audit Trail")
            Dim currentRowNumber As Integer
            ' From here on, cells are addressed by explicit row and column instead of by
            ' sequential row insertion. This lets a version's Version, Date and User share a row
            ' with its first change.
            currentRowNumber = workSheet.CurrentRowNumber
            workSheet.InsertText("Version", New ExcelCell(currentRowNumber, 1))
            workSheet.InsertText("Date", New ExcelCell(currentRowNumber, 2))
            workSheet.InsertText("User", New ExcelCell(currentRowNumber, 3))
            workSheet.InsertText("Change", New ExcelCell(currentRowNumber, 4))
            workSheet.InsertText("Comment", New ExcelCell(currentRowNumber, 5))
            currentRowNumber = currentRowNumber + 1
            For Each aFileVersionItem As FileVersionItem In _auditTrailSettings.FileVersionItemCollection
                workSheet.InsertText(aFileVersionItem.Version.ToString, New ExcelCell(currentRowNumber, 1))
                workSheet.InsertText(aFileVersionItem.DateAndTime.ToString, New ExcelCell(currentRowNumber, 2))
                workSheet.InsertText(aFileVersionItem.User, New ExcelCell(currentRowNumber, 3))
                ' Each entry takes its own row, and the version details appear only on the first
                ' of them. A version with no entries still uses one row. For example, with the
                ' header on row r, a version with two entries fills rows r+1 and r+2, and a
                ' following empty version fills row r+3.
                If (aFileVersionItem.NumberOfEntries > 0) Then
                    For Each anAuditTrailEntry As AuditTrailEntryItem In aFileVersionItem.AuditTrailEntryItemCollection
                        workSheet.InsertText(anAuditTrailEntry.Change, New ExcelCell(currentRowNumber, 4))
                        workSheet.InsertText(anAuditTrailEntry.Comment, New ExcelCell(currentRowNumber, 5))
                        currentRowNumber = currentRowNumber + 1
                    Next
                Else
                    currentRowNumber = currentRowNumber + 1
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Adds one report row per unsaved entry, followed by the saved versions. Table.TableName tells
    ''' the report which of the two groups a row belongs to.
    ''' </summary>
    Friend Sub Print(ByVal e As PrepareReportSectionEventArgs)
        Dim firstEntry As Boolean
        Dim aTableRowItem As TableRowItem
        ' Unsaved Changes
        For Each anAuditTrailEntry As AuditTrailEntryItem In _auditTrailSettings.UnsavedAuditTrail.AuditTrailEntryItemCollection
            aTableRowItem = e.TableRows.AddTableRow
            aTableRowItem.SetColumnVariable("Table.TableName", "Unsaved Changes")
            aTableRowItem.SetColumnVariable("Table.Change", anAuditTrailEntry.Change)
            aTableRowItem.SetColumnVariable("Table.Comment", anAuditTrailEntry.Comment)
        Next
        ' Saved Changes
        For Each aFileVersionItem As FileVersionItem In _auditTrailSettings.FileVersionItemCollection
            ' Reset for each version so that its first change is written onto the row that already
            ' carries Version, Date and User. Later changes get new rows that set only TableName.
            ' A version without entries leaves a single row with no Change or Comment.
            firstEntry = True
            aTableRowItem = e.TableRows.AddTableRow
            aTableRowItem.SetColumnVariable("Table.TableName", "Audit Trail")
            aTableRowItem.SetColumnVariable("Table.Version", aFileVersionItem.Version.ToString)
            aTableRowItem.SetColumnVariable("Table.Date", aFileVersionItem.DateAndTime.ToString)
            aTableRowItem.SetColumnVariable("Table.User", aFileVersionItem.User)
            For Each anAuditTrailEntry As AuditTrailEntryItem In aFileVersionItem.AuditTrailEntryItemCollection
                If firstEntry Then
                    firstEntry = False
                Else
                    aTableRowItem = e.TableRows.AddTableRow
                    aTableRowItem.SetColumnVariable("Table.TableName", "Audit Trail")
                End If
                aTableRowItem.SetColumnVariable("Table.Change", anAuditTrailEntry.Change)
                aTableRowItem.SetColumnVariable("Table.Comment", anAuditTrailEntry.Comment)
            Next
        Next
    End Sub

    ''' <summary>
    ''' An omitted comment is stored as an empty string.
    ''' </summary>
    Friend Sub AddAuditTrailEntry(ByVal change As String, Optional ByVal comment As String = "")
        _auditTrailSettings.AddAuditTrailEntry(change, comment)
    End Sub

    ''' <summary>
    ''' A new form is created on each call and replaces the previous one in _auditTrailForm. False
    ''' is passed here, while OnSaveFile passes True.
    ''' </summary>
    Friend Sub ShowAuditTrail(ByVal parent As Form)
        _auditTrailForm = New AuditTrailForm(Me, _auditTrailSettings, False)
        _auditTrailForm.DoModal(parent)
    End Sub

    Friend Function OnSaveFile(ByVal parent As Form) As Boolean
        _auditTrailForm = New AuditTrailForm(Me, _auditTrailSettings, True)
        ' Only a DialogResult of OK yields True; any other result, such as a cancelled dialog,
        ' gives False.
        If (_auditTrailForm.DoModal(parent) = DialogResult.OK) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The settings object serializes itself to a string; OpenFromStream passes such a string back
    ''' to LoadSettings.
    ''' </summary>
    Friend Function SaveAsStream() As String
        Return _auditTrailSettings.SaveSettings
    End Function

    Friend Sub OpenFromStream(ByVal stream As String)
        _auditTrailSettings.LoadSettings(stream)
    End Sub

    Friend Sub CommitChanges()
        _auditTrailSettings.UpdateSettings()
    End Sub

#End Region 'Public Methods Internal

#Region "Public Properties Internal"

    Friend ReadOnly Property CurrentVersion() As Integer
        Get
            ' One more than the number of saved versions, so three saved versions give 4 and an
            ' empty list gives 1.
            Return _auditTrailSettings.FileVersionItemCollection.Count + 1
        End Get
    End Property

#End Region 'Public Properties Internal

End Class

''' <summary>
''' Mutable pair of change text and comment text, read by the XML, Excel and report exports.
''' </summary>
Public Class AuditTrailEntryItem

#Region "Privates"
    Private _change As String
    Private _comment As String
#End Region 'Privates

#Region "Constructor"
    Public Sub New(ByVal change As String, ByVal comment As String)
        _change = change
        _comment = comment
    End Sub
#End Region 'Constructor

#Region "Public Properties Internal"
    Friend Property Comment() As String
        Get
            Return _comment
        End Get
        Set(ByVal Value As String)
            _comment = Value
        End Set
    End Property

    Friend Property Change() As String
        Get
            Return _change
        End Get
        Set(ByVal Value As String)
            _change = Value
        End Set
    End Property
#End Region 'Public Properties Internal

#Region "Public Methods Internal"
    ''' <summary>
    ''' Overwrites both values, exactly as the constructor does, so the item still holds a single
    ''' change and comment afterwards.
    ''' </summary>
    Friend Sub AddAuditTrailEntry(ByVal change As String, ByVal comment As String)
        _change = change
        _comment = comment
    End Sub

#End Region 'Public Methods Internal

End Class
