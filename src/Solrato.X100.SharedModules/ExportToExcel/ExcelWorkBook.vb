Imports Syncfusion.XlsIO

Namespace ExportToExcel

''' -----------------------------------------------------------------------------
''' <summary>
''' Models a Microsoft Excel workbook.
''' </summary>
''' <remarks>
''' </remarks>
''' -----------------------------------------------------------------------------
Public Class ExcelWorkBook


#Region "Construction"
    ''' <summary>
    ''' The workbook starts with one default sheet so it is never empty. The first CreateWorkSheet
    ''' call replaces that sheet.
    ''' </summary>
    Public Sub New()
        _myWorkBook = Syncfusion.XlsIO.ExcelUtils.CreateWorkbook(1)
        _removeFirstWorkbookOnNewSheet = True
        _myWorkSheets = New ExcelWorkSheetCollection
    End Sub
#End Region


#Region "Properties"
    Public Function CreateWorkSheet(ByVal name As String) As ExcelWorkSheet
        ' The collection rejects a repeated name with DuplicateKey. By that point Create has
        ' already run.
        Dim syncworksheet As Syncfusion.XlsIO.IWorksheet = _myWorkBook.Worksheets.Create(name)
        Dim worksheet As New ExcelWorkSheet(syncworksheet)
        _myWorkSheets.Add(name, worksheet)
        
        ' Index 0 is removed only after the new sheet exists, so the workbook keeps at least one
        ' sheet at every step.
        If _removeFirstWorkbookOnNewSheet Then
            _myWorkBook.Worksheets.Remove(0)
            _removeFirstWorkbookOnNewSheet = False
        End If

        Return worksheet
    End Function

    Public Sub Save(ByVal fileName As String)
        ' Saving using Syncfusions XlsIO has the strange behavior of getting stuck in a 
        ' message loop if the file path has never been used to save an Excel file BEFORE
        ' in the same single-threaded application domain. 
        ' This can be avoided by subscribing to the FileSaved event and removing it after
        ' the save. The event is not even raised if the problem occurs and still we need
        ' an event handler to detect if the problem occured.

        ' In an ASP.Net application the problem will not occur because there are 
        ' multiple threads of execution which can each host windows message loops.
        ' In other types of applications (e.g. WinForms) it will occur.

        SyncLock _workbooksBeingSaved_st
            _workbooksBeingSaved_st.Add(_myWorkBook)
        End SyncLock
        ' The shared list keeps the workbook referenced until OnFileSaved runs or the save throws.
        ' Both paths remove the handler and the list entry.
        AddHandler _myWorkBook.OnFileSaved, AddressOf OnFileSavedHandler
        Try
            ' The file is always written in XLS format, whatever extension the name has.
            _myWorkBook.SaveAs(fileName, ExcelSaveType.SaveAsXLS)
        Catch ex As Exception
            ' Undo both registrations before rethrowing, so a failed save leaves no handler or
            ' list entry behind.
            RemoveHandler _myWorkBook.OnFileSaved, AddressOf OnFileSavedHandler
            SyncLock _workbooksBeingSaved_st
                _workbooksBeingSaved_st.Remove(_myWorkBook)
            End SyncLock
            ' Most likely an exception will occur if the problem occurs
            ' so we need to make sure the event handler is removed anyways.
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Remove the event handler used to detect file save problems.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub OnFileSavedHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            RemoveHandler _myWorkBook.OnFileSaved, AddressOf OnFileSavedHandler
            SyncLock _workbooksBeingSaved_st
                _workbooksBeingSaved_st.Remove(_myWorkBook)
            End SyncLock
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.LogException(ex)
        End Try
    End Sub

    Public ReadOnly Property WorkSheets() As ExcelWorkSheetCollection
        Get
            WorkSheets = _myWorkSheets
        End Get
    End Property

    ''' <summary>
    '''     The underlying SyncfusionWorkbook.
    ''' <remarks>
    '''     Use with care in order not to bypass business logic, but allow deviation for 
    '''     customizations.
    ''' </remarks>
    ''' </summary>  
    Public ReadOnly Property SyncfusionWorkbook() As Syncfusion.XlsIO.IWorkbook
        get
            Return _myWorkBook
        End get
    End Property
#End Region


#Region "Functions"

    Public Sub Close()
        If Not _myWorkBook Is Nothing Then
            _myWorkBook.Close()
            ' Clearing the field makes a second Close do nothing. Other members that use the
            ' workbook fail after this.
            _myWorkBook = Nothing
        End If
    End Sub 

#End Region


#Region "Fields"
    Private _myWorkBook As Syncfusion.XlsIO.IWorkbook
    Private _removeFirstWorkbookOnNewSheet As Boolean = False

    Private _myWorkSheets As ExcelWorkSheetCollection

    Private Shared _workbooksBeingSaved_st As New List(Of Syncfusion.XlsIO.IWorkbook)
#End Region


End Class

End Namespace
