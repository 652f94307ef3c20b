' Holds report section definitions in a collection keyed by name, where each definition carries a
' name, a storage file name and a set of variables and column variables. Definitions, layouts and
' parameters are written to and read from named streams of a storage handle through dStmSave,
' dStmGetSize and dStmLoad. Any non-zero result is treated as an error and handed straight back to
' the caller. A section's name must be loaded before its parameters, because the parameter object
' is rebuilt under that name. Layout text can also be moved to and from disk files, and parameters
' can be copied to the clipboard as a code template or a plain list.
#Region "Imports Statements"

Imports System.IO
Imports System.Text

Imports combit.ListLabel14

Imports Solrato.Windows.Forms.ReportControl.Solrato.Components.Bdata2.Bdata2

#End Region

Namespace ReportData
	''' <summary>
	''' Definitions are keyed by their Name without regard to case, and enumerating the collection
	''' yields the items themselves in the Hashtable's unspecified order.
	''' </summary>
	Friend Class rdReportSectionDefinitionCollection
		Implements IEnumerable

#Region "Members"
	
		''' <summary>
		''' Keys are section names and values are rdReportSectionDefinitionItem instances.
		''' </summary>
		Private _reportSectionDefinitions As Hashtable
	
#End Region
	
#Region "Constructors"
	
		Public Sub New()
    
			' The case-insensitive provider and comparer make "Sales" and "SALES" the same key for
			' Add, Item, Remove and ContainsKey.
			_reportSectionDefinitions = New Hashtable(CaseInsensitiveHashCodeProvider.Default, CaseInsensitiveComparer.Default)

		End Sub
	
#End Region
	
#Region "Friend Methods"
	
		Friend Sub Add(ByVal reportSectionDefinition As rdReportSectionDefinitionItem)
    
			' The key is taken at add time, and Hashtable.Add throws ArgumentException on a
			' duplicate key, so two items still carrying the default empty name cannot both be
			' added.
			_reportSectionDefinitions.Add(reportSectionDefinition.Name, reportSectionDefinition)
    
		End Sub
	
		Friend Function Item(ByVal reportSectionName As String) As rdReportSectionDefinitionItem
    
			' The Hashtable indexer would return Nothing for a missing key, so an unknown name is
			' turned into an ArgumentException instead.
			If _reportSectionDefinitions.ContainsKey(reportSectionName) = False Then
				Throw New ArgumentException
			End If
			Return CType(_reportSectionDefinitions(reportSectionName), rdReportSectionDefinitionItem)
    
		End Function
		
		Friend ReadOnly Property Count() As Integer
			Get
				Return _reportSectionDefinitions.Count
			End Get
		End Property
	
		Friend Sub Remove(ByVal reportSectionName As String)

			' Removing a name that is not present is silently ignored by Hashtable.Remove.
			_reportSectionDefinitions.Remove(reportSectionName)

		End Sub
	
		Friend Function ContainsKey(ByVal key As String) As Boolean
    
			Return _reportSectionDefinitions.ContainsKey(key)
    
		End Function
  
#End Region

#Region "IEnumerable"

		Friend Function GetEnumerator() As IEnumerator
    
			' Enumerates the Values collection, so For Each gets items rather than DictionaryEntry
			' pairs.
			Return (_reportSectionDefinitions.Values.GetEnumerator)
    
		End Function
  
		''' <summary>
		''' Explicit interface implementation that lets For Each work on the collection by
		''' delegating to GetEnumerator.
		''' </summary>
		Private Function IEnumerable_GetEnumerator() As IEnumerator _
			Implements IEnumerable.GetEnumerator
    
			Return Me.GetEnumerator
    
		End Function
  
#End Region 'IEnumerable

	End Class 'rdReportSectionDefinitionCollection
  
	''' <summary>
	''' A section definition pairs a name with its parameter set; the name is written to and read
	''' back from the "ParamSectInfo" stream.
	''' </summary>
	Friend Class rdReportSectionDefinitionItem
	
#Region "Members"

		Private _name As String
		Private _reportSectionParameters As rdReportSectionParameters
		Private _reportStorageFileName As String

#End Region

#Region "Constructors"

		Friend Sub New()
    
			_name = ""
			_reportStorageFileName = ""
			_reportSectionParameters = New rdReportSectionParameters("")

		End Sub
		
		Friend Sub New(ByVal reportStorageFileName As String)

			_name = ""
			' _name is still empty here, so the parameter set is created with an empty section
			' name.
			_reportSectionParameters = New rdReportSectionParameters(_name)
			_reportStorageFileName = reportStorageFileName

		End Sub
		
#End Region

#Region "Friend Methods"
		
		Friend ReadOnly Property Name() As String
			Get
				Return _name
			End Get
		End Property
		
		Friend ReadOnly Property Parameters() As rdReportSectionParameters
			Get
				Return _reportSectionParameters
			End Get
		End Property
		
		Friend ReadOnly Property ReportStorageFileName() As String
			Get
				Return _reportStorageFileName
			End Get
		End Property
		
		''' <summary>
		''' Writes the name to "ParamSectInfo" and then lets the parameters write their own streams,
		''' returning the first non-zero result or 0 when both succeed.
		''' </summary>
		Friend Function StoreSection(ByVal storageHandle As Integer) As Integer

			Dim result As Integer
			Dim buffer As String
    
			' Store section (definition) data to the storage
			buffer = _name
			result = dStmSave(storageHandle, "ParamSectInfo", buffer, buffer.Length)

			If (result) Then
				Return result
			End If
    
			' Store the reporting section parameters
			result = _reportSectionParameters.StoreParameters(storageHandle)
			If (result) Then
				Return result
			End If

			' No error - return 0
			Return 0

		End Function
		
		''' <summary>
		''' Mirrors StoreSection: it reads the name first, then replaces the parameter set and fills
		''' it from the variable streams.
		''' </summary>
		Friend Function LoadSection(ByVal storageHandle As Integer) As Integer

			Dim bufferLength As Integer
			Dim buffer As String

			Dim dataLength As Integer
			Dim result As Integer

			' Get section (definition) data from the storage
			Dim strStream As String = "ParamSectInfo"
			' Only dataLength is used from this call; the later load's result is the one tested.
			result = dStmGetSize(storageHandle, strStream, dataLength)
			bufferLength = dataLength
			' The buffer is two characters larger than the stored data, and dStmLoad reports the
			' real length back in dataLength. For example, 5 stored characters give a 7-space
			' buffer that is trimmed back to 5.
			buffer = Space(bufferLength + 2)
			Dim strLoadStream As String = "ParamSectInfo"
			result = dStmLoad(storageHandle, strLoadStream, buffer, buffer.Length, dataLength)
			If (result) Then
				Return result
			End If
			buffer = buffer.Substring(0, dataLength)
			_name = buffer
			' A fresh parameter object is needed because LoadParameters appends to its
			' collections; reusing the old one would mix the old variables with the newly loaded
			' ones.
			_reportSectionParameters = New rdReportSectionParameters(_name)
    
			' Load the report section parameters
			result = _reportSectionParameters.LoadParameters(storageHandle)

			If (result) Then
				Return result
			End If

			' No error - return 0
			Return 0

		End Function
		
		''' <summary>
		''' Changing the name after the item was added to rdReportSectionDefinitionCollection leaves
		''' its key unchanged and does not rename the parameter set.
		''' </summary>
		Friend Sub SetName(ByVal name As String)

			_name = name

		End Sub
		
		Friend Sub SetReportStorageFileName(ByVal fileName As String)

			_reportStorageFileName = fileName

		End Sub
		
		Public Overrides Function ToString() As String
    
			Return _name
    
		End Function
  
#End Region

	End Class 'rdReportSectionDefinitionItem
  
	''' <summary>
	''' A named layout holds the layout text with Enabled and Compulsory flags and an optional
	''' description, stored in the "LLFile" and "TmplSectInfo" streams.
	''' </summary>
	Friend Class rdReportSectionLayoutItem
	
#Region "Members"

		Private _lstFile As String
		Private _enabled As Boolean
		Private _compulsory As Boolean
		Private _description As String
		Private _name As String

#End Region

#Region "Constructors"

		''' <summary>
		''' _enabled and _compulsory start as False until Load reads them.
		''' </summary>
		Friend Sub New(ByVal name As String)

			_lstFile = ""
			_description = ""
			_name = name

		End Sub
		
