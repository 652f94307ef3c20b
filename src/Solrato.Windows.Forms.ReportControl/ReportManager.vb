#Region "Imports Statements"

Imports System.Collections.Specialized
Imports System.IO
Imports System.Drawing.Printing
Imports Solrato.Windows.Forms.ReportControl.ReportData
Imports Solrato.Windows.Forms.ReportControl.Designer

#End Region

''' <summary>
''' Provides ways to manage (design) reports.
''' </summary>
Public Class ReportManager
	Implements IDisposable

#Region "Events"

	''' <summary>
	''' Event type used for preparing a report section to be printed.
	''' </summary>
	Public Event PrepareReportSection(ByVal sender As Object, ByVal e As PrepareReportSectionEventArgs)
	
	''' <summary>
	''' Event type used for displaying a help topic.
	''' </summary>
	Public Event DisplayHelpTopic(ByVal sender As Object, ByVal e As DisplayHelpTopicEventArgs)

#End Region

#Region "Public Methods"

	''' <summary>
	''' Constructs the report management.
	''' </summary>
	''' <param name="allowDesigner">Whether to allow the designer</param>
	Public Sub New(ByVal allowDesigner As Boolean)

		' Set report storage directory to an appdata directory relative to the location of the
		' report manager dll (also use *.brp)
		Dim dllFI As New FileInfo(Me.GetType.Assembly.Location)

		' Reports are looked up in an "AppData" folder next to the assembly file, not in the
		' user's application data folder.
		[Global].reportStorageDirectory = Path.Combine(dllFI.DirectoryName, "AppData")

		[Global].allowDesigner = allowDesigner

		' Initialize the reportdirectory in the report manager.
		' The initialization is done (for the single instance) at a point where 
		' re-initializing is not an issue, ie. when the designer allows.

		Dim reportReader As ReportData.rdReportSectionDefinitionCollection = _
			DataManager.Instance.ReportDefinitions

		' Reading ReportDefinitions above forces DataManager to load the stored reports before
		' write access is checked. If any .brp file is read-only, the designer flag is cleared
		' first, so it stays off even though the constructor throws.
		If (allowDesigner AndAlso Not VerifyWriteAccess([Global].reportStorageDirectory)) Then
			' One or more files is read-only
			[Global].allowDesigner = False
			Throw New ReportManagementException(ReportManagementExceptionType.OneOrMoreBRPFilesAreReadOnly_CannotAllowTheDesigner)
		End If

	End Sub 'New

	''' <summary>
	''' Constructs the report management.
	''' </summary>
	''' <param name="reportStorageDirectory">Storage directory for the reports</param>
	''' <param name="allowDesigner">Whether to allow the designer</param>
	Public Sub New(ByVal reportStorageDirectory As String, ByVal allowDesigner As Boolean)

		[Global].reportStorageDirectory = reportStorageDirectory

		[Global].allowDesigner = allowDesigner


		' Initialize the reportdirectory in the report manager.
		' The initialization is done (for the single instance) at a point where 
		' re-initializing is not an issue, ie. when the designer allows.

		Dim reportReader As ReportData.rdReportSectionDefinitionCollection = _
			DataManager.Instance.ReportDefinitions

		' Same check as the other constructor. The flag is cleared before the throw so the
		' designer stays disabled.
		If (allowDesigner AndAlso Not VerifyWriteAccess([Global].reportStorageDirectory)) Then
			' One or more files is read-only
			[Global].allowDesigner = False
			Throw New ReportManagementException(ReportManagementExceptionType.OneOrMoreBRPFilesAreReadOnly_CannotAllowTheDesigner)
		End If

	End Sub 'New

	''' <summary>
	''' Prints the report with printer dialog.
	''' </summary>
	''' <param name="parent">The form from which to "run" the designer</param>
	''' <param name="report">The report configuration to be printed</param>
	Public Sub PrintReportWithPrinterDialog(ByVal parent As Form, ByVal report As ReportConfiguration)

		Dim printerName As String = ""
		Using SelectPrinterDialogVar As New SelectPrinterDialog
 
		If (report Is Nothing) Then
			Throw New ReportConfigurationException(ReportConfigurationExceptionType.InvalidReportConfiguration_ObjectIsNothing)
		End If

		' The flag is reset before the dialog opens, so a call to Abort while the dialog is
		' shown cancels the print afterwards.
		[Global].abort = False
		If (SelectPrinterDialogVar.DoModal(parent, Me, printerName, report) <> DialogResult.OK) Then
			Exit Sub
		End If
		End Using

		If ([Global].abort = True) Then
			Exit Sub
		End If

		' Now do the printing and show a free "Printing..." dialog
		PrintReport(parent, printerName, report)
   
	End Sub 'PrintReportWithPrinterDialog
	
	''' <summary>
	''' Prints the report
	''' </summary>
	''' <param name="parent">The form from which to "run" the designer</param>
	''' <param name="printerName">The label in the printer selection dialog</param>
	''' <param name="report">The report configuration to be printed</param>
	Public Sub PrintReport( _
		ByVal parent As Form, _
		ByVal printerName As String, _
		ByVal report As ReportConfiguration)

		Dim abortDialog As PrintAbortDialog = Nothing

		Dim section As ReportSectionItem
 
		If (report Is Nothing) Then
			Throw New ReportConfigurationException(ReportConfigurationExceptionType.InvalidReportConfiguration_ObjectIsNothing)
		End If

		' Both a layout name and a non-empty layout for every section are required before any
		' printing starts. A missing one throws and names the section.
		If (report.ReportLayoutName = "") Then
			Throw New ReportConfigurationException(ReportConfigurationExceptionType.ReportLayoutNotSpecified)
		End If

		' Check that all report sections has a layout - else up with error
		For Each section In report.ReportSections
			If DataManager.Instance.GetReportSectionLayout(section.ReportSectionName, report.ReportLayoutName).Layout.Length = 0 Then
				Throw New ReportConfigurationException(ReportConfigurationExceptionType.ReportSectionNotFound, New String() {section.ReportSectionName})
			End If
		Next

		[Global].abort = False

		' Check that the printer name is one of the installed printers
		Dim validPrinterName As Boolean = False
		For Each printerNmeFromColl As String In PrinterSettings.InstalledPrinters
			' The match is exact and case-sensitive against the installed printer names.
			If printerNmeFromColl.Equals(printerName) Then
				validPrinterName = True
				Exit For
			End If
		Next
		If Not validPrinterName Then
			Throw New ReportManagementException(ReportManagementExceptionType.InvalidPrinterName)
		End If

		' The handler forwards section preparation to this manager's PrepareReportSection
		' event. The Finally block unhooks the handler and disposes the dialog even when
		' printing throws.
		Try

			abortDialog = New PrintAbortDialog

			' Add new eventhandler
			AddHandler abortDialog.PrepareReportSection, AddressOf Me.PrepareReportSectionHandler

			abortDialog.StartPrinting(parent, printerName, report, False, Nothing)

		Finally
   
			' Remove eventhandler
			RemoveHandler abortDialog.PrepareReportSection, AddressOf Me.PrepareReportSectionHandler
   
			abortDialog.Dispose()
			abortDialog = Nothing
		End Try

	End Sub 'PrintReport
	
	''' <summary>
	''' Prints the report to preview file with printer dialog.
	''' </summary>
	''' <param name="parent">The form from which to "run" the designer</param>
	''' <param name="report">The report configuration to be printed</param>
	''' <returns>The created preview file.</returns>
	Public Function PrintReportToPreviewFileWithPrinterDialog(ByVal parent As Form, ByVal report As ReportConfiguration) As PreviewFile

		Dim printerName As String = ""
		Using SelectPrinterDialogVar As New SelectPrinterDialog
 
		If (report Is Nothing) Then
			Throw New ReportConfigurationException(ReportConfigurationExceptionType.InvalidReportConfiguration_ObjectIsNothing)
		End If
 
		[Global].abort = False
		If (SelectPrinterDialogVar.DoModal(parent, Me, printerName, report) <> DialogResult.OK) Then
			' Nothing is returned both when the dialog is cancelled and when printing was
			' aborted during it.
			Return Nothing
		End If
		End Using

		If ([Global].abort = True) Then
			Return Nothing
		End If

		' Now do the printing and show a free "Printing..." dialog
		Return PrintReportToPreviewFile(parent, printerName, report)

	End Function
	
	''' <summary>
	''' Prints the report to preview file.
	''' </summary>
	''' <param name="parent">The form from which to "run" the designer</param>
	''' <param name="printerName">The label in the printer selection dialog</param>
	''' <param name="report">The report configuration to be printed</param>
	''' <returns>The created preview file.</returns>
	Public Function PrintReportToPreviewFile( _
		ByVal parent As Form, _
		ByVal printerName As String, _
		ByVal report As ReportConfiguration) As PreviewFile

		Dim abortDialog As PrintAbortDialog = Nothing

		Dim section As ReportSectionItem
 
		Dim previewFile As PreviewFile = Nothing
   
		If (report Is Nothing) Then
			Throw New ReportConfigurationException(ReportConfigurationExceptionType.InvalidReportConfiguration_ObjectIsNothing)
		End If

		If (report.ReportLayoutName = "") Then
			Throw New ReportConfigurationException(ReportConfigurationExceptionType.ReportLayoutNotSpecified)
		End If

		' Check that all report sections has a layout - else up with errror
		For Each section In report.ReportSections
			If DataManager.Instance.GetReportSectionLayout(section.ReportSectionName, report.ReportLayoutName).Layout.Length = 0 Then
				Throw New ReportConfigurationException(ReportConfigurationExceptionType.ReportSectionNotFound, New String() {section.ReportSectionName})
			End If
		Next

		[Global].abort = False

		' Check that the printer name is one of the installed printers
		Dim validPrinterName As Boolean = False
		For Each printerNmeFromColl As String In PrinterSettings.InstalledPrinters
			If printerNmeFromColl.Equals(printerName) Then
				validPrinterName = True
				Exit For
			End If
		Next
		If Not validPrinterName Then
			Throw New ReportManagementException(ReportManagementExceptionType.InvalidPrinterName)
		End If

		Try

			abortDialog = New PrintAbortDialog

			' Add new eventhandler
			AddHandler abortDialog.PrepareReportSection, AddressOf Me.PrepareReportSectionHandler

			' True selects preview-file output instead of printing to the printer.
			abortDialog.StartPrinting(parent, printerName, report, True, previewFile)

		Finally
   
			' Remove eventhandler
			RemoveHandler abortDialog.PrepareReportSection, AddressOf Me.PrepareReportSectionHandler
   
			abortDialog.Dispose()
			abortDialog = Nothing
		End Try

		Return previewFile

	End Function
 
	Private Sub PrepareReportSectionHandler(ByVal sender As Object, ByVal e As PrepareReportSectionEventArgs)

		RaiseEvent PrepareReportSection(Me, e)

	End Sub

	''' <summary>
	''' Calling this method aborts the printing and brings eventual "Printing..." dialogs to 
	''' disappear. 
	''' </summary>
	Public Shared Sub Abort()

		' Shared, so it sets the abort flag for every manager and every running print dialog,
		' not just one instance.
		[Global].abort = True

	End Sub 'Abort
	
	''' <summary>
	''' Runs the designer to manage reports.
	''' </summary>
	''' <param name="parent">The form from which to "run" the designer</param>
	''' <param name="isSolratoDeveloper">Whether the designer is used for a Solrato developer</param>
	Public Sub Design(ByVal parent As Form, ByVal isSolratoDeveloper As Boolean)
   
		Dim dataManagerDlg As New DataManagerDialog
		Try
		dataManagerDlg.DoModal(parent, isSolratoDeveloper)

		' The save prompt appears whenever the designer closes, whatever the dialog returned.
		' Answering Yes writes all report data back to storage.
		If (MessageBox.Show("Do you want to save changes?", "Solrato", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes) Then
			DataManager.Instance.StoreReportFile()
		End If

		Finally
		dataManagerDlg.Dispose()
		End Try

	End Sub 'Design
	
	''' <summary>
	''' Report layout names in the report configurations.
	''' </summary>
	Public ReadOnly Property ReportLayoutNames() As StringCollection
		Get
			' A new collection is built on each read, so changing it does not change the
			' stored layouts.
			Dim stringCollection As New StringCollection
			Dim layout As rdReportLayoutItem
   
			For Each layout In DataManager.Instance.ReportLayouts
				stringCollection.Add(layout.Name)
			Next
   
			Return stringCollection
   
		End Get
	End Property
	
	''' <summary>
	''' Report section names in the report configurations.
	''' </summary>
	Public ReadOnly Property ReportSectionNames() As StringCollection
		Get
			Dim stringCollection As New StringCollection
			Dim sectionDefinition As rdReportSectionDefinitionItem
   
			For Each sectionDefinition In DataManager.Instance.ReportDefinitions
				stringCollection.Add(sectionDefinition.Name)
			Next
   
			Return stringCollection
   
		End Get
	End Property

#End Region

#Region "Private Methods"

	''' <summary>
	''' Returns False as soon as one .brp file in the folder is read-only. A missing folder
	''' makes Directory.GetFiles throw.
	''' </summary>
	Private Shared Function VerifyWriteAccess(ByVal path As String) As Boolean
		' Check for read-only files

		Dim filePaths() As String
		Dim fileInfo As FileInfo

		filePaths = Directory.GetFiles(path, "*.brp")

		Dim filePath As String
		For Each filePath In filePaths
			' A three-character extension pattern also matches longer extensions such as
			' ".brpx", so the exact ending is checked again.
			If (filePath.ToUpper.EndsWith(".brp".ToUpper)) Then
				fileInfo = New FileInfo(filePath)
				If (fileInfo.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
					Return False ' read-only file
				End If
			End If
		Next

		' All files are writeable
		Return True
	End Function

#End Region

#Region "Protected Methods"

	Friend Sub DoDisplayHelpTopic(ByVal parent As Form, ByVal helpButton As HelpButtons)
		' The parent form, not this manager, is passed as the event sender.
		RaiseEvent DisplayHelpTopic(parent, New DisplayHelpTopicEventArgs(parent, helpButton))
	End Sub

#End Region

#Region "IDisposable Methods"
	Public Sub Dispose() Implements System.IDisposable.Dispose

	End Sub
#End Region
End Class
