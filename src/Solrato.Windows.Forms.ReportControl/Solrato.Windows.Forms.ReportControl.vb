' Wraps native printer and device-context handles, holds the settings a caller passes to show a
' report, and loads and saves report section definitions and layouts as .brp storage files in the
' report storage directory. PrinterStatus opens a handle by printer name and reads status, driver,
' port and comment text through it. DataManager is created once, on first use, and reads every
' .brp file at that point; ReportConfiguration checks layout names against it. Each file holds
' numbered section definitions and numbered templates. A per-file map between section index and
' section name links each template's section layouts back to their definitions on load and on
' save.
Imports Solrato.ExceptionManagement
Imports System.IO
Imports Solrato.Windows.Forms.ReportControl.ReportData
Imports Solrato.Windows.Forms.ReportControl.Solrato.Components.Bdata2
Imports Solrato.Windows.Forms.ReportControl.Solrato.Components.Bvbutl

#Region "PrinterStatus"

''' <summary>
''' Holds at most one open printer handle. A zero handle means no printer is open, and every
''' property then returns an empty string without calling out.
''' </summary>
Public Class PrinterStatus
  Implements IDisposable

#Region " Private Members "

  ''' <summary>
  ''' ChangePrinter and ClosePrinterHandle reset this to zero whenever no printer is open, so the
  ''' properties can test it before each call.
  ''' </summary>
  Dim _printerHandle As Integer = 0
  Dim _printerName As String

  'Status constants
  Const PRINTER_STATUS_BUSY As Integer = &H200
  Const PRINTER_STATUS_DOOR_OPEN As Integer = &H400000
  Const PRINTER_STATUS_ERROR As Integer = &H2
  Const PRINTER_STATUS_INITIALIZING As Integer = &H8000
  Const PRINTER_STATUS_IO_ACTIVE As Integer = &H100
  Const PRINTER_STATUS_MANUAL_FEED As Integer = &H20
  Const PRINTER_STATUS_NO_TONER As Integer = &H40000
  Const PRINTER_STATUS_NOT_AVAILABLE As Integer = &H1000
  Const PRINTER_STATUS_OFFLINE As Integer = &H80
  Const PRINTER_STATUS_OUT_OF_MEMORY As Integer = &H200000
  Const PRINTER_STATUS_OUTPUT_BIN_FULL As Integer = &H800
  Const PRINTER_STATUS_PAGE_PUNT As Integer = &H80000
  Const PRINTER_STATUS_PAPER_JAM As Integer = &H8
  Const PRINTER_STATUS_PAPER_OUT As Integer = &H10
  Const PRINTER_STATUS_PAPER_PROBLEM As Integer = &H40
  Const PRINTER_STATUS_PAUSED As Integer = &H1
  Const PRINTER_STATUS_PENDING_DELETION As Integer = &H4
  Const PRINTER_STATUS_PRINTING As Integer = &H400
  Const PRINTER_STATUS_PROCESSING As Integer = &H4000
  Const PRINTER_STATUS_TONER_LOW As Integer = &H20000
  Const PRINTER_STATUS_USER_INTERVENTION As Integer = &H100000
  Const PRINTER_STATUS_WAITING As Integer = &H2000
  Const PRINTER_STATUS_WARMING_UP As Integer = &H10000

#End Region

