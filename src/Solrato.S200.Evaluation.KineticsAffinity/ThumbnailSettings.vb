Imports Solrato.XmlManagement
Imports System.Drawing
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.Evaluation.Shared

''' <summary>
''' Axis-scale settings for one thumbnail plot type. They persist either to an XmlSection or to an
''' INI file, where keyNamePrefix keeps several instances apart in one INI section.
''' </summary>
Public Class ThumbnailScaleSettings
#Region "Member declarations"

  Private Const _X_SCALE_MODE_NODE As String = "XScaleMode"
  Private Const _Y_SCALE_MODE_NODE As String = "YScaleMode"
  Private Const _X_LOG As String = "XLog"
  Private Const _Y_LOG As String = "YLog"
  Private Const _X_MANUAL_MIN_NODE As String = "XManualMin"
  Private Const _X_MANUAL_MAX_NODE As String = "XManualMax"
  Private Const _Y_MANUAL_MIN_NODE As String = "YManualMin"
  Private Const _Y_MANUAL_MAX_NODE As String = "YManualMax"
  Private Const _SHOW_FITS_NODE As String = "ShowFits"
  Private Const _CURRENT_SCALES_SECTION As String = "CurrentScales"

#End Region

#Region "Contructor and properties"
  ''' <summary>
  ''' Gets/sets x scale mode
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property XScaleMode As ThumbnailScaleMode

  ''' <summary>
  ''' Gets/sets y scale mode
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property YScaleMode As ThumbnailScaleMode

  ''' <summary>
  ''' Gets/sets X log
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property XLog As Boolean

  ''' <summary>
  ''' Gets/sets Y log
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property YLog As Boolean

  ''' <summary>
  ''' Gets/sets manual x min
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property XManualMin As Single

  ''' <summary>
  ''' Gets/sets manual x max
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property XManualMax As Single

  ''' <summary>
  ''' Gets/sets manual y min
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property YManualMin As Single

  ''' <summary>
  ''' Gets/sets manual y max
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property YManualMax As Single

  ''' <summary>
  ''' Gets/sets flag to show fits
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property ShowFits As Boolean

  ''' <summary>
  ''' Gets/sets current scales
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property CurrentScales As RectangleF

  ''' <summary>
  ''' Creates default thumbnail scale settings
  ''' </summary>
  ''' <remarks></remarks>
  Friend Sub New()

    ' Defaults: individual scaling on both axes, linear axes, a manual range of 0 to 100, fits
    ' shown.
    XScaleMode = ThumbnailScaleMode.Individual
    YScaleMode = ThumbnailScaleMode.Individual
    XLog = False
    YLog = False
    XManualMin = 0
    XManualMax = 100
    YManualMin = 0
    YManualMax = 100
    ShowFits = True
    ' An empty rectangle; CurrentScales is the only value that SettingsEquals ignores.
    CurrentScales = New RectangleF

  End Sub

  ''' <summary>
  ''' Creates an instance from a XmlSection
  ''' </summary>
  ''' <param name="section"></param>
  ''' <remarks></remarks>
  Friend Sub New(ByVal section As XmlSection)

    With section

      ' The scale modes have no fallback. Enum.Parse throws if the stored name is not a
      ' ThumbnailScaleMode member, so renaming a member breaks loading of saved sections.
      XScaleMode = CType([Enum].Parse(GetType(ThumbnailScaleMode), .GetString(_X_SCALE_MODE_NODE)), ThumbnailScaleMode)
      YScaleMode = CType([Enum].Parse(GetType(ThumbnailScaleMode), .GetString(_Y_SCALE_MODE_NODE)), ThumbnailScaleMode)

      ' XLog and YLog are optional in the section; a section without them loads with linear
      ' axes.
      If .ContainsSetting(_X_LOG) Then
        XLog = .GetBoolean(_X_LOG)
      Else
        XLog = False
      End If

      If .ContainsSetting(_Y_LOG) Then
        YLog = .GetBoolean(_Y_LOG)
      Else
        YLog = False
      End If

      ' Values are stored as Double and narrowed to Single. A stored value beyond the Single
      ' range becomes infinity rather than throwing.
      XManualMin = CSng(.GetDouble(_X_MANUAL_MIN_NODE))
      XManualMax = CSng(.GetDouble(_X_MANUAL_MAX_NODE))
      YManualMin = CSng(.GetDouble(_Y_MANUAL_MIN_NODE))
      YManualMax = CSng(.GetDouble(_Y_MANUAL_MAX_NODE))
      ShowFits = .GetBoolean(_SHOW_FITS_NODE)
      ' CurrentScales is restored only from XML; the INI constructor and INI Save do not carry
      ' it.
      CurrentScales = Util.OpenRectangleF(section, _CURRENT_SCALES_SECTION)

    End With

  End Sub

  ''' <summary>
  ''' Creates an instance from an IniFile
  ''' </summary>
  ''' <param name="iniFile"></param>
  ''' <param name="sectionName"></param>
  ''' <param name="keyNamePrefix"></param>
  ''' <param name="defaults"></param>
  ''' <remarks></remarks>
  Public Sub New(ByVal iniFile As Solrato.IO.IniFile, ByVal sectionName As String, ByVal keyNamePrefix As String, ByVal defaults As ThumbnailScaleSettings)

    ' All four arguments are required; defaults supplies the fallback passed for every key.
    If iniFile Is Nothing Then
      Throw New ArgumentNullException("iniFile")
    End If
    If sectionName Is Nothing Then
      Throw New ArgumentNullException("sectionName")
    End If
    If keyNamePrefix Is Nothing Then
      Throw New ArgumentNullException("keyNamePrefix")
    End If
    If defaults Is Nothing Then
      Throw New ArgumentNullException("defaults")
    End If

    With iniFile

      ' The default is passed as the member name, so it always parses. A stored name that is not
      ' a ThumbnailScaleMode member still makes Enum.Parse throw.
      XScaleMode = CType([Enum].Parse(GetType(ThumbnailScaleMode), .GetString(sectionName, keyNamePrefix & _X_SCALE_MODE_NODE, defaults.XScaleMode.ToString)), ThumbnailScaleMode)
      YScaleMode = CType([Enum].Parse(GetType(ThumbnailScaleMode), .GetString(sectionName, keyNamePrefix & _Y_SCALE_MODE_NODE, defaults.YScaleMode.ToString)), ThumbnailScaleMode)
      XLog = .GetBoolean(sectionName, keyNamePrefix & _X_LOG, defaults.XLog)
      YLog = .GetBoolean(sectionName, keyNamePrefix & _Y_LOG, defaults.YLog)
      XManualMin = CSng(.GetDouble(sectionName, keyNamePrefix & _X_MANUAL_MIN_NODE, defaults.XManualMin))
      XManualMax = CSng(.GetDouble(sectionName, keyNamePrefix & _X_MANUAL_MAX_NODE, defaults.XManualMax))
      YManualMin = CSng(.GetDouble(sectionName, keyNamePrefix & _Y_MANUAL_MIN_NODE, defaults.YManualMin))
      YManualMax = CSng(.GetDouble(sectionName, keyNamePrefix & _Y_MANUAL_MAX_NODE, defaults.YManualMax))
      ShowFits = .GetBoolean(sectionName, keyNamePrefix & _SHOW_FITS_NODE, defaults.ShowFits)
      ' Nothing on a structure gives an empty RectangleF, the same as the parameterless
      ' constructor.
      CurrentScales = Nothing

    End With

  End Sub

#End Region

#Region "Methods"
  ''' <summary>
  ''' Saves thumbnail scale settings
  ''' </summary>
  ''' <param name="section"></param>
  ''' <remarks></remarks>
  Public Sub Save(ByVal section As XmlSection)

    With section

      ' The scale modes go out as attributes and the other values as child nodes. The XML
      ' constructor reads them back by the same names.
      section.AddChildNode(_X_SCALE_MODE_NODE, XScaleMode.ToString, XmlSectionValueNodeType.XmlAttribute)
      .AddChildNode(_Y_SCALE_MODE_NODE, YScaleMode.ToString, XmlSectionValueNodeType.XmlAttribute)
      .AddChildNode(_X_LOG, XLog)
      .AddChildNode(_Y_LOG, YLog)
      ' Widening Single to Double is exact, so the CSng on load restores the identical value.
      .AddChildNode(_X_MANUAL_MIN_NODE, CDbl(XManualMin))
      .AddChildNode(_X_MANUAL_MAX_NODE, CDbl(XManualMax))
      .AddChildNode(_Y_MANUAL_MIN_NODE, CDbl(YManualMin))
      .AddChildNode(_Y_MANUAL_MAX_NODE, CDbl(YManualMax))
      .AddChildNode(_SHOW_FITS_NODE, ShowFits)
      ' Passes the backing field of the auto-implemented CurrentScales property.
      Util.SaveRectangleF(section, _CURRENT_SCALES_SECTION, _CurrentScales)

    End With

  End Sub

  ''' <summary>
  ''' Saves thumbnail scale settings
  ''' </summary>
  ''' <param name="iniFile"></param>
  ''' <param name="sectionName"></param>
  ''' <param name="keyNamePrefix"></param>
  ''' <remarks></remarks>
  Public Sub Save(ByVal iniFile As Solrato.IO.IniFile, ByVal sectionName As String, ByVal keyNamePrefix As String)

    With iniFile

      ' Unlike the INI constructor, this overload does not check its arguments. CurrentScales is
      ' not written.
      iniFile.SetString(sectionName, keyNamePrefix & _X_SCALE_MODE_NODE, XScaleMode.ToString())
      .SetString(sectionName, keyNamePrefix & _Y_SCALE_MODE_NODE, YScaleMode.ToString())
      .SetBoolean(sectionName, keyNamePrefix & _X_LOG, XLog)
      .SetBoolean(sectionName, keyNamePrefix & _Y_LOG, YLog)
      ' The Single values widen implicitly to Double for SetDouble.
      .SetDouble(sectionName, keyNamePrefix & _X_MANUAL_MIN_NODE, XManualMin)
      .SetDouble(sectionName, keyNamePrefix & _X_MANUAL_MAX_NODE, XManualMax)
      .SetDouble(sectionName, keyNamePrefix & _Y_MANUAL_MIN_NODE, YManualMin)
      .SetDouble(sectionName, keyNamePrefix & _Y_MANUAL_MAX_NODE, YManualMax)
      .SetBoolean(sectionName, keyNamePrefix & _SHOW_FITS_NODE, ShowFits)

    End With

  End Sub

  ''' <summary>
  ''' Checks that other settings is equal to all visible setting of current (excludes CurrentScales).
  ''' </summary>
  ''' <param name="other"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function SettingsEquals(ByVal other As ThumbnailScaleSettings) As Boolean
    ' Returns False when other is Nothing. The Single comparisons are exact, so values that
    ' differ only after rounding count as different.
    Return other IsNot Nothing AndAlso _
           XScaleMode = other.XScaleMode AndAlso _
           YScaleMode = other.YScaleMode AndAlso _
           XLog = other.XLog AndAlso _
           YLog = other.YLog AndAlso _
           XManualMin = other.XManualMin AndAlso _
           XManualMax = other.XManualMax AndAlso _
           YManualMin = other.YManualMin AndAlso _
           YManualMax = other.YManualMax AndAlso _
           ShowFits = other.ShowFits
  End Function

#End Region

End Class

''' <summary>
''' Thumbnail settings
''' </summary>
''' <remarks></remarks>
Public NotInheritable Class ThumbnailSettings

#Region "Member declarations"
  ''' <summary>
  ''' Fixed size of ThumbnailExtended. Its absolute drawing coordinates assume this 300 x 360
  ''' card.
  ''' </summary>
  Friend Const EXTENDED_THUMBNAIL_WIDTH As Integer = 300
  Friend Const EXTENDED_THUMBNAIL_HEIGHT As Integer = 360
  Friend Const PRINT_THUMBNAILS_PER_ROW As Integer = 4

  Private Const _THUMBNAIL_WIDTH_NODE As String = "thumbnailWidth"
  Private Const _THUMBNAIL_HEIGHT_NODE As String = "thumbnailHeight"
  Private Const _COMPACT_THUMBNAIL_FACTOR_NODE As String = "compactThumbnailFactor"
  Private Const _SMALL_THUMBNAIL_WIDTH_NODE As String = "smallThumbnailWidth"
  Private Const _SMALL_THUMBNAIL_HEIGHT_NODE As String = "smallThumbnailHeight"
  Private Const _RESP_VS_CONC_SCALE_SECTION As String = "respVsConcScale"
  Private Const _SENSORGRAM_SCALE_SECTION As String = "sensorgramScale"
  Private Const _THUMBNAIL_VIEW_TYPE_NODE As String = "thumbnailViewType"
  Private Const _LATEST_THUMBNAIL_SIZE_NODE As String = "latestThumbnailSize"
  Private Const _THUMBNAIL_PLOT_TYPE_NODE As String = "thumbnailPlotType"
  Private Const _NEXT_EXPORT_SERIAL_NUMBER_NODE As String = "nextExportSerialNumber"

  ''' <summary>
  ''' Small sizes are about half the standard ones: 285 / 2 = 142.5 and 190 / 2 = 95. These
  ''' ReadOnly fields can still be overwritten by the XML constructor.
  ''' </summary>
  Private ReadOnly _thumbNailWidth As Integer = 285
  Private ReadOnly _thumbNailHeight As Integer = 190
  Private ReadOnly _smallThumbNailWidth As Integer = 142
  Private ReadOnly _smallThumbNailHeight As Integer = 95
  Private _respVsConcScale As ThumbnailScaleSettings = New ThumbnailScaleSettings
  Private _sensorgramScale As ThumbnailScaleSettings = New ThumbnailScaleSettings
  Private _thumbnailViewType As Util.ViewType = Util.ViewType.ThumbStandard
  Private _latestThumbnailSize As Util.ViewType = Util.ViewType.ThumbStandard
  Private _thumbnailPlotType As ThumbnailPlotType = ThumbnailPlotType.RespVsConc
  ''' <summary>
  ''' The compact factor is written by Save, but the XML constructor never reads it, so it always
  ''' stays 0.7. The small factor is neither saved nor loaded.
  ''' </summary>
  Private ReadOnly _compactThumbNailFactor As Double = 0.7
  Private ReadOnly _smallThumbNailFactor As Double = 0.45
  ''' <summary>
  ''' Serial numbers start at 1; loading never yields a value below 1.
  ''' </summary>
  Private _nextExportSerialNumber As Integer = 1
  ''' <summary>
  ''' Only the XML constructor sets this; after the parameterless constructor it is Nothing.
  ''' </summary>
  Private ReadOnly _preferences As Preferences

#End Region

#Region "Contructor and properties"

  ''' <summary>
  ''' Gets thumbnail width
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public ReadOnly Property ThumbNailWidth() As Integer
    Get
      Return _thumbNailWidth
    End Get
  End Property

  ''' <summary>
  ''' Gets thumbnail height
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public ReadOnly Property ThumbNailHeight() As Integer
    Get
      Return _thumbNailHeight
    End Get
  End Property

  ''' <summary>
  ''' Gets compact thumbnail factor
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public ReadOnly Property CompactThumbNailFactor() As Double
    Get
      Return _compactThumbNailFactor
    End Get
  End Property

  ''' <summary>
  ''' Gets small thumbnail factor
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public ReadOnly Property SmallThumbNailFactor() As Double
    Get
      Return _smallThumbNailFactor
    End Get
  End Property

  ''' <summary>
  ''' Gets small thumbnail width
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public ReadOnly Property SmallThumbNailWidth() As Integer
    Get
      Return _smallThumbNailWidth
    End Get
  End Property

  ''' <summary>
  ''' Gets small thumbnail height
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public ReadOnly Property SmallThumbNailHeight() As Integer
    Get
      Return _smallThumbNailHeight
    End Get
  End Property

  ''' <summary>
  ''' Gets/sets scale settings for resp vs conc
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property RespVsConcScale() As ThumbnailScaleSettings
    Get
      Return _respVsConcScale
    End Get
    Set(ByVal value As ThumbnailScaleSettings)
      _respVsConcScale = value
    End Set
  End Property

  ''' <summary>
  ''' Gets/sets scale settings for sensorgram
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property SensorgramScale() As ThumbnailScaleSettings
    Get
      Return _sensorgramScale
    End Get
    Set(ByVal value As ThumbnailScaleSettings)
      _sensorgramScale = value
    End Set
  End Property

  ''' <summary>
  ''' Gets/sets thumbnail view type
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Friend Property ThumbnailViewType() As Util.ViewType
    Get
      Return _thumbnailViewType
    End Get
    Set(ByVal value As Util.ViewType)
      _thumbnailViewType = value
    End Set
  End Property

  ''' <summary>
  ''' Gets/sets latest standard or compact thumbnail size
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Friend Property LatestThumbnailSize() As Util.ViewType
    Get
      Return _latestThumbnailSize
    End Get
    Set(ByVal value As Util.ViewType)
      _latestThumbnailSize = value
    End Set
  End Property

  ''' <summary>
  ''' Gets/sets the visible thumbnail plot
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Friend Property ThumbnailPlotType() As ThumbnailPlotType
    Get
      Return _thumbnailPlotType
    End Get
    Set(ByVal value As ThumbnailPlotType)
      _thumbnailPlotType = value
    End Set
  End Property

  ''' <summary>
  ''' Gets/sets the next serial number used for exporting image files.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Friend Property NextExportSerialNumber() As Integer
    Get
      Return _nextExportSerialNumber
    End Get
    Set(ByVal value As Integer)
      _nextExportSerialNumber = value
    End Set
  End Property

  ''' <summary>
  ''' Gets preferences
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Friend ReadOnly Property Preferences() As Preferences
    Get
      Return _preferences
    End Get
  End Property

  ''' <summary>
  ''' Create instance with default settings
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub New()
    ' Field initializers create both scale settings with a manual x range of 0 to 100. Only the
    ' response-versus-concentration plot narrows its x maximum to 0.001.
    _respVsConcScale.XManualMax = 0.001
  End Sub

  ''' <summary>
  ''' Create instance based on values in XmlSection
  ''' </summary>
  ''' <param name="section">XmlSection to use</param>
  ''' <param name="preferences"></param>
  ''' <remarks></remarks>
  Friend Sub New(ByVal section As XmlSection, ByVal preferences As Preferences)

    With section

      ' Every node except the compact factor must be present. The nested scale sections must
      ' also hold their mode attributes.
      _thumbNailHeight = .GetInteger(_THUMBNAIL_HEIGHT_NODE)
      _thumbNailWidth = .GetInteger(_THUMBNAIL_WIDTH_NODE)
      _smallThumbNailHeight = .GetInteger(_SMALL_THUMBNAIL_HEIGHT_NODE)
      _smallThumbNailWidth = .GetInteger(_SMALL_THUMBNAIL_WIDTH_NODE)
      _respVsConcScale = New ThumbnailScaleSettings(.GetSection(_RESP_VS_CONC_SCALE_SECTION))
      _sensorgramScale = New ThumbnailScaleSettings(.GetSection(_SENSORGRAM_SCALE_SECTION))
      ' Enum names are stored by Save via ToString. Renaming a Util.ViewType or
      ' ThumbnailPlotType member makes Enum.Parse throw here.
      _thumbnailViewType = CType([Enum].Parse(GetType(Util.ViewType), .GetString(_THUMBNAIL_VIEW_TYPE_NODE)), Util.ViewType)
      _latestThumbnailSize = CType([Enum].Parse(GetType(Util.ViewType), .GetString(_LATEST_THUMBNAIL_SIZE_NODE)), Util.ViewType)
      _thumbnailPlotType = CType([Enum].Parse(GetType(ThumbnailPlotType), .GetString(_THUMBNAIL_PLOT_TYPE_NODE)), ThumbnailPlotType)
      ' Clamps a stored zero or negative value to 1, for example -5 loads as 1.
      _nextExportSerialNumber = System.Math.Max(.GetInteger(_NEXT_EXPORT_SERIAL_NUMBER_NODE), 1)
      _preferences = preferences

    End With

  End Sub

#End Region

#Region "Methods"

  ''' <summary>
  ''' Saves changes in Preferences instance to section
  ''' </summary>
  ''' <param name="section">XmlSection to save values to</param>
  ''' <remarks></remarks>
  Friend Sub Save(ByVal section As XmlSection)

    ' The scale sub-sections are created from the section's own document, because System.Xml
    ' appends only nodes that belong to the same XmlDocument.
    Dim document As System.Xml.XmlDocument = section.Document
    With section

      .AddChildNode(_THUMBNAIL_HEIGHT_NODE, _thumbNailHeight)
      .AddChildNode(_THUMBNAIL_WIDTH_NODE, _thumbNailWidth)
      .AddChildNode(_COMPACT_THUMBNAIL_FACTOR_NODE, _compactThumbNailFactor)
      .AddChildNode(_SMALL_THUMBNAIL_HEIGHT_NODE, _smallThumbNailHeight)
      .AddChildNode(_SMALL_THUMBNAIL_WIDTH_NODE, _smallThumbNailWidth)

      Dim scaleSection As XmlSection = Util.CreateSection(_RESP_VS_CONC_SCALE_SECTION, document)
      _respVsConcScale.Save(scaleSection)
      .AddChildSection(scaleSection)

      scaleSection = Util.CreateSection(_SENSORGRAM_SCALE_SECTION, document)
      _sensorgramScale.Save(scaleSection)
      .AddChildSection(scaleSection)

      .AddChildNode(_THUMBNAIL_VIEW_TYPE_NODE, _thumbnailViewType.ToString, XmlSectionValueNodeType.XmlAttribute)
      .AddChildNode(_LATEST_THUMBNAIL_SIZE_NODE, _latestThumbnailSize.ToString, XmlSectionValueNodeType.XmlAttribute)
      .AddChildNode(_THUMBNAIL_PLOT_TYPE_NODE, _thumbnailPlotType.ToString, XmlSectionValueNodeType.XmlAttribute)
      .AddChildNode(_NEXT_EXPORT_SERIAL_NUMBER_NODE, _nextExportSerialNumber)

    End With

  End Sub

  ''' <summary>
  ''' Gets the scale settings for the specified plotType.
  ''' </summary>
  ''' <param name="plotType">The type of plot for which to get settings.</param>
  ''' <returns>Scale settings is plotType if found, otherwise Nothing.</returns>
  ''' <remarks></remarks>
  Friend Function GetScaleSettings(ByVal plotType As ThumbnailPlotType) As ThumbnailScaleSettings
    ' Returns Nothing for any plot type other than the two with stored settings, so callers must
    ' check the result.
    Select Case plotType
      Case ThumbnailPlotType.RespVsConc
        Return Me.RespVsConcScale
      Case ThumbnailPlotType.Sensorgram
        Return Me.SensorgramScale
      Case Else
        Return Nothing
    End Select
  End Function

#End Region

End Class