#End Region

#Region "Friend Methods"

		Friend ReadOnly Property Name() As String
			Get
				Return _name
			End Get
		End Property
		
		Friend ReadOnly Property Layout() As String
			Get
				Return _lstFile
			End Get
		End Property
		
		Friend Sub SetLayout(ByVal layout As String)

			_lstFile = layout

		End Sub
		
		Friend Sub SetName(ByVal newName As String)

			_name = newName

		End Sub
		
		''' <summary>
		''' The results of the storage calls are not checked here, and "TmplSectInfo" must split
		''' into at least two lines, or indexing parameter(1) throws.
		''' </summary>
		Friend Sub Load(ByVal storageHandle As Integer)

			Dim bufferLength As Integer
			Dim buffer As String
			Dim parameter() As String

			' Read the layout data from the storage (LLFile stream)
			Dim strStream As String = "LLFile"
			dStmGetSize(storageHandle, strStream, bufferLength)
			buffer = Space(bufferLength + 2)
			Dim strLoadStream1 As String = "LLFile"
			dStmLoad(storageHandle, strLoadStream1, buffer, buffer.Length, bufferLength)
			_lstFile = buffer.Substring(0, bufferLength)

			' Read layout parameters from the storage (TmplSectInfo stream)
			Dim strStream2 As String = "TmplSectInfo"
			dStmGetSize(storageHandle, strStream2, bufferLength)
			buffer = Space(bufferLength + 2)
			Dim strLoadStream As String = "TmplSectInfo"
			dStmLoad(storageHandle, strLoadStream, buffer, buffer.Length, bufferLength)
			' For example, "Enabled" + LF + "Not_Compulsory" + LF + "Totals" gives enabled True,
			' compulsory False and description "Totals"; the Equals checks are exact and
			' case-sensitive.
			parameter = buffer.Substring(0, bufferLength).Split(vbLf.ToCharArray())
			_enabled = parameter(0).Equals("Enabled")
			_compulsory = parameter(1).Equals("Compulsory")
        
			If parameter.Length > 2 Then
				_description = parameter(2)
			End If

		End Sub
		
		''' <summary>
		''' Writes the layout text and then the two flag lines, returning the first non-zero result
		''' or 0. The description is not written, so a description read by Load is not kept by
		''' Store.
		''' </summary>
		Friend Function Store(ByVal storageHandle As Integer) As Integer

			Dim result As Integer
			Dim buffer As String

			' Store layout data in the storage
			buffer = _lstFile
			Dim strStream As String = "LLFile"
			result = dStmSave(storageHandle, strStream, buffer, buffer.Length)

			If (result) Then
				Return result
			End If

			' Store layout paramters in the storage
			buffer = IIf(_enabled, "Enabled", "Not_Enabled").ToString + vbLf + IIf(_compulsory, "Compulsory", "Not_Compulsory").ToString
			Dim strStream2 As String = "TmplSectInfo"
			result = dStmSave(storageHandle, strStream2, buffer, buffer.Length)

			If (result) Then
				Return result
			End If

			' No error - return 0
			Return 0

		End Function
		
		Friend Sub WriteLayoutToFile(ByVal fileName As String)

			Dim outWriter As StreamWriter

			' Overwrites any existing file (append is False) and uses code page 1252, matching
			' ReadLayoutFromFile; an empty layout produces an empty file.
			outWriter = New StreamWriter(fileName, False, System.Text.Encoding.GetEncoding(1252))
			If _lstFile.Length = 0 Then
				outWriter.Write("")
			Else
				outWriter.Write(_lstFile)
			End If

			outWriter.Close()

		End Sub
		
		Friend Sub ReadLayoutFromFile(ByVal fileName As String)

			Dim inReader As StreamReader

			' Reads the whole file as the new layout text, replacing whatever was held before.
			inReader = New StreamReader(fileName, System.Text.Encoding.GetEncoding(1252))
			_lstFile = inReader.ReadToEnd
			inReader.Close()

		End Sub
		
		Public Overrides Function ToString() As String
    
			Return _name
    
		End Function
  
#End Region

	End Class 'rdReportSectionLayoutItem
  
	''' <summary>
	''' Holds a section's variables and column variables; both collections exist from construction,
	''' so the loops here never see Nothing.
	''' </summary>
	Friend Class rdReportSectionParameters
	
#Region "Members"

		Private _name As String
		Private _variables As VariableCollection
		Private _columnVariables As VariableCollection

#End Region

#Region "Friend Methods"

		Friend ReadOnly Property ReportSectionName() As String
			Get
				Return _name
			End Get
		End Property
	
		''' <summary>
		''' Each stream is written as a "1" + LF header followed by one "name" + Tab + "type" + LF
		''' line per variable. The type text is what LoadParameters later parses as an LlFieldType
		''' name.
		''' </summary>
		Friend Function StoreParameters(ByVal storageHandle As Integer) As Integer

			Dim result As Integer
			Dim buffer As String
			Dim buffStrBld As New StringBuilder
			Dim variable As VariableItem
			Dim columnVariable As VariableItem

			buffStrBld.Append("1")
			buffStrBld.Append(ControlChars.Lf)

			For Each variable In _variables
				buffStrBld.Append(variable.Name)
				buffStrBld.Append(ControlChars.Tab)
				buffStrBld.Append(variable.ContentType.ToString)
				buffStrBld.Append(ControlChars.Lf)
			Next
			' The header is always appended, so this test always passes and the stream is written
			' even when there are no variables.
			If buffStrBld.Length > 0 Then
				Dim strStream As String = "Variables"
				buffer = buffStrBld.ToString
				result = dStmSave(storageHandle, strStream, buffer, buffStrBld.Length)
				If (result) Then
					Return result
				End If
			End If

			buffStrBld = New StringBuilder
			buffStrBld.Append("1")
			buffStrBld.Append(ControlChars.Lf)

			For Each columnVariable In _columnVariables
				buffStrBld.Append(columnVariable.Name)
				buffStrBld.Append(ControlChars.Tab)
				buffStrBld.Append(columnVariable.ContentType.ToString)
				buffStrBld.Append(ControlChars.Lf)
			Next
			If buffStrBld.Length > 0 Then
				Dim strStream As String = "ColumnVariables"
				buffer = buffStrBld.ToString
				result = dStmSave(storageHandle, strStream, buffer, buffStrBld.Length)
				If (result) Then
					Return result
				End If
			End If

			' No error - return 0
			Return 0

		End Function
		
		''' <summary>
		''' Reads "Variables" and then "ColumnVariables", skips the two-character header and adds
		''' one entry per non-empty line, returning the first non-zero storage result or 0.
		''' </summary>
		Friend Function LoadParameters(ByVal storageHandle As Integer) As Integer

			Dim bufferLength As Integer
			Dim buffer As String

			Dim result As Integer
			Dim dataLength As Integer
			Dim parameterLines() As String
			Dim parameters() As String

			' Get the parameters
			Dim strVars As String = "Variables"
			result = dStmGetSize(storageHandle, strVars, dataLength)

			If (result) Then
				Return result
			End If
			bufferLength = dataLength
			buffer = Space(bufferLength + 2)
			Dim strVarsLd As String = "Variables"
			result = dStmLoad(storageHandle, strVarsLd, buffer, buffer.Length, dataLength)

			If (result) Then
				Return result
			End If
			' Drops the "1" + LF header, which needs dataLength to be at least 2. For example, "1"
			' LF "A" Tab "X" LF becomes "A" Tab "X" LF, which splits into "A" Tab "X" and an empty
			' string that the length test skips.
			buffer = buffer.Substring(2, dataLength - 2)
			If buffer.Length > 0 Then
				parameterLines = buffer.Split(New Char() {ControlChars.Lf})

				Dim line As String
				For Each line In parameterLines
					If line.Length > 0 Then
						parameters = line.Split(New Char() {ControlChars.Tab})
						' The type name is parsed without regard to case, and a name that is not
						' an LlFieldType member makes Enum.Parse throw ArgumentException.
						_variables.Add(parameters(0), DirectCast([Enum].Parse(GetType(LlFieldType), parameters(1), True), LlFieldType))
					End If
				Next
			End If

			' Get the column parameters
			Dim strVarsColumn As String = "ColumnVariables"
			result = dStmGetSize(storageHandle, strVarsColumn, dataLength)
			If (result) Then
				Return result
			End If
			bufferLength = dataLength
			buffer = Space(bufferLength + 2)
			Dim strVarColm As String = "ColumnVariables"
			result = dStmLoad(storageHandle, strVarColm, buffer, buffer.Length, dataLength)
			If (result) Then
				Return result
			End If
			' Same header stripping and line parsing as for the variables, now filling the column
			' variables.
			buffer = buffer.Substring(2, dataLength - 2)
			If buffer.Length > 0 Then
				parameterLines = buffer.Split(New Char() {ControlChars.Lf})

				Dim line As String
				For Each line In parameterLines
					If line.Length > 0 Then
						parameters = line.Split(New Char() {ControlChars.Tab})
						_columnVariables.Add(parameters(0), DirectCast([Enum].Parse(GetType(LlFieldType), parameters(1), True), LlFieldType))
					End If
				Next
			End If

			' No error - return 0
			Return 0

		End Function