#Region " Constructors/Dispose "

  Public Sub New()
    MyBase.New()
  End Sub

  ''' <summary>
  ''' Opens the named printer at once. If it cannot be opened, the instance stays usable and reports
  ''' empty strings.
  ''' </summary>
  Public Sub New(ByVal printerName As String)
    Me.New()
    ChangePrinter(printerName)
  End Sub

  ''' <summary>
  ''' Closes any earlier handle before the handle field is passed to OpenPrinter, so switching
  ''' printers does not leave the old handle open. A zero result from OpenPrinter resets the field
  ''' to zero, which the properties read as "no printer".
  ''' </summary>
  Public Sub ChangePrinter(ByVal printerName As String)
    _printerName = printerName
    ClosePrinterHandle()
    If OpenPrinter(_printerName, _printerHandle, 0) = 0 Then
      _printerHandle = 0
    End If
  End Sub

  ''' <summary>
  ''' Calling Dispose more than once does nothing further, because ClosePrinterHandle zeroes the
  ''' handle after closing it.
  ''' </summary>
  Public Sub Dispose() Implements IDisposable.Dispose
    ClosePrinterHandle()
  End Sub

  ''' <summary>
  ''' Zeroing after ClosePrinter lets both Dispose and ChangePrinter call this without closing the
  ''' same handle twice.
  ''' </summary>
  Private Sub ClosePrinterHandle()
    If _printerHandle <> 0 Then
      ClosePrinter(_printerHandle)
      _printerHandle = 0
    End If
  End Sub

#End Region

  ''' <summary>
  ''' Checks the bits in a fixed order and returns the text for the first one that is set, so the
  ''' order of the If lines decides which state wins. For example, &amp;H410 (paper out plus
  ''' printing) gives "Paper out", because the paper-out test comes before the printing test.
  ''' </summary>
  Private Shared Function TranslatePrinterStatus(ByVal statusNumber As Integer) As String
    'Only decode and return the "most critical" status
    If (statusNumber And PRINTER_STATUS_NO_TONER) = PRINTER_STATUS_NO_TONER Then Return "No toner"
    If (statusNumber And PRINTER_STATUS_PAPER_JAM) = PRINTER_STATUS_PAPER_JAM Then Return "Paper jam"
    If (statusNumber And PRINTER_STATUS_PAPER_OUT) = PRINTER_STATUS_PAPER_OUT Then Return "Paper out"
    If (statusNumber And PRINTER_STATUS_PAGE_PUNT) = PRINTER_STATUS_PAGE_PUNT Then Return "Page punt"
    If (statusNumber And PRINTER_STATUS_BUSY) = PRINTER_STATUS_BUSY Then Return "Busy"
    If (statusNumber And PRINTER_STATUS_DOOR_OPEN) = PRINTER_STATUS_DOOR_OPEN Then Return "Door open"
    If (statusNumber And PRINTER_STATUS_ERROR) = PRINTER_STATUS_ERROR Then Return "Error"
    If (statusNumber And PRINTER_STATUS_IO_ACTIVE) = PRINTER_STATUS_IO_ACTIVE Then Return "Active"
    If (statusNumber And PRINTER_STATUS_MANUAL_FEED) = PRINTER_STATUS_MANUAL_FEED Then Return "Manual feed"
    If (statusNumber And PRINTER_STATUS_NOT_AVAILABLE) = PRINTER_STATUS_NOT_AVAILABLE Then Return "Not available"
    If (statusNumber And PRINTER_STATUS_OUT_OF_MEMORY) = PRINTER_STATUS_OUT_OF_MEMORY Then Return "Out of memory"
    If (statusNumber And PRINTER_STATUS_OUTPUT_BIN_FULL) = PRINTER_STATUS_OUTPUT_BIN_FULL Then Return "Output bin full"
    If (statusNumber And PRINTER_STATUS_PAPER_PROBLEM) = PRINTER_STATUS_PAPER_PROBLEM Then Return "Paper problem"
    If (statusNumber And PRINTER_STATUS_PAUSED) = PRINTER_STATUS_PAUSED Then Return "Paused"
    If (statusNumber And PRINTER_STATUS_PENDING_DELETION) = PRINTER_STATUS_PENDING_DELETION Then Return "Pending deletion"
    If (statusNumber And PRINTER_STATUS_PRINTING) = PRINTER_STATUS_PRINTING Then Return "Printing"
    If (statusNumber And PRINTER_STATUS_PROCESSING) = PRINTER_STATUS_PROCESSING Then Return "Processing"
    If (statusNumber And PRINTER_STATUS_TONER_LOW) = PRINTER_STATUS_TONER_LOW Then Return "Toner low"
    If (statusNumber And PRINTER_STATUS_USER_INTERVENTION) = PRINTER_STATUS_USER_INTERVENTION Then Return "User intervention"
    If (statusNumber And PRINTER_STATUS_WAITING) = PRINTER_STATUS_WAITING Then Return "Waiting"
    If (statusNumber And PRINTER_STATUS_WARMING_UP) = PRINTER_STATUS_WARMING_UP Then Return "Warming up"
    If (statusNumber And PRINTER_STATUS_INITIALIZING) = PRINTER_STATUS_INITIALIZING Then Return "Initializing"
    If (statusNumber And PRINTER_STATUS_OFFLINE) = PRINTER_STATUS_OFFLINE Then Return "Offline"
    ' Reached only when none of the known bits is set. A value of exactly zero gives "Ready",
    ' while a nonzero value with no known bit, such as &H1000000, falls through to "".
    If statusNumber = 0 Then Return "Ready"
    Return ""
  End Function

#Region " Public Properties "

  Public ReadOnly Property PrinterName() As String
    Get
      Return _printerName
    End Get
  End Property

  ''' <summary>
  ''' Returns "" both when no printer is open and when uGetPrinterStatus returns a nonzero code.
  ''' Callers therefore cannot tell either case apart from an unrecognised status.
  ''' </summary>
  Public ReadOnly Property Status() As String
    Get
      If _printerHandle = 0 Then Return ""
      Dim statusNumber As Integer
      Dim rc As Integer
      rc = uGetPrinterStatus(_printerHandle, statusNumber)
      If rc <> 0 Then Return ""
      Return TranslatePrinterStatus(statusNumber)
    End Get
  End Property

  ''' <summary>
  ''' Passes a 1024-character buffer and its length. The returned count marks how much of the buffer
  ''' holds the name, and a count of zero or less yields "".
  ''' </summary>
  Public ReadOnly Property DriverName() As String
    Get
      If _printerHandle = 0 Then Return ""
      Dim stringBuffer As String = Space(1024)
      Dim returnedLength As Integer
      returnedLength = uGetPrinterDriverName(_printerHandle, stringBuffer, stringBuffer.Length)
      If returnedLength <= 0 Then Return ""
      Return stringBuffer.Substring(0, returnedLength)
    End Get
  End Property

  ''' <summary>
  ''' Same buffer-and-length pattern as DriverName, with uGetPrinterPortName filling the buffer.
  ''' </summary>
  Public ReadOnly Property PortName() As String
    Get
      If _printerHandle = 0 Then Return ""
      Dim stringBuffer As String = Space(1024)
      Dim returnedLength As Integer
      returnedLength = uGetPrinterPortName(_printerHandle, stringBuffer, stringBuffer.Length)
      If returnedLength <= 0 Then Return ""
      Return stringBuffer.Substring(0, returnedLength)
    End Get
  End Property

  ''' <summary>
  ''' Same buffer-and-length pattern, with uGetPrinterComment filling the buffer.
  ''' </summary>
  Public ReadOnly Property Comment() As String
    Get
      If _printerHandle = 0 Then Return ""
      Dim stringBuffer As String = Space(1024)
      Dim returnedLength As Integer
      returnedLength = uGetPrinterComment(_printerHandle, stringBuffer, stringBuffer.Length)
      If returnedLength <= 0 Then Return ""
      Return stringBuffer.Substring(0, returnedLength)
    End Get
  End Property

#End Region 'end public properties

End Class 'printer status

#End Region

#Region "ReferenceDC"

''' <summary>
''' Owns a device-context handle passed in by code in this assembly (the constructor is Friend) and
''' deletes it on Dispose.
''' </summary>
Public Class ReferenceDC
  Implements IDisposable

  Dim _dc As Integer

  Friend Sub New(ByVal referenceDC As Integer)
    _dc = referenceDC
  End Sub

  ''' <summary>
  ''' DeleteDC runs only for a nonzero handle, and the field is zeroed afterwards. A second Dispose
  ''' therefore does nothing, and DC reads 0 from then on.
  ''' </summary>
  Public Sub Dispose() Implements IDisposable.Dispose
    If _dc <> 0 Then
      DeleteDC(_dc)
      _dc = 0
    End If
  End Sub

  Public ReadOnly Property DC() As Integer
    Get
      Return _dc
    End Get
  End Property

End Class

#End Region

#Region "ReportConfiguration"

''' <summary>
''' Holds the configuration for a report to be used as parameter for the client which presents the report.
''' </summary>
Public Class ReportConfiguration

#Region " Private Members "

  Private _reportLayoutName As String = ""
  Private _reportSections As New ReportSectionItemCollection()

#End Region

#Region "Public Interface"

  ''' <summary>
  ''' Builds the item first, then throws if Contains reports the display name as already present.
  ''' Uniqueness is thus checked by display name, not by section name. Note that the item
  ''' constructor takes the display name before the section name.
  ''' </summary>
  Public Sub AddReportSection(ByVal sectionName As String, ByVal displayName As String, Optional ByVal key As Object = Nothing, Optional ByVal includedByDefault As Boolean = True)
    Dim section As ReportSectionItem
    section = New ReportSectionItem(displayName, sectionName, key, includedByDefault)
    If _reportSections.Contains(displayName) Then
      Throw New ReportConfigurationException(ReportConfigurationExceptionType.DisplayNameIsNotUnique)
    Else
      _reportSections.Add(section)
    End If
  End Sub

  ''' <summary>
  ''' Returns the live collection, so callers can change it directly without going through
  ''' AddReportSection's duplicate check.
  ''' </summary>
  Public ReadOnly Property ReportSections() As ReportSectionItemCollection
    Get
      Return _reportSections
    End Get
  End Property

  'an empty string, represents the Default-Layout!
  Public Property ReportLayoutName() As String
    Get
      Return _reportLayoutName
    End Get
    Set(ByVal value As String)
      ' Nothing and "" skip the check and are stored as given. Any other name must be a key of
      ' DataManager.Instance.ReportLayouts, whose lookup ignores case: "standard" passes for a
      ' stored "Standard" but is kept in the caller's spelling. The first use here creates the
      ' DataManager and loads all report files.
      If value IsNot Nothing AndAlso value <> "" Then
        If Not DataManager.Instance.ReportLayouts.ContainsKey(value) Then
          Throw New PrepareReportException(PrepareReportExceptionType.InvalidReportLayoutName)
        End If
      End If
      _reportLayoutName = value
    End Set
  End Property

#End Region

End Class

#Region "ReportConfigurationException"


''' <summary>
''' Represents the exceptions which can occur while handling the report configuration
''' </summary>
Public Class ReportConfigurationException
  Inherits SolratoException

  ''' <summary>
  ''' The type of this configuration exception
  ''' </summary>
  Public ReadOnly Property Type() As ReportConfigurationExceptionType
    Get
      ' Parses the base class's Type text back to the enum, ignoring case. Every constructor
      ' passes type.ToString(), for example "DisplayNameIsNotUnique", so the text maps back to the
      ' member the exception was built from.
      Return System.Enum.Parse(GetType(ReportConfigurationExceptionType), MyBase.Type, True)
    End Get
  End Property

#Region " Constructors "

  ''' <summary>
  ''' Constructor with the type only
  ''' </summary>
  ''' <param name="type">The type of the exception</param>
  Public Sub New(ByVal type As ReportConfigurationExceptionType)
    MyBase.New(type.ToString())
  End Sub

  ''' <summary>
  ''' Constructor with an inner exception
  ''' </summary>
  ''' <param name="type">the type of the exception</param>
  ''' <param name="exception">The inner exception</param>
  Public Sub New(ByVal type As ReportConfigurationExceptionType, ByVal exception As Exception)
    MyBase.New(type.ToString(), exception)
  End Sub

  ''' <summary>
  ''' Constructor with arguments
  ''' </summary>
  ''' <param name="type">The type of the exception</param>
  ''' <param name="arguments">The arguments</param>
  Public Sub New(ByVal type As ReportConfigurationExceptionType, ByVal arguments As String())
    MyBase.new(type.ToString(), arguments)
  End Sub

#End Region

End Class

#End Region

#End Region

Namespace ReportData

#Region " Manager "

  ''' <summary>
  ''' Central component to load and store report definitions and layouts to/from local storage.
  ''' </summary>
  Friend Class DataManager

#Region " Consts "

    ''' <summary>
    ''' Selects which of the two AppsInfo markers IsReportFileOfType compares against.
    ''' </summary>
    Private Enum ReportFileType
      Report
      Import
    End Enum

    ''' <summary>
    ''' StoreReportFile writes this as the second AppsInfo line, and LoadReportStorage requires it,
    ''' with exact case, through IsReportFileOfType.
    ''' </summary>
    Const CONST_REPORTFILE As String = "SOLRATO_Report_File"
    Const CONST_EXPORTFLAG As String = "Exported_Report_File"

#End Region

#Region " Private members "

    ''' <summary>
    ''' Set by Instance on first access. The constructor is private, so Instance is the only place
    ''' an object is created.
    ''' </summary>
    Private Shared _instance As DataManager
    ''' <summary>
    ''' Definitions from all files together. Each item keeps the name of the file it came from, and
    ''' StoreReportFile uses that name to write it back to the same file.
    ''' </summary>
    Private _reportDefinitions As New rdReportSectionDefinitionCollection
    ''' <summary>
    ''' Layouts keyed by name. A layout name found in several files becomes one item holding the
    ''' section layouts from all of them.
    ''' </summary>
    Private _reportLayouts As New rdReportLayoutCollection

#End Region 'end private members

#Region " Contructors "

    ''' <summary>
    ''' Loading runs inside the constructor. If a bad file throws, _instance stays unset, and the
    ''' next Instance access retries the full load.
    ''' </summary>
    Private Sub New()
      'Load storage of definitions and layouts
      LoadReportStorage()
    End Sub

#End Region

    ''' <summary>
    ''' For each .brp file, opens it and checks its AppsInfo marker. It then reads Sect1, Sect2, …
    ''' under Parameters until the library reports -42, and Tmpl1, Tmpl2, … under Templates the same
    ''' way. Any other open failure throws and stops loading the remaining files.
    ''' </summary>
    Private Sub LoadReportStorage()
      Dim files As String()
      Dim file As String
      Dim reportDefinition As rdReportSectionDefinitionItem
      Dim layoutDefinition As rdReportLayoutItem
      Dim rc As Integer
      Dim sectionIndex As Integer
      Dim storageHandle As Integer
      Dim parametersStorage As Integer
      Dim templatesStorage As Integer
      Dim currentSectionStorage As Integer
      Dim currentTemplateStorage As Integer

      files = Directory.GetFiles(reportStorageDirectory, "*.brp")
      For Each file In files
        ' A three-letter extension in the GetFiles pattern also matches longer extensions such as
        ' ".brpx", so this test, which ignores case, keeps only files that really end in .brp.
        If file.ToUpper.EndsWith(".BRP") Then
          Try
            ' Per-file map from section index text to section name. For example, it is {"1":
            ' "Header", "2": "Body"} when Sect1 and Sect2 hold those sections, and a template's
            ' section layout stored as Sect2 is then named "Body".
            Dim indexAndSectionNameMap As New Hashtable

            'open report file
            storageHandle = dStgFileOpen(Path.Combine(reportStorageDirectory, file), 0, 0)
            If storageHandle = 0 Then
              rc = dGetLastErr()
              Throw New ReportManagementException(ReportManagementExceptionType.LoadError_CouldNotOpenStorage, New String() {file, rc.ToString})
            End If

            'check if its the correct filetype
            If Not IsReportFileOfType(storageHandle, ReportFileType.Report) Then
              Throw New ReportManagementException(ReportManagementExceptionType.InvalidFileTypeOfStorageFile)
            End If

            Try

              'open parameter storage
              parametersStorage = dStgOpen(storageHandle, "Parameters", 0)
              If parametersStorage <= 0 Then Throw New ReportManagementException(ReportManagementExceptionType.LoadError_MissingSubStorage, New String() {file, parametersStorage.ToString})

              'open layout storages
              templatesStorage = dStgOpen(storageHandle, "Templates", 0)
              If templatesStorage <= 0 Then Throw New ReportManagementException(ReportManagementExceptionType.LoadError_MissingSubStorage, New String() {file, templatesStorage.ToString})

              'Load Reportdefinitions which are stored in the file
              sectionIndex = 1
              Do
                currentSectionStorage = dStgOpen(parametersStorage, "Sect" + sectionIndex.ToString, 0)
                If currentSectionStorage > 0 Then
                  ' Only the bare file name is passed. StoreReportFile later combines it with
                  ' reportStorageDirectory when writing back.
                  reportDefinition = New rdReportSectionDefinitionItem(Path.GetFileName(file))
                  reportDefinition.LoadSection(currentSectionStorage)
                  _reportDefinitions.Add(reportDefinition)
                  dStgClose(currentSectionStorage)
                  ' Hashtable.Add would throw on a duplicate key, but each index appears once per
                  ' file and the map is created fresh for every file.
                  indexAndSectionNameMap.Add(sectionIndex.ToString, reportDefinition.Name)
                Else
                  rc = dGetLastErr()
                  If rc = -42 Then Exit Do   'error -42 says that there is no further substorage
                  Throw New ReportManagementException(ReportManagementExceptionType.LoadError_CouldNotOpenStorage, New String() {file, rc.ToString})
                End If
                sectionIndex += 1
              Loop

              'Load Layouts
              sectionIndex = 1
              Do
                currentTemplateStorage = dStgOpen(templatesStorage, "Tmpl" + sectionIndex.ToString, 0)
                If currentTemplateStorage > 0 Then
                  layoutDefinition = New rdReportLayoutItem
                  ' Section layouts are named through the map, so the definitions loop must finish
                  ' before the templates are read.
                  rc = layoutDefinition.LoadLayouts(currentTemplateStorage, indexAndSectionNameMap)
                  dStgClose(currentTemplateStorage)
                  If rc <> 0 Then Throw New ReportManagementException(ReportManagementExceptionType.LoadError_CouldNotOpenStorage, New String() {file, rc.ToString})
                  ' A layout name already seen in an earlier file is merged into the existing item
                  ' instead of added, because Add would throw on the duplicate key.
                  If _reportLayouts.ContainsKey(layoutDefinition.Name) Then
                    _reportLayouts.Item(layoutDefinition.Name).AddLayouts(layoutDefinition)
                  Else
                    _reportLayouts.Add(layoutDefinition)
                  End If
                Else
                  rc = dGetLastErr()
                  If rc = -42 Then Exit Do   'error -42 says that there is no further substorage
                  Throw New ReportManagementException(ReportManagementExceptionType.LoadError_CouldNotOpenStorage, New String() {file, rc.ToString})
                End If
                sectionIndex += 1
              Loop
            Finally
              If parametersStorage > 0 Then dStgClose(parametersStorage)
              If templatesStorage > 0 Then dStgClose(templatesStorage)
            End Try

          Finally
            ' Zeroed so that the next file's Finally does not close this handle a second time.
            If storageHandle <> 0 Then dStgFileClose(storageHandle)
            storageHandle = 0
          End Try
        End If
      Next
    End Sub

    ''' <summary>
    ''' Rewrites the whole storage. It deletes .brp files no longer referenced by any definition,
    ''' then recreates each referenced file from scratch with its AppsInfo marker, its own
    ''' definitions and every layout. Throws unless allowDesigner is set, and stops at the first
    ''' failed write.
    ''' </summary>
    Friend Sub StoreReportFile()
      Dim definitionIndex, storageHandle As Integer
      Dim sectionIndexMap As New Hashtable
      Dim countLayouts As Integer
      Dim rootStorage As Integer
      Dim currentSectionStorage As Integer
      Dim countParameters As Integer
      Dim returnCode As Integer
      Dim data, fileName, storageFile As String
      Dim definition As rdReportSectionDefinitionItem
      Dim layoutDefinition As rdReportLayoutItem
      Dim currentTemplateStorage As Integer
      ' Case-insensitive, so file names that differ only in case are written as one storage file.
      Dim storageFiles As New Hashtable(StringComparer.OrdinalIgnoreCase)

      If Not allowDesigner Then Throw New ReportManagementException(ReportManagementExceptionType.SaveError_DataManagerIsReadOnly)

      'clean up report file storages which are there...
      For Each definition In _reportDefinitions
        If Not storageFiles.ContainsKey(definition.ReportStorageFileName) Then
          storageFiles.Add(definition.ReportStorageFileName, definition.ReportStorageFileName)
        End If
      Next definition
      ' Removes files whose definitions have all been deleted; without this step they would be
      ' loaded again next time.
      For Each fileName In Directory.GetFiles(reportStorageDirectory, "*.brp")
        If fileName.ToUpper.EndsWith(".BRP") Then
          If Not storageFiles.ContainsKey(Path.GetFileName(fileName)) Then
            File.Delete(fileName)
          End If
        End If
      Next fileName

      'update/ insert all used report file storages
      For Each storageFile In storageFiles.Values
        sectionIndexMap.Clear()

        Try

          'create storage file
          storageHandle = dStgFileCreate(Path.Combine(reportStorageDirectory, storageFile), 0)
          If storageHandle = 0 Then Throw New ReportManagementException(ReportManagementExceptionType.SaveError_CouldNotWriteStorage, New String() {dGetLastErr.ToString})

          'save app info
          rootStorage = storageHandle
          ' IsReportFileOfType compares only the second line, so that line must stay equal to
          ' CONST_REPORTFILE for the file to load again.
          data = "1" + vbLf + CONST_REPORTFILE
          returnCode = dStmSave(rootStorage, "AppsInfo", data, data.Length)
          If returnCode <> 0 Then Throw New ReportManagementException(ReportManagementExceptionType.SaveError_CouldNotWriteStorage, New String() {returnCode.ToString})

          'open parameter storage
          countParameters = dStgOpen(rootStorage, "Parameters", 3)
          If countParameters = 0 Then Throw New ReportManagementException(ReportManagementExceptionType.SaveError_CouldNotWriteStorage, New String() {dGetLastErr.ToString})

          'save section definitions
          definitionIndex = 1
          For Each definition In _reportDefinitions
            If String.Compare(definition.ReportStorageFileName, storageFile, True) = 0 Then
              Try
                ' Records the name-to-index pair that layoutDefinition.Store uses to put each
                ' section layout under its definition's number. Hashtable.Add throws if two
                ' definitions in this file share a name.
                sectionIndexMap.Add(definition.Name, definitionIndex.ToString)
                currentSectionStorage = dStgOpen(countParameters, "Sect" + definitionIndex.ToString, 3)
                If currentSectionStorage = 0 Then Throw New ReportManagementException(ReportManagementExceptionType.SaveError_CouldNotWriteStorage, New String() {dGetLastErr.ToString})
                returnCode = definition.StoreSection(currentSectionStorage)
                If returnCode <> 0 Then Throw New ReportManagementException(ReportManagementExceptionType.SaveError_CouldNotWriteStorage, New String() {returnCode.ToString})
                definitionIndex += 1
              Finally
                dStgClose(currentSectionStorage)
                currentSectionStorage = 0
              End Try
            End If
          Next

          'open templates storage
          countLayouts = dStgOpen(rootStorage, "Templates", 3)
          If countLayouts = 0 Then Throw New ReportManagementException(ReportManagementExceptionType.SaveError_CouldNotWriteStorage, New String() {dGetLastErr.ToString})

          'save layouts
          definitionIndex = 1
          For Each layoutDefinition In _reportLayouts
            Try

              currentTemplateStorage = dStgOpen(countLayouts, "Tmpl" + definitionIndex.ToString(), 3)
              If currentTemplateStorage = 0 Then Throw New ReportManagementException(ReportManagementExceptionType.SaveError_CouldNotWriteStorage, New String() {dGetLastErr.ToString})
              returnCode = layoutDefinition.Store(currentTemplateStorage, sectionIndexMap)
              If returnCode <> 0 Then Throw New ReportManagementException(ReportManagementExceptionType.SaveError_CouldNotWriteStorage, New String() {returnCode.ToString})

            Finally
              If currentTemplateStorage <> 0 Then dStgClose(currentTemplateStorage)
              currentTemplateStorage = 0
            End Try
            definitionIndex += 1
          Next

          'commit data to file
          returnCode = dStgFileSave(rootStorage, 0, "")
          If returnCode <> 0 Then Throw New ReportManagementException(ReportManagementExceptionType.SaveError_CouldNotWriteStorage, New String() {returnCode.ToString})

        Finally
          ' Sub-storages are closed before the file handle. All three variables are reset so the
          ' next file's Finally cannot close them again.
          If countParameters <> 0 Then dStgClose(countParameters)
          countParameters = 0

          If countLayouts <> 0 Then dStgClose(countLayouts)
          countLayouts = 0

          If rootStorage <> 0 Then dStgFileClose(rootStorage)
          rootStorage = 0
        End Try
      Next storageFile
    End Sub

    ''' <summary>
    ''' Returns False instead of throwing when the AppsInfo size or content cannot be read.
    ''' </summary>
    Private Shared Function IsReportFileOfType(ByVal rootStorageHandle As Integer, ByVal type As ReportFileType) As Boolean
      Dim rc As Integer
      Dim data As String
      Dim dataLength As Integer
      Dim dataSplit As String()
      rc = dStmGetSize(rootStorageHandle, "AppsInfo", dataLength)
      If rc <> 0 Then Return False
      ' Leaves one extra character of room beyond the stored size; the result is cut back to
      ' dataLength afterwards.
      data = Space(dataLength + 1)
      rc = dStmLoad(rootStorageHandle, "AppsInfo", data, data.Length, dataLength)
      If rc <> 0 Then Return False
      data = data.Substring(0, dataLength)
      ' The stream holds two LF-separated lines, and only the second is compared. For a report
      ' file the comparison is case-sensitive. E.g. "1" & vbLf & "SOLRATO_Report_File" yields
      ' "SOLRATO_Report_File".
      dataSplit = data.Split(vbLf.ToCharArray)
      data = dataSplit(1)
      Select Case type
        Case ReportFileType.Import
          If data = CONST_EXPORTFLAG Then Return True
        Case ReportFileType.Report
          If data.Equals(CONST_REPORTFILE) Then Return True
      End Select
      Return False
    End Function

#Region " Public Methods & Properites "

    ''' <summary>
    ''' _reportLayouts.Item throws ArgumentException for an unknown layout name, which is matched
    ''' ignoring case. An unknown section name, matched with case, yields Nothing from the
    ''' Hashtable.
    ''' </summary>
    Friend Function GetReportSectionLayout(ByVal reportSectionName As String, ByVal layoutName As String) As rdReportSectionLayoutItem
      Dim layout As rdReportLayoutItem
      layout = _reportLayouts.Item(layoutName)
      Return layout.SectionLayouts.Item(reportSectionName)
    End Function

    Friend Function GetReportSectionParameters(ByVal reportSectionName As String) As rdReportSectionParameters
      Return _reportDefinitions.Item(reportSectionName).Parameters
    End Function

    Friend ReadOnly Property ReportDefinitions() As rdReportSectionDefinitionCollection
      Get
        Return _reportDefinitions
      End Get
    End Property

    Friend ReadOnly Property ReportLayouts() As rdReportLayoutCollection
      Get
        Return _reportLayouts
      End Get
    End Property

#End Region

#Region " Shared Methods & Properties "

    ''' <summary>
    ''' The first access runs the full load of the storage directory; later accesses return the same
    ''' object.
    ''' </summary>
    Friend Shared ReadOnly Property Instance() As DataManager
      Get
        If _instance Is Nothing Then
          _instance = New DataManager
        End If
        Return _instance
      End Get
    End Property

#End Region

  End Class

#End Region

#Region " report Layout "

  ''' <summary>
  ''' One named layout: a map from section name to that section's layout, possibly gathered from
  ''' several storage files.
  ''' </summary>
  Friend Class rdReportLayoutItem

#Region " Private members "

    Private _name As String
    ''' <summary>
    ''' A default Hashtable, so section names are case-sensitive here, unlike layout names in
    ''' rdReportLayoutCollection.
    ''' </summary>
    Private _sectionLayouts As New System.Collections.Hashtable

#End Region

#Region " Constructor "

    Public Sub New()
      MyBase.New()
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Reads the name from LayoutInformation, then Sect1, Sect2, … until -42, naming each section
    ''' layout through indexAndSectioNameMap. Returns 0 on success or the library's error code; the
    ''' caller closes storageHandle.
    ''' </summary>
    Friend Function LoadLayouts(ByVal storageHandle As Integer, ByVal indexAndSectioNameMap As Hashtable) As Integer
      Dim rc, dataLen As Integer
      Dim count, currentTemplateStorage As Integer
      Dim data As String
      Dim layoutItem As rdReportSectionLayoutItem
      Dim valuePair() As String

      dStmGetSize(storageHandle, "LayoutInformation", dataLen)
      data = Space(dataLen + 2)
      dStmLoad(storageHandle, "LayoutInformation", data, data.Length, dataLen)
      data = data.Substring(0, dataLen)
      ' For example, "Name=Standard" splits into "Name" and "Standard", and the second part
      ' becomes the name.
      valuePair = data.Split("=".ToCharArray)
      _name = valuePair(1)

      count = 1
      Do
        currentTemplateStorage = dStgOpen(storageHandle, "Sect" + count.ToString, 0)
        If currentTemplateStorage > 0 Then
          'laden
          layoutItem = New rdReportSectionLayoutItem(indexAndSectioNameMap.Item(count.ToString).ToString)
          layoutItem.Load(currentTemplateStorage)
          _sectionLayouts.Add(layoutItem.Name, layoutItem)
          dStgClose(currentTemplateStorage)
        Else
          rc = dGetLastErr()
          If rc = -42 Then Exit Do
          GoTo Err_Ex
        End If
        count += 1
      Loop
      Return 0

Err_Ex:
      Return rc
    End Function

    ''' <summary>
    ''' Merges another file's section layouts into this one. Hashtable.Add throws ArgumentException
    ''' if a section name is already present.
    ''' </summary>
    Friend Sub AddLayouts(ByVal addlayout As rdReportLayoutItem)
      Dim layoutsec As rdReportSectionLayoutItem
      For Each layoutsec In addlayout.SectionLayouts.Values
        _sectionLayouts.Add(layoutsec.Name, layoutsec)
      Next
    End Sub

    ''' <summary>
    ''' The name of a layout (stored as "Name=" + name of the layout).
    ''' </summary>
    Friend ReadOnly Property Name() As String
      Get
        Return _name
      End Get
    End Property

    Friend ReadOnly Property SectionLayouts() As Hashtable
      Get
        Return _sectionLayouts
      End Get
    End Property

    ''' <summary>
    ''' Changes only this item's name. A collection that already holds the item keeps the old key,
    ''' so rename it inside rdReportLayoutCollection by removing and re-adding it.
    ''' </summary>
    Friend Sub SetName(ByVal newName As String)
      _name = newName
    End Sub

    ''' <summary>
    ''' Writes "Name=" plus the name, the form LoadLayouts splits on "=". Each section layout then
    ''' goes under "Sect" plus its index from sectionNames, so {"Body": "2"} puts Body's layout in
    ''' Sect2. Names missing from the map are skipped. Returns 0 or the first error code.
    ''' </summary>
    Friend Function Store(ByVal storageHandle As Integer, ByVal sectionNames As Hashtable) As Integer
      Dim rc As Integer
      Dim data As String
      Dim layoutItem As rdReportSectionLayoutItem
      Dim ex_rc As Integer
      Dim sectionStorage As Integer

      data = "Name=" & _name
      rc = dStmSave(storageHandle, "LayoutInformation", data, data.Length)
      If rc <> 0 Then Return rc
      For Each layoutItem In _sectionLayouts.Values
        Try
          If sectionNames.ContainsKey(layoutItem.Name) Then
            sectionStorage = dStgOpen(storageHandle, "Sect" + DirectCast(sectionNames.Item(layoutItem.Name), String), 3)
            If sectionStorage = 0 Then
              ex_rc = dGetLastErr()
              ' Leaving through GoTo still runs the Finally, which closes only a nonzero
              ' sectionStorage.
              GoTo Err_Ex
            End If
            rc = layoutItem.Store(sectionStorage)
            If rc <> 0 Then
              ex_rc = rc
              GoTo Err_Ex
            End If
          End If
        Finally
          If sectionStorage <> 0 Then dStgClose(sectionStorage)
          sectionStorage = 0
        End Try
      Next
      Return 0

Err_Ex:
      Return ex_rc
    End Function

    Public Overrides Function ToString() As String
      Return _name
    End Function

#End Region

  End Class

  ''' <summary>
  ''' Holds layouts keyed by name, ignoring case. Enumeration yields the layout items, not their
  ''' keys, in Hashtable order.
  ''' </summary>
  Friend Class rdReportLayoutCollection
    Implements IEnumerable

#Region " Private members "

    Private _layouts As New Hashtable(CaseInsensitiveHashCodeProvider.Default, CaseInsensitiveComparer.Default)

#End Region

#Region " Contructors "

    Public Sub New()
      MyBase.New()
    End Sub

#End Region

#Region " Methods & Properties "

    ''' <summary>
    ''' Hashtable.Add throws ArgumentException when a layout with the same name, in any case, is
    ''' already present; LoadReportStorage checks ContainsKey first.
    ''' </summary>
    Friend Sub Add(ByVal layout As rdReportLayoutItem)
      _layouts.Add(layout.Name, layout)
    End Sub

    ''' <summary>
    ''' Throws a bare ArgumentException for an unknown name instead of returning Nothing.
    ''' </summary>
    Friend Function Item(ByVal layoutName As String) As rdReportLayoutItem
      If Not _layouts.Contains(layoutName) Then Throw New ArgumentException
      Return _layouts.Item(layoutName)
    End Function

    Public Function ContainsKey(ByVal layoutName As String) As Boolean
      Return _layouts.ContainsKey(layoutName)
    End Function

    Friend ReadOnly Property Count() As Integer
      Get
        Return _layouts.Count
      End Get
    End Property

    ''' <summary>
    ''' Removing a name that is not present does nothing.
    ''' </summary>
    Friend Sub Remove(ByVal layoutName As String)
      _layouts.Remove(layoutName)
    End Sub

#End Region

    Public Function GetEnumerator() As System.Collections.IEnumerator _
    Implements System.Collections.IEnumerable.GetEnumerator
      Return _layouts.Values.GetEnumerator
    End Function

  End Class

#End Region

End Namespace
