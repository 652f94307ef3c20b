Option Strict On
Option Explicit On


Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Solrato.S200.Evaluation.KinSummary.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property arrow() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("arrow", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property checkMark() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("checkMark", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property kineticsSummaryProduct_256x256() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("kineticsSummaryProduct_256x256", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to S200 Kinetics Summary File.
        '''</summary>
        Friend ReadOnly Property COMPATIBILITY_CLASS() As String
            Get
                Return ResourceManager.GetString("COMPATIBILITY_CLASS", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to 1.
        '''</summary>
        Friend ReadOnly Property COMPATIBILITY_VERSION() As String
            Get
                Return ResourceManager.GetString("COMPATIBILITY_VERSION", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Error opening file.
        '''</summary>
        Friend ReadOnly Property ERROROPENINGFILE_TEXT() As String
            Get
                Return ResourceManager.GetString("ERROROPENINGFILE_TEXT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Error saving file.
        '''</summary>
        Friend ReadOnly Property ERRORSAVINGFILE_TEXT() As String
            Get
                Return ResourceManager.GetString("ERRORSAVINGFILE_TEXT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The file is not a Kinetics Summary file..
        '''</summary>
        Friend ReadOnly Property FILEISINCOMPATIBLEFORMAT_TEXT() As String
            Get
                Return ResourceManager.GetString("FILEISINCOMPATIBLEFORMAT_TEXT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The file was saved by a newer version of the software..
        '''</summary>
        Friend ReadOnly Property FILEISINCOMPATIBLEVERSION_TEXT() As String
            Get
                Return ResourceManager.GetString("FILEISINCOMPATIBLEVERSION_TEXT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The following files hold no kinetics or affinity results:.
        '''</summary>
        Friend ReadOnly Property FILESWITHOUTDATA_TEXT() As String
            Get
                Return ResourceManager.GetString("FILESWITHOUTDATA_TEXT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The file % holds no kinetics or affinity results..
        '''</summary>
        Friend ReadOnly Property FILEWITHOUTDATA_TEXT() As String
            Get
                Return ResourceManager.GetString("FILEWITHOUTDATA_TEXT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to File Properties.
        '''</summary>
        Friend ReadOnly Property FILE_PROPERTIES_REPORT_SECTION() As String
            Get
                Return ResourceManager.GetString("FILE_PROPERTIES_REPORT_SECTION", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to File Properties.
        '''</summary>
        Friend ReadOnly Property FILE_PROPERTIES_REPORT_SECTION_DISPLAY() As String
            Get
                Return ResourceManager.GetString("FILE_PROPERTIES_REPORT_SECTION_DISPLAY", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to KineticSummary-kakdPlot-Table.
        '''</summary>
        Friend ReadOnly Property KAKDPLOTTABLE_REPORT_SECTION() As String
            Get
                Return ResourceManager.GetString("KAKDPLOTTABLE_REPORT_SECTION", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to On-Off Rate Map Table.
        '''</summary>
        Friend ReadOnly Property KAKDPLOTTABLE_REPORT_SECTION_DISPLAY() As String
            Get
                Return ResourceManager.GetString("KAKDPLOTTABLE_REPORT_SECTION_DISPLAY", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to KineticSummary-kakdPlot.
        '''</summary>
        Friend ReadOnly Property KAKDPLOT_REPORT_SECTION() As String
            Get
                Return ResourceManager.GetString("KAKDPLOT_REPORT_SECTION", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to On-Off Rate Map.
        '''</summary>
        Friend ReadOnly Property KAKDPLOT_REPORT_SECTION_DISPLAY() As String
            Get
                Return ResourceManager.GetString("KAKDPLOT_REPORT_SECTION_DISPLAY", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Steady State KD Plot Table.
        '''</summary>
        Friend ReadOnly Property KDPLOTTABLE_REPORT_SECTION_DISPLAY() As String
            Get
                Return ResourceManager.GetString("KDPLOTTABLE_REPORT_SECTION_DISPLAY", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Steady State KD Plot.
        '''</summary>
        Friend ReadOnly Property KDPLOT_REPORT_SECTION_DISPLAY() As String
            Get
                Return ResourceManager.GetString("KDPLOT_REPORT_SECTION_DISPLAY", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Opening Files.
        '''</summary>
        Friend ReadOnly Property OPENINGFILES_TEXT() As String
            Get
                Return ResourceManager.GetString("OPENINGFILES_TEXT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Opening File.
        '''</summary>
        Friend ReadOnly Property OPENINGFILE_TEXT() As String
            Get
                Return ResourceManager.GetString("OPENINGFILE_TEXT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to 1 file read.
        '''</summary>
        Friend ReadOnly Property PROGRESS_1FILEREAD_TEXT() As String
            Get
                Return ResourceManager.GetString("PROGRESS_1FILEREAD_TEXT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Creating graphs....
        '''</summary>
        Friend ReadOnly Property PROGRESS_CREATEGRAPHS_TEXT() As String
            Get
                Return ResourceManager.GetString("PROGRESS_CREATEGRAPHS_TEXT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Creating graph %1 of %2....
        '''</summary>
        Friend ReadOnly Property PROGRESS_CREATINGGRAPH_TEXT() As String
            Get
                Return ResourceManager.GetString("PROGRESS_CREATINGGRAPH_TEXT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to % files read.
        '''</summary>
        Friend ReadOnly Property PROGRESS_FILEREAD_TEXT() As String
            Get
                Return ResourceManager.GetString("PROGRESS_FILEREAD_TEXT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to File saved.
        '''</summary>
        Friend ReadOnly Property PROGRESS_FILESAVED_TEXT() As String
            Get
                Return ResourceManager.GetString("PROGRESS_FILESAVED_TEXT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to % graphs created.
        '''</summary>
        Friend ReadOnly Property PROGRESS_GRAPHSCREATED_TEXT() As String
            Get
                Return ResourceManager.GetString("PROGRESS_GRAPHSCREATED_TEXT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Reading file....
        '''</summary>
        Friend ReadOnly Property PROGRESS_READING1FILE_TEXT() As String
            Get
                Return ResourceManager.GetString("PROGRESS_READING1FILE_TEXT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Reading file %1 of %2....
        '''</summary>
        Friend ReadOnly Property PROGRESS_READINGFILE_TEXT() As String
            Get
                Return ResourceManager.GetString("PROGRESS_READINGFILE_TEXT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Saving file....
        '''</summary>
        Friend ReadOnly Property PROGRESS_SAVINGFILE_TEXT() As String
            Get
                Return ResourceManager.GetString("PROGRESS_SAVINGFILE_TEXT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Arial.
        '''</summary>
        Friend ReadOnly Property RTF_FONT_NAME() As String
            Get
                Return ResourceManager.GetString("RTF_FONT_NAME", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to 9.
        '''</summary>
        Friend ReadOnly Property RTF_FONT_SIZE() As String
            Get
                Return ResourceManager.GetString("RTF_FONT_SIZE", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Do you want to save the changes?.
        '''</summary>
        Friend ReadOnly Property SAVEQUESTION_TEXT() As String
            Get
                Return ResourceManager.GetString("SAVEQUESTION_TEXT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Saving File.
        '''</summary>
        Friend ReadOnly Property SAVINGFILE_TEXT() As String
            Get
                Return ResourceManager.GetString("SAVINGFILE_TEXT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Environment.
        '''</summary>
        Friend ReadOnly Property STORAGE_ENVIRONMENT_ITEM() As String
            Get
                Return ResourceManager.GetString("STORAGE_ENVIRONMENT_ITEM", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to EvalFile.
        '''</summary>
        Friend ReadOnly Property STORAGE_EVALFILE_ITEM() As String
            Get
                Return ResourceManager.GetString("STORAGE_EVALFILE_ITEM", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to ExcludedFits.
        '''</summary>
        Friend ReadOnly Property STORAGE_EXCLUDEDFITS_ITEM() As String
            Get
                Return ResourceManager.GetString("STORAGE_EXCLUDEDFITS_ITEM", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to FileProperties.
        '''</summary>
        Friend ReadOnly Property STORAGE_FILEPROPERTY_ITEM() As String
            Get
                Return ResourceManager.GetString("STORAGE_FILEPROPERTY_ITEM", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to KDColumns.
        '''</summary>
        Friend ReadOnly Property STORAGE_KD_COLUMNS() As String
            Get
                Return ResourceManager.GetString("STORAGE_KD_COLUMNS", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Notebook.
        '''</summary>
        Friend ReadOnly Property STORAGE_NOTEBOOK_ITEM() As String
            Get
                Return ResourceManager.GetString("STORAGE_NOTEBOOK_ITEM", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to OnOffColumns.
        '''</summary>
        Friend ReadOnly Property STORAGE_ON_OFF_COLUMNS() As String
            Get
                Return ResourceManager.GetString("STORAGE_ON_OFF_COLUMNS", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to TableColumns.
        '''</summary>
        Friend ReadOnly Property STORAGE_TABLE_COLUMNS() As String
            Get
                Return ResourceManager.GetString("STORAGE_TABLE_COLUMNS", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to KineticSummary-DataTable.
        '''</summary>
        Friend ReadOnly Property TABLE_REPORT_SECTION() As String
            Get
                Return ResourceManager.GetString("TABLE_REPORT_SECTION", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Data Table.
        '''</summary>
        Friend ReadOnly Property TABLE_REPORT_SECTION_DISPLAY() As String
            Get
                Return ResourceManager.GetString("TABLE_REPORT_SECTION_DISPLAY", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to KineticSummary-Thumbnails.
        '''</summary>
        Friend ReadOnly Property THUMBNAILS_REPORT_SECTION() As String
            Get
                Return ResourceManager.GetString("THUMBNAILS_REPORT_SECTION", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Thumbnails.
        '''</summary>
        Friend ReadOnly Property THUMBNAILS_REPORT_SECTION_DISPLAY() As String
            Get
                Return ResourceManager.GetString("THUMBNAILS_REPORT_SECTION_DISPLAY", resourceCulture)
            End Get
        End Property
        
    End Module
End Namespace