#End Region

#Region "Properties"

		Friend ReadOnly Property Variables() As VariableCollection
			Get
				Return _variables
			End Get
		End Property
	
		Friend ReadOnly Property ColumnVariables() As VariableCollection
			Get
				Return _columnVariables
			End Get
		End Property
	
#End Region 'Properites

#Region "Public Methods"

		''' <summary>
		''' Chooses between a pasteable code template (SelectCaseFormat) and a plain "name as type"
		''' listing (Unformatted).
		''' </summary>
		Public Enum CopyToClipBoardFormat
			SelectCaseFormat
			Unformatted
		End Enum

		Public Sub New(ByVal reportSectionName As String)
    
			_variables = New VariableCollection
			_columnVariables = New VariableCollection
			_name = reportSectionName
    
		End Sub
  
		''' <summary>
		''' Builds the chosen text and puts it on the clipboard. Clipboard access requires an STA
		''' thread, otherwise Windows Forms throws ThreadStateException.
		''' </summary>
		Public Sub CopyToClipBoard(ByVal format As CopyToClipBoardFormat)
    
			Dim buffer As New StringBuilder
    
			Select Case format
				Case CopyToClipBoardFormat.SelectCaseFormat
					' The template starts with a comment header and declarations for the reference
					' DC and metafile handle used by any chart lines that follow.
					buffer.Append("'")
					buffer.Append(ControlChars.Lf)
					buffer.Append("' Add values for each variable")
					buffer.Append(ControlChars.Lf)
					buffer.Append("'")
					buffer.Append(ControlChars.Lf)

					buffer.Append("Dim refDC As Solrato.Windows.Forms.ReportControl.ReferenceDC")
					buffer.Append(ControlChars.Lf)
					buffer.Append("Dim metaFileHandle As Integer")
					buffer.Append(ControlChars.Lf)
							
					Dim variable As VariableItem
					For Each variable In _variables

						buffer.Append("' ")
						buffer.Append(variable.Name)
						buffer.Append(" as ")
						buffer.Append(variable.ContentType.ToString)
						buffer.Append(ControlChars.Lf)
  
						' A variable of this content type gets lines that render a chart into a
						' metafile, sized from its ObjectWidth and ObjectHeight, instead of a
						' value placeholder.
						If (variable.ContentType = 536870913) Then
							buffer.Append("refDC = e.GetReferenceDC()")
							buffer.Append(ControlChars.Lf)
							buffer.Append("metaFileHandle = Solrato.Components.Bchart5.cChartCreateMemEMF(<insert lChart here>, refDC.DC, e.Variables.GetVariableProperty(""" & variable.Name & """, Windows.Forms.ReportControl.VariableCollection.VariableProperties.ObjectWidth), e.Variables.GetVariableProperty(""" & variable.Name & """, Windows.Forms.ReportControl.VariableCollection.VariableProperties.ObjectHeight))")
							buffer.Append(ControlChars.Lf)
							buffer.Append("refDC.Dispose()")
							buffer.Append(ControlChars.Lf)
							buffer.Append("e.Variables.SetVariable(""" & variable.Name & """, New System.Drawing.Imaging.Metafile(New System.IntPtr(metaFileHandle), True))")
						Else
							buffer.Append("e.variables.SetVariable(""" & variable.Name & """ , <insert value here>)")
						End If 'type is picture

						buffer.Append(ControlChars.Lf)
						buffer.Append(ControlChars.Lf)

					Next 'variable
        
					' Do columvariables if necessary
					If (_columnVariables.Count > 0) Then
						buffer.Append("'")
						buffer.Append(ControlChars.Lf)
						buffer.Append("' Loop through all table rows and add the column variable data")
						buffer.Append(ControlChars.Lf)
						buffer.Append("'")
						buffer.Append(ControlChars.Lf)

						buffer.Append("for each <table row> as <type> in <YourDataSet>")
						buffer.Append(ControlChars.Lf)

						buffer.Append("Dim tableRow As Solrato.Windows.Forms.ReportControl.TableRowItem = e.TableRows.AddTableRow()")
						buffer.Append(ControlChars.Lf)

						Dim columnVariable As VariableItem
						For Each columnVariable In _columnVariables
							buffer.Append("' ")
							buffer.Append(columnVariable.Name)
							buffer.Append(" as ")
							buffer.Append(columnVariable.ContentType.ToString)
							buffer.Append(ControlChars.Lf)
			
							' Column variables use the same content-type test, but the generated
							' code sets values on tableRow instead of e.Variables.
							If (columnVariable.ContentType = 536870913) Then
								buffer.Append("refDC = e.GetReferenceDC()")
								buffer.Append(ControlChars.Lf)
								buffer.Append("metaFileHandle = Solrato.Components.Bchart5.cChartCreateMemEMF(<insert lChart here>, refDC.DC, e.Variables.GetVariableProperty(""" & columnVariable.Name & """, Windows.Forms.ReportControl.VariableCollection.VariableProperties.ObjectWidth), e.Variables.GetVariableProperty(""" & columnVariable.Name & """, Windows.Forms.ReportControl.VariableCollection.VariableProperties.ObjectHeight))")
								buffer.Append(ControlChars.Lf)
								buffer.Append("refDC.Dispose()")
								buffer.Append(ControlChars.Lf)
								buffer.Append("tableRow.SetColumnVariable(""" & columnVariable.Name & """, New System.Drawing.Imaging.Metafile(New System.IntPtr(metaFileHandle), True))")
							Else
								buffer.Append("tableRow.SetColumnVariable(""" & columnVariable.Name & """ , <insert value here>)")
							End If
			
							buffer.Append(ControlChars.Lf)
							buffer.Append(ControlChars.Lf)
						Next 'columnvariable
						buffer.Append("Next")
						buffer.Append(ControlChars.Lf)
						buffer.Append(ControlChars.Lf)

					End If 'If (_columnVariables.Count > 0)
				' Lists variables and then column variables; the column header is written even
				' when there are none.
				Case CopyToClipBoardFormat.Unformatted
					buffer.Append("'")
					buffer.Append(ControlChars.Lf)
					buffer.Append("' Variables")
					buffer.Append(ControlChars.Lf)
					buffer.Append("'")
					buffer.Append(ControlChars.Lf)

					Dim variable As VariableItem
					For Each variable In _variables

						buffer.Append(variable.Name)
						buffer.Append(" as ")
						buffer.Append(variable.ContentType.ToString)
						buffer.Append(ControlChars.Lf)
    
					Next ' Variables

					buffer.Append("'")
					buffer.Append(ControlChars.Lf)
					buffer.Append("' Column Variables")
					buffer.Append(ControlChars.Lf)
					buffer.Append("'")
					buffer.Append(ControlChars.Lf)

					Dim columnVariable As VariableItem
					For Each columnVariable In _columnVariables
						buffer.Append(columnVariable.Name)
						buffer.Append(" as ")
						buffer.Append(columnVariable.ContentType.ToString)
						buffer.Append(ControlChars.Lf)
					Next 'columnvariable

			End Select 'format

			' Passing True keeps the text on the clipboard after the application exits.
			Clipboard.SetDataObject(buffer.ToString, True)

		End Sub
		
#End Region

	End Class 'rdReportSectionParameters
  
End Namespace 'Solrato.Windows.Forms.ReportControl.ReportData
