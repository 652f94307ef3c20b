' Holds one evaluation item: a curve set plus an ordered list of candidate models, one of them
' current, together with fit status, report point, cut and annotation settings. Three constructors
' build it from a live evaluation result, from a method section, or from a saved XML section with
' its binary stream. Save writes the layout that the reading constructor parses back. Most
' parameter queries, messages and fit flags go through the entry of _models selected by
' _currentModelIndex, and _type is recomputed when that selection changes. The curve set must
' exist before models are attached or opened, because each model receives it through AddCurveSet
' or Open.
Imports System.Globalization
Imports System.Text
Imports System.Xml
Imports System.Collections.ObjectModel
Imports Solrato.XmlManagement
Imports System.IO
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.Data.DataManagementBase
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.SharedModules
Imports AxBchartLib

''' <summary>
''' This class represents a fitted or to be fitted curve set
''' </summary>
Public Class ModelFit
    Implements IDisposable


    ''' <summary>
    ''' Contains information about a modelbase
    ''' </summary>
    Public Class ModelBaseExtended
        ''' <summary>
        ''' Pairs one model with whether it has been fitted and with its message text; ModelBase may
        ''' be Nothing for an entry added empty or read from a section without a ModelName
        ''' attribute.
        ''' </summary>
        Public Property ModelBase() As ModelBase
        Public Property FitPerformed() As Boolean
        ''' <summary>
        ''' Message.
        ''' </summary>
        ''' <value>Message</value>
        ''' <returns>Message</returns>
        Public ReadOnly Property MessageBuilder() As StringBuilder
            Get
                ' The reference never changes but its contents do: callers clear it with Length =
                ' 0 and append to it, and Save writes it only when it is non-empty.
                Return _messageBuilder
            End Get
        End Property
        Private ReadOnly _messageBuilder As StringBuilder = New StringBuilder()
        Public Sub New(ByVal model As ModelBase)
            ' A new entry starts unfitted, so FitPerformed stays False until a fit sets it.
            Me.New(model, False)
        End Sub
        Public Sub New(ByVal model As ModelBase, ByVal fitPerf As Boolean)
            Me.ModelBase = model
            FitPerformed = fitPerf
        End Sub
    End Class


#Region " Structures "

    ''' <summary>
    ''' Dictionary key for fit arrays. Value types compare field by field by default, so two
    ''' instances built from the same subset index and cycle number find the same entry; affinity
    ''' fits use cycle 0 for a whole subset.
    ''' </summary>
    Private Structure SubsetCycle
        Private ReadOnly _subsetIndex As Integer
        Private ReadOnly _cycleNumber As Integer
        Friend Sub New(ByVal subset As Integer, ByVal cycle As Integer)
            _subsetIndex = subset
            _cycleNumber = cycle
        End Sub
    End Structure

#End Region


#Region " Constants "

    ' The models tag is used for older files. Newer files uses modelExtended.
    Private Const _MODELS_SECTION As String = "models"
    ''' <summary>
    ''' XML names shared by Save and the reading constructor; changing any of them stops files
    ''' already written from being read back.
    ''' </summary>
    Private Const _MODEL_EXTENDED_SECTION As String = "modelExtended"
    Private Const _MODEL_SECTION As String = "model"
    Private Const _INDEX_ATTRIBUTE As String = "index"
    Private Const _FIT_PERFORMED_NODE As String = "fitPerformed"
    Private Const _MESSAGES_NODE As String = "messages"
    Private Const _CURRENT_MODEL_INDEX_NODE As String = "currentModelIndex"
    Private Const _CURVE_SET_SECTION As String = "curveSet"
    Private Const _MODE_NODE As String = "mode"
    Private Const _TYPE_NODE As String = "type"
    Private Const _THUMBNAIL_PLOT_TYPE_NODE As String = "thumbnailPlotType"
    Private Const _KEY_SECTION As String = "key"
    Private Const _BLR_NAME As String = "blrName"
    Private Const _PREFERRED_GRAPH_SCALE_SECTION As String = "preferredGraphScale"
    Private Const _FIT_STATUS_NODE As String = "fitStatus"
    Private Const _CHECKED_IN_KINETICS_SUMMARY_NODE As String = "checkedInKineticsSummary"
    Private Const _REPORT_POINT_SETTINGS_SECTION As String = "reportPointSettings"
    Private Const _KEY_ATTRIBUTE As String = "key"
    Private Const _IMAGE_FILE_NODE As String = "imageFile"

    ''' <summary>
    ''' Annotation links are stored as pairs of ids and are resolved back to objects when the item
    ''' is read.
    ''' </summary>
    Private Const _ANNOTATIONS_SECTION As String = "annotations"
    Private Const _ANNOTATION_SECTION As String = "annotation"
    Private Const _ANNOTATION_ID As String = "id"
    Private Const _COMMENT_ID As String = "commentId"

#End Region


#Region "Variables"

    ''' <summary>
    ''' Only the first public constructor sets this; CreateResultForm returns Nothing while it is
    ''' Nothing.
    ''' </summary>
    Private ReadOnly _evalItem As IKineticsAffinityResults
    Private ReadOnly _names As ItemAndEvaluationName
    Private ReadOnly _blrName As String
    Private _imageFile As String
    ''' <summary>
    ''' Ordered list of candidate models; _currentModelIndex selects the one that ModelBase,
    ''' HasResults, Message and the message helpers act on, so it must stay within 0 to Count - 1.
    ''' </summary>
    Private _models As List(Of ModelBaseExtended)
    Private _currentModelIndex As Integer
    Private _curveSet As CurveSetItem
    Private ReadOnly _mode As KineticsAffinityMode
    ''' <summary>
    ''' Parameter type KD_AFFINITY, MULTIPLE_KAKD or SINGLE_KAKD: taken from the model's parameters
    ''' in the first constructor, read from file, or recomputed by SetThumbnailType.
    ''' </summary>
    Private _type As ModelType
    Private _thumbnailPlotType As ThumbnailPlotType
    Private ReadOnly _id As Integer
    Private _key As SampleMultipleRmaxKey
    ''' <summary>
    ''' Identity string of id and key, computed once in each constructor after _id and _key are set;
    ''' Equals, GetHashCode and ToString all use it.
    ''' </summary>
    Private ReadOnly _idAndKey As String

    ''' <summary>
    ''' In some evaluate screens this dictionary contains thumbnail images for the item. Otherwise null.
    ''' </summary>
    ''' <value>The bitmap dictionary.</value>
    ''' <remarks>
    ''' In Kinetics summary this property points into the ThumbnailFactory cache of bitmaps and may not be 
    ''' disposed. UI elements should create their own images from the vectors in ThumbnailFactory.
    ''' Bitmaps created by other UI components may be disposed by such components.</remarks>
    Private _bitmaps As ThumbnailBitmapDictionary
    Private _preferredGraphScale As RectangleF
    Private _disposed As Boolean
    Private _fitStatus As FitStatus
    Private _isCheckedInKineticsSummary As Boolean
    Private _reportPointSettings As ReportPointSettings
    ''' <summary>
    ''' One CutSettings per cut type: filled with defaults by the method-section constructor and
    ''' read from file by the reading constructor.
    ''' </summary>
    Private _cutSettings As Dictionary(Of CutType, CutSettings)
    ''' <summary>
    ''' True only for items built by the first public constructor; it decides whether
    ''' IsCheckedInKineticsSummary may be set and whether ChangeFitStatus is refused.
    ''' </summary>
    Private ReadOnly _isKineticSummary As Boolean

#End Region


#Region " Constructors "

    ''' <summary>
    ''' Builds an item from a live evaluation result with a single model entry. The model may be
    ''' Nothing, in which case the curve set is Nothing and the type falls back to SINGLE_KAKD.
    ''' </summary>
    Public Sub New(ByVal id As Integer, ByVal key As SampleMultipleRmaxKey, ByVal fileName As String, _
                   ByVal evalItem As IKineticsAffinityResults, ByVal model As ModelBase, ByVal fitPerformed As Boolean, _
                   ByVal blrName As String, ByVal fitStatus As FitStatus)

        '5175
        AnnotationMapping = New Dictionary(Of Annotation, Comment)

        _id = id
        _key = key
        ' Must come after the assignments of _id and _key, because CreateIdAndKey reads both.
        _idAndKey = CreateIdAndKey()

        _evalItem = evalItem
        Dim itemName As String = evalItem.Names.ItemName
        ' The item name is read once here and the lambda returns that captured string, so later
        ' changes to evalItem.Names are not seen through _names.
        _names = New ItemAndEvaluationName(Function() itemName, Function() fileName)
        _blrName = blrName
        _imageFile = ""
        _mode = KineticsAffinityMode.Undefined

        ' The list starts with exactly one entry at index 0, so ModelBase can be read right away,
        ' even when model is Nothing.
        _models = New List(Of ModelBaseExtended)(New ModelBaseExtended() {New ModelBaseExtended(model, fitPerformed)})
        _currentModelIndex = 0

        If model IsNot Nothing Then
            _curveSet = model.CurveSet

        Else
            _curveSet = Nothing
        End If

        _fitStatus = fitStatus
        _isCheckedInKineticsSummary = True

        'copy annotations
        AnnotationMapping = evalItem.AnnotationMappings

        ' The type is taken from the fitted parameters present, and a KD affinity parameter wins
        ' over KD1: a model exposing both reports KD_AFFINITY, while a model with neither, or no
        ' model at all, reports SINGLE_KAKD.
        If model IsNot Nothing AndAlso model.GetAnyParameter(ParamNameToString(ParamName.KD_AFFINITY)) IsNot Nothing Then
            _type = ModelType.KD_AFFINITY
        ElseIf model IsNot Nothing AndAlso model.GetAnyParameter(ParamNameToString(ParamName.KD1)) IsNot Nothing Then
            _type = ModelType.MULTIPLE_KAKD
        Else
            _type = ModelType.SINGLE_KAKD
        End If

        ' Without a model, _mode is still Undefined here, so the Case Else branch picks
        ' Sensorgram.
        Select Case If(model IsNot Nothing, model.ModelType(), _mode)
            Case KineticsAffinityMode.Affinity, KineticsAffinityMode.AffinityScreen
                _thumbnailPlotType = ThumbnailPlotType.RespVsConc
            Case Else
                _thumbnailPlotType = ThumbnailPlotType.Sensorgram
        End Select

        _reportPointSettings = New ReportPointSettings()
        ' Only items built here leave _cutSettings as Nothing; the other constructors always fill
        ' it.
        _cutSettings = Nothing
        _isKineticSummary = True
    End Sub

    '----------------------------------------------------------
    ' Creates a ModelFit for a Kinetics Summary item reopened since
    ' the summary have been closed or when the file is exited.
    '----------------------------------------------------------
    Friend Sub New(ByVal id As Integer, ByVal key As SampleMultipleRmaxKey, ByVal mode As KineticsAffinityMode, _
                   ByVal names As ItemAndEvaluationName, ByVal blrName As String, _
                   ByVal adjustmentSettings As IAdjustmentSettings, ByVal thumbnailPlotType As ThumbnailPlotType, _
                   ByVal curveSet As CurveSetItem, ByVal methodSection As XmlSection)

        '5175
        AnnotationMapping = New Dictionary(Of Annotation, Comment)


        ' Builds a fresh, unfitted item for a curve set. It starts from the method's saved model
        ' when methodSection is given, otherwise from the mode's default model. The status starts
        ' as Cleared and _isKineticSummary ends False.
        _id = id
        _key = key
        _idAndKey = CreateIdAndKey()

        _evalItem = Nothing
        _names = names
        _blrName = blrName
        _imageFile = ""

        _curveSet = curveSet

        _fitStatus = FitStatus.Cleared
        _isCheckedInKineticsSummary = True

        _mode = mode
        _thumbnailPlotType = thumbnailPlotType

        'referens point setting when the method was configured
        If methodSection Is Nothing OrElse _mode = KineticsAffinityMode.KineticScreen Then
            ' KineticScreen never reads report point settings from the method; it uses defaults
            ' even when a section is supplied.
            _reportPointSettings = New ReportPointSettings()
        Else
            _reportPointSettings = New ReportPointSettings(methodSection.GetSection(_REPORT_POINT_SETTINGS_SECTION))
        End If

        ' Creates one default CutSettings for every value of CutType, so GetCutSettings finds
        ' every key.
        _cutSettings = [Enum].GetValues(GetType(CutType)).
                        Cast(Of CutType)().
                        ToDictionary(Function(c) c, Function(c) New CutSettings)

        Dim defaultModel As ModelBase

        If methodSection Is Nothing Then
            ' Affinity and AffinityScreen default to the steady state affinity model, and Kinetics
            ' and KineticScreen to the 1:1 binding model; any other mode gets Nothing from
            ' GetDefaultModel.
            defaultModel = KineticsAffinity.CreateModelFromDisplayName(_mode, GetDefaultModel(_mode))

        Else
            'add the previously used model
            defaultModel = KineticsAffinity.CreateModelFromModelSection(methodSection.GetSection("Model"))
        End If

        ' The model entry must exist before the three calls below, which all go through
        ' _models(_currentModelIndex).
        _models = New List(Of ModelBaseExtended)(New ModelBaseExtended() {New ModelBaseExtended(defaultModel)})
        _currentModelIndex = 0

        ' Attaches _curveSet to the model, so the curve set assigned above must already be in
        ' place.
        InitializeDefaultModel(adjustmentSettings)
        ' Computes report points with the settings chosen above and stores any warning in the
        ' current model's messages.
        UpdateReportPoint()
        ' Recomputes _type from the chosen model; in AffinityScreen mode it is always KD_AFFINITY.
        SetThumbnailType()
        _isKineticSummary = False
    End Sub

    ' Reads a non kinetics summary kinetics summary item from file
    Friend Sub New(ByVal id As Integer, ByVal section As XmlSection, ByVal reader As BinaryReader, _
                   ByVal names As ItemAndEvaluationName, ByVal adjustmentSettings As IAdjustmentSettings, _
                   ByVal dataReader As DataReader, ByVal annotations As List(Of Annotation))
        '5175
        AnnotationMapping = New Dictionary(Of Annotation, Comment)


        ' Rebuilds an item from the section written by Save plus its binary stream. The curve set
        ' is opened first because each model is opened against it. The model list must be complete
        ' before UpdateReportPoint writes a message to the current entry.
        _id = id
        _evalItem = Nothing
        _names = names
        ' Enum.Parse throws if the stored mode name is not a member of KineticsAffinityMode; the
        ' same holds for the other enums read below.
        _mode = DirectCast([Enum].Parse(GetType(KineticsAffinityMode), section.GetString(_MODE_NODE)), KineticsAffinityMode)

        Dim curveSectionVersion As XmlSection = section.GetSection(_CURVE_SET_SECTION)
        ' Without a curveSet child the item has no curve set, and the models are then opened
        ' against Nothing.
        If curveSectionVersion IsNot Nothing Then
            _curveSet = New CurveSetItem()
            _curveSet.Open(_mode, curveSectionVersion, reader, dataReader)

        Else
            _curveSet = Nothing
        End If

        ' Models
        _models = New List(Of ModelBaseExtended)()
        ' Children are sorted by their index attribute, parsed with invariant culture, so the list
        ' order matches the counter that Save wrote even if the nodes arrive in another order; for
        ' example, indices 1, 0, 2 are read as 0, 1, 2.
        For Each childSection As XmlSection In (From n In section.GetSection(_MODELS_SECTION).GetChildNodes().OfType(Of XmlNode)() _
                                                Select s = Util.CreateSection(n) _
                                                Order By Integer.Parse(s.GetAttribute(_INDEX_ATTRIBUTE).Value, NumberStyles.Integer, NumberFormatInfo.InvariantInfo))

            Dim modelSection As XmlSection = childSection.GetSection(_MODEL_SECTION)

            ' OpenModelBase returns Nothing for a missing model section or one without ModelName,
            ' and the entry is still added with that null model.
            Dim openedModel As ModelBase = OpenModelBase(modelSection, adjustmentSettings)

            Dim extendedModel As New ModelBaseExtended(openedModel)
            extendedModel.FitPerformed = childSection.GetBoolean(_FIT_PERFORMED_NODE)

            If childSection.ContainsSetting(_MESSAGES_NODE) Then
                ' Messages are stored as Base64 of UTF-8 text, matching Save, so line breaks and
                ' markup in them survive inside the XML.
                extendedModel.MessageBuilder.Append _
                        (System.Text.Encoding.UTF8.GetString _
                        (System.Convert.FromBase64String(childSection.GetString(_MESSAGES_NODE))))
            End If

            ' Add model to list
            _models.Add(extendedModel)
        Next childSection

        ' The index is used as stored, without the range check that SetCurrentModel applies; every
        ' later lookup of _models uses it directly.
        _currentModelIndex = section.GetInteger(_CURRENT_MODEL_INDEX_NODE)

        _key = New SampleMultipleRmaxKey(section.GetSection(_KEY_SECTION))
        _idAndKey = CreateIdAndKey()

        ' A file number of -1 gives an empty result file name. Otherwise a stored blrName wins.
        ' Sections without one fall back to the data reader's name for that file number, or to an
        ' empty name when the reader lists no result files.
        If _key.FileNumber <> -1 Then
            If section.ContainsSetting(_BLR_NAME) Then
                _blrName = section.GetString(_BLR_NAME)

            ElseIf dataReader.NumberOfResultFiles = 0 Then
                _blrName = ""

            Else
                _blrName = dataReader.ResultFileName(_key.FileNumber)
            End If

        Else
            _blrName = ""
        End If

        _imageFile = section.GetString(_IMAGE_FILE_NODE)

        ' These enums are stored by member name, so renaming a member makes Enum.Parse throw for
        ' existing files.
        _type = CType([Enum].Parse(GetType(ModelType), section.GetString(_TYPE_NODE)), ModelType)
        _thumbnailPlotType = CType([Enum].Parse(GetType(ThumbnailPlotType), section.GetString(_THUMBNAIL_PLOT_TYPE_NODE)), ThumbnailPlotType)
        _fitStatus = CType([Enum].Parse(GetType(FitStatus), section.GetString(_FIT_STATUS_NODE)), FitStatus)
        _isCheckedInKineticsSummary = section.GetBoolean(_CHECKED_IN_KINETICS_SUMMARY_NODE)
        _preferredGraphScale = Util.OpenRectangleF(section, _PREFERRED_GRAPH_SCALE_SECTION)

        ' Report point
        Dim sec As XmlSection = section.GetSection(_REPORT_POINT_SETTINGS_SECTION)
        _reportPointSettings = New ReportPointSettings(sec)
        ' Needs _curveSet, _models, _currentModelIndex and _reportPointSettings, all of which are
        ' set above.
        UpdateReportPoint()

        ' Cuts
        _cutSettings = (From n In section.GetSection("cutSettings").GetChildNodes().OfType(Of XmlNode)() _
                        Select New XmlSection(n)).
            ToDictionary(
                Function(s) CType([Enum].Parse(GetType(CutType), s.GetAttribute("key").Value), CutType),
                Function(s) New CutSettings(s))

        ' Pushes each saved cut list into the matching cut handler of every subset; subsetIndex
        ' runs from 0 to NoSubsets - 1, so GetCuts is asked once per subset for each cut type.
        For Each cutSettingsForCutType As KeyValuePair(Of CutType, CutSettings) In _cutSettings
            For subsetIndex As Integer = 0 To _curveSet.NoSubsets - 1
                _curveSet.GetSubset(subsetIndex).GetCutHandler(cutSettingsForCutType.Key).CopyCutsFromArray _
                        (cutSettingsForCutType.Value.GetCuts(subsetIndex))
            Next
        Next

        'annotations
        AnnotationMapping = New Dictionary(Of Annotation, Comment)()

        ' Each annotation node holds an annotation id and a comment id. Both are resolved against
        ' the annotations list passed in, and a repeated annotation id makes Dictionary.Add throw.
        If section.ContainsSetting(_ANNOTATIONS_SECTION) Then
            Dim childNodes As XmlNodeList = section.GetChildNodes(_ANNOTATIONS_SECTION)
            If childNodes IsNot Nothing Then
                For Each node As XmlNode In childNodes
                    Dim Ann As Annotation = Nothing
                    Dim Com As Comment = Nothing

                    AnnotationHandler.GetAnnotationAndCommentById _
                                (New Guid(node.Attributes(_ANNOTATION_ID).Value), _
                                New Guid(node.Attributes(_COMMENT_ID).Value), _
                                 annotations, Ann, Com)
                    AnnotationMapping.Add(Ann, Com)
                Next node
            End If
        End If

        _isKineticSummary = False
    End Sub

    Public Sub New()
        ' Only the annotation map is set here; _models, _curveSet and the settings keep their
        ' defaults, so members that index _models need a list supplied through the protected
        ' Models setter first.
        AnnotationMapping = New Dictionary(Of Annotation, Comment)
    End Sub

#End Region ' Constructors


#Region " IDispose Members "

    ''' <summary>
    ''' Disposes resources in this instance.
    ''' </summary>
    ''' <remarks>Should be called before it's abandoned.</remarks>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Standard dispose pattern: the overload does the work and the finalizer call is
        ' suppressed.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ' NOTE: Leave out the finalizer altogether if this class doesn't 
    ' own unmanaged resources itself, but leave the other methods
    ' exactly as they are. 
    '''	<summary>
    '''	Free other resources. Can be overridden.
    '''	</summary>
    '''	<param name="disposing">User requested Dispose (true) or Finalize (false)</param>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' _disposed turns repeated calls into no-ops. The bitmaps and the curve set are disposed
        ' only on an explicit Dispose, and the references are dropped in either case, so later
        ' member calls that touch _models or _curveSet meet Nothing.
        If Not _disposed Then
            If disposing Then
                ' Release the managed resources you added in this derived class here.
                If _bitmaps IsNot Nothing Then
                    _bitmaps.Dispose()
                End If
                If _curveSet IsNot Nothing Then
                    _curveSet.Dispose()
                End If
            End If

            ' Release the native unmanaged resources you added in this derived class here.

            _bitmaps = Nothing
            _models = Nothing
            _curveSet = Nothing
            _reportPointSettings = Nothing
            _cutSettings = Nothing

            _disposed = True
        End If
    End Sub

#End Region


#Region "Public Properties"

    Public ReadOnly Property ID() As Integer
        Get
            Return _id
        End Get
    End Property

    ''' <summary>
    ''' The setter updates _key but not _idAndKey, so equality, hashing and ToString keep using the
    ''' key given at construction.
    ''' </summary>
    Public Property Key() As SampleMultipleRmaxKey
        Get
            Return _key
        End Get
        Protected Set(value As SampleMultipleRmaxKey)
            _key = value
        End Set
    End Property

    Public ReadOnly Property FileName() As String
        Get
            Return _names.EvaluationName
        End Get
    End Property

    Public ReadOnly Property Item() As String
        Get
            Return _names.ItemName
        End Get
    End Property

    Public ReadOnly Property BlrName() As String
        Get
            Return _blrName
        End Get
    End Property

    Public ReadOnly Property Model() As String
        Get
            'model
            Return If(Me.ModelBase IsNot Nothing, Me.ModelBase.ModelName, "N/A")
        End Get
    End Property


    ''' <summary>
    ''' Gets the List of Modelbases
    ''' </summary>
    ''' <returns>List of Modelbases</returns>
    Protected Property Models() As List(Of ModelBaseExtended)
        Get
            Return _models
        End Get
        Set(ByVal value As List(Of ModelBaseExtended))
            _models = value
        End Set
    End Property

    ''' <summary>
    ''' Reads the current entry. Setting replaces the whole entry with a new ModelBaseExtended,
    ''' which drops the old state: FitPerformed becomes False and the message text is empty.
    ''' </summary>
    Public Property ModelBase() As ModelBase
        Get
            Return _models(_currentModelIndex).ModelBase
        End Get
        Protected Set(ByVal value As ModelBase)
            _models(_currentModelIndex) = New ModelBaseExtended(value)
        End Set
    End Property

    ''' <summary>
    ''' Returns a new read-only snapshot in list order, including any Nothing entries.
    ''' </summary>
    Public ReadOnly Property AllModelBase() As ReadOnlyCollection(Of ModelBase)
        Get
            Return (From m As ModelBaseExtended In _models
                        Select m.ModelBase).ToList().AsReadOnly()
        End Get
    End Property

    ''' <summary>
    ''' Get the ligand name for the curve.
    ''' </summary>
    Public ReadOnly Property Ligand() As String
        Get
            Return If(Not [String].IsNullOrEmpty(_curveSet.LigandName), _curveSet.LigandName, "N/A")
        End Get
    End Property

    Public ReadOnly Property LigandLevel() As Double
        Get
            ' Averages LigandLevel over every curve of every subset; for example, curves at 10 and
            ' 20 in one subset and 30 in another give 20. Enumerable.Average throws when there are
            ' no curves at all.
            Return _curveSet.
                SelectMany(Function(s As SampleSubSetItem) s).
                Average(Function(c As KinCurveItem) c.LigandLevel)
        End Get
    End Property

    Public ReadOnly Property Sample() As String
        Get
            Return _curveSet.SampleName
        End Get
    End Property

    Public ReadOnly Property Temperature() As Integer
        Get
            Return _curveSet.Temperature
        End Get
    End Property

    ''' <summary>
    ''' Get a string representing the curve.
    ''' </summary>
    Public ReadOnly Property Curve() As String
        Get
            Return _curveSet.CurveNameForUI()
        End Get
    End Property

    ''' <summary>
    ''' Get a short string representing the curve.
    ''' </summary>
    Public ReadOnly Property ShortCurve() As String
        Get
            Return _curveSet.CurveNameForUI(True)
        End Get
    End Property

    ' -- 4a
    Public ReadOnly Property MolecularWeight() As Double?
        Get
            Return _curveSet.GetMolecularWeight()
        End Get
    End Property

    ' -- End 4a

    Public ReadOnly Property ParameterType() As ModelType
        Get
            Return _type
        End Get
    End Property

    ''' <summary>
    ''' Get the preferred graph scale for the item.
    ''' </summary>
    Public Property PreferredGraphScale() As RectangleF
        Get
            Return _preferredGraphScale
        End Get
        Set(ByVal value As RectangleF)
            _preferredGraphScale = value

        End Set
    End Property

    Public ReadOnly Property IsAccepted() As Boolean
        Get
            Return _fitStatus = FitStatus.Accepted
        End Get
    End Property

    Public ReadOnly Property IsFlagged() As Boolean
        Get
            Return _fitStatus = FitStatus.Flagged
        End Get
    End Property

    ''' <summary>
    ''' Every status except Rejected counts as included, None and Cleared among them.
    ''' </summary>
    Public ReadOnly Property Included() As Boolean
        Get
            Return _fitStatus <> FitStatus.Rejected
        End Get
    End Property

    Public Property IsCheckedInKineticsSummary() As Boolean
        Get
            Return _isCheckedInKineticsSummary
        End Get
        Set(ByVal value As Boolean)
            ' Only items built by the first public constructor may change this flag; all others
            ' throw.
            If Not _isKineticSummary Then
                Throw New InvalidOperationException("IsCheckedInKineticsSummary must only be changed from Kinetics Summary.")
            End If

            _isCheckedInKineticsSummary = value
        End Set
    End Property

    Public ReadOnly Property IsKineticsSummary() As Boolean
        Get
            Return _isKineticSummary
        End Get
    End Property

    Public ReadOnly Property FitStatus() As FitStatus
        Get
            Return _fitStatus
        End Get
    End Property

    Public ReadOnly Property FitStatusAsString() As String
        Get
            Select Case _fitStatus
                Case FitStatus.Rejected
                    Return "Rejected"

                Case FitStatus.Cleared
                    Return "Cleared"

                Case FitStatus.Flagged
                    Return "Flagged"

                Case FitStatus.Accepted
                    Return "Accepted"

                Case Else
                    Return "N/A"
            End Select
        End Get
    End Property

    Public Property HasResults() As Boolean
        Get
            ' Needs both a current model and its FitPerformed flag, so an empty entry from
            ' AddNewModel reports False.
            Return Me.ModelBase IsNot Nothing AndAlso _models(_currentModelIndex).FitPerformed
        End Get
        Set(ByVal value As Boolean)
            ' Setting True needs a model, and clearing is refused while the status is Accepted.
            If value And Me.ModelBase Is Nothing Then
                Throw New InvalidOperationException("HasResults cannot be set to True since no model exists.")
            End If

            If (Not value) And IsAccepted Then
                Throw New InvalidOperationException("HasResults cannot be set to False since the fit is accepted.")
            End If

            _models(_currentModelIndex).FitPerformed = value
        End Set
    End Property

    Public ReadOnly Property HasAnyResults() As Boolean
        Get
            ' True when any entry, not just the current one, holds a model that has been fitted.
            Return _models.Any(Function(m) m.ModelBase IsNot Nothing AndAlso m.FitPerformed)
        End Get
    End Property

    ''' <summary>
    ''' HasAnyResultsAndConstRmax
    ''' </summary>
    Public ReadOnly Property HasAnyResultsAndConstRmax() As Boolean
        Get
            Return _models.Any(Function(m) m.ModelBase IsNot Nothing AndAlso m.FitPerformed AndAlso m.ModelBase.HasConstRmax)
        End Get
    End Property

    Public ReadOnly Property FitPending() As Boolean
        Get
            ' A fit is pending only when the current model has no results and the status is
            ' neither Rejected nor Accepted, for example Cleared or Flagged with no fit yet.
            Return (Not HasResults) AndAlso Included AndAlso (Not IsAccepted)
        End Get
    End Property

    ''' <summary>
    ''' In some evaluate screens this dictionary contains thumbnail images for the item. Otherwise null.
    ''' </summary>
    ''' <value>The bitmap dictionary.</value>
    ''' <remarks>
    ''' In Kinetics summary this property points into the ThumbnailFactory cache of bitmaps and may not be 
    ''' disposed. UI elements should create their own images from the vectors in ThumbnailFactory.
    ''' Bitmaps created by other UI components may be disposed by such components.</remarks>
    Friend Property Bitmaps() As ThumbnailBitmapDictionary
        Get
            Return _bitmaps
        End Get
        Set(ByVal value As ThumbnailBitmapDictionary)
            ' Replacing the dictionary disposes the previous one unless the same instance is
            ' assigned again; assigning Nothing also disposes the old one.
            If _bitmaps IsNot Nothing AndAlso _bitmaps IsNot value Then
                _bitmaps.Dispose()
            End If

            _bitmaps = value
        End Set
    End Property


    ''' <summary>
    ''' Default plot to be displayed in the Kinetics Summary thumbnail
    ''' </summary>
    Friend Property ThumbnailPlotType() As ThumbnailPlotType
        Get
            Return _thumbnailPlotType
        End Get
        Set(ByVal value As ThumbnailPlotType)
            _thumbnailPlotType = value
        End Set
    End Property

    Public ReadOnly Property CurveSet() As CurveSetItem
        Get
            Return _curveSet
        End Get
    End Property

    Friend ReadOnly Property Names() As ItemAndEvaluationName
        Get
            Return _names
        End Get
    End Property

    Friend ReadOnly Property ReportPointSettings() As ReportPointSettings
        Get
            Return _reportPointSettings
        End Get
    End Property

    '5175
    Friend Property AnnotationMapping As Dictionary(Of Annotation, Comment)

    Public ReadOnly Property Message() As String
        Get
            ' Returns the message text of the current model only, so switching models with
            ' SetCurrentModel changes what this returns.
            Return _models(_currentModelIndex).MessageBuilder.ToString()
        End Get
    End Property

    Friend Property ImageFile() As String
        Get
            Return _imageFile
        End Get
        Set(ByVal value As String)
            _imageFile = value
        End Set
    End Property

#End Region


#Region "Public Procedures"

    Public Sub ChangeFitStatus(ByVal fitStatus As FitStatus)
        ' Refused on items built by the first public constructor and refused for None; Accepted
        ' also needs results on the current model.
        If _isKineticSummary Then
            Throw New InvalidOperationException("Status must not be changed from Kinetics Summary.")
        End If

        If fitStatus = FitStatus.None Then
            Throw New InvalidOperationException("Status must not be set to None.")
        End If

        If fitStatus = FitStatus.Accepted AndAlso Not HasResults Then
            Throw New NotSupportedException("It's not supported to set the status Accepted if there is no result on the item")
        End If

        _fitStatus = fitStatus
    End Sub

    '5583
    Public Function ParameterValue(ByVal param As ParamName) As ParameterResult
        ' Without a fitted current model every query returns FitNotAvailable first. A KD affinity
        ' request on a non-affinity type is answered by CalculateKD. Other parameters go through
        ' the model's status check before the value and its display format are looked up.
        If Not HasResults Then
            Return New ParameterResult(ParameterResultStatus.FitNotAvailable)
        End If

        '5583
        If param = ParamName.KD_AFFINITY AndAlso ParameterType <> ModelType.KD_AFFINITY Then
            Return CalculateKD()
        End If
        Dim name As String = ParamNameToString(param)
        ' The name passed here is the lower-case enum name, or KD for KD_AFFINITY.
        Dim status As ParameterResultStatus = ModelBase.GetParameterStatus(name)
        If status <> ParameterResultStatus.OK Then
            Return New ParameterResult(status)
        End If
        ' ---- Begin 5304
        Dim format As PrmFormat = PrmFormat.Unknown
        Dim pItem As FittedParameterItem = ModelBase.GetAnyParameterWithFormat(name, format)
        If pItem Is Nothing Then
            Return New ParameterResult(ParameterResultStatus.ParameterNotAvailable)
            ' ---- End 5304
        End If
        Return New ParameterResult(pItem.Value, format)
    End Function

    Public Function ReportParameterValue(ByVal name As String) As ParameterResult
        If Not HasResults Then
            Return New ParameterResult(ParameterResultStatus.FitNotAvailable)
        End If
        ' Report parameters are matched by exact, case-sensitive name, and the first match wins.
        Dim rpItem As ReportParameterItem = ModelBase.ReportParameters.FirstOrDefault(Function(r) String.Equals(r.Name, name, StringComparison.Ordinal))
        If rpItem Is Nothing Then
            Return New ParameterResult(ParameterResultStatus.ParameterNotAvailable)
        End If
        Dim value As Double = ModelBase.GetReportParameterValue(rpItem)
        ' A NaN value is reported as MultipleValues rather than returned as a number.
        If Double.IsNaN(value) Then
            Return New ParameterResult(ParameterResultStatus.MultipleValues)
        End If
        Return New ParameterResult(value, rpItem.Format)
    End Function

    '5583
    Public Function ParameterValueOrNaN(ByVal param As ParamName) As Double
        ' Collapses every non-value status to NaN; for example, FitNotAvailable becomes
        ' Double.NaN.
        Dim value As ParameterResult = ParameterValue(param)
        If value.HasValue Then
            Return value.Value
        End If
        Return Double.NaN
    End Function

    '5583
    '5757
    Public Function ParameterValue(ByVal name As String, ByVal unit As String) As ParameterResult
        ' Three names are derived rather than read, each matched ordinally together with its unit:
        ' KD in M on a non-affinity type, t 1/2 in s, and any name starting with Rmax, curve in
        ' RU. KD with unit nM, for instance, skips the derived path and is looked up on the model.
        If Not HasResults Then
            Return New ParameterResult(ParameterResultStatus.FitNotAvailable)
        End If

        If String.Equals(name, "KD", StringComparison.Ordinal) AndAlso String.Equals(unit, "M", StringComparison.Ordinal) AndAlso _
            ParameterType <> ModelType.KD_AFFINITY Then
            Return CalculateKD()
        End If

        If String.Equals(name, "t 1/2", StringComparison.Ordinal) AndAlso String.Equals(unit, "s", StringComparison.Ordinal) Then
            Return CalculateHalfLife()
        End If

        If name.StartsWith("Rmax, curve", StringComparison.Ordinal) AndAlso String.Equals(unit, "RU", StringComparison.Ordinal) Then
            Return GetRmaxCurve(name)
        End If

        Dim status As ParameterResultStatus = ModelBase.GetParameterStatus(name, unit)
        If status <> ParameterResultStatus.OK Then
            Return New ParameterResult(status)
        End If
        ' ---- Begin 5304
        Dim format As PrmFormat = PrmFormat.Unknown
        Dim pItem As FittedParameterItem = ModelBase.GetAnyParameterWithFormat(name, unit, format)
        If pItem Is Nothing Then
            Return New ParameterResult(ParameterResultStatus.ParameterNotAvailable)
            ' ---- End 5304
        End If
        Return New ParameterResult(pItem.Value, format)
    End Function

    Public Function ParameterStandardError(ByVal name As String, ByVal unit As String) As ParameterResult

        ' Same checks as ParameterValue plus a constant check, so a constant parameter reports
        ' ParameterConstant instead of a standard error; the error is always formatted as
        ' exponential.
        If Not HasResults Then
            Return New ParameterResult(ParameterResultStatus.FitNotAvailable)
        End If

        Dim status As ParameterResultStatus = ModelBase.GetParameterStatus(name, unit)
        If status <> ParameterResultStatus.OK Then
            Return New ParameterResult(status)
        End If

        If ModelBase.IsParameterConstant(name, unit) Then
            Return New ParameterResult(ParameterResultStatus.ParameterConstant)
        End If

        Dim pItem As FittedParameterItem = ModelBase.GetAnyParameter(name, unit)
        If pItem Is Nothing Then
            Return New ParameterResult(ParameterResultStatus.ParameterNotAvailable)
        End If
        Return New ParameterResult(pItem.StandardError, PrmFormat.Exponential)
    End Function

    Public Function ParameterTValue(ByVal name As String) As ParameterResult
        If Not HasResults Then
            Return New ParameterResult(ParameterResultStatus.FitNotAvailable)
        End If

        Dim status As ParameterResultStatus = ModelBase.GetParameterStatus(name)
        If status <> ParameterResultStatus.OK Then
            Return New ParameterResult(status)
        End If

        If ModelBase.IsParameterConstant(name) Then
            Return New ParameterResult(ParameterResultStatus.ParameterConstant)
        End If

        Dim pItem As FittedParameterItem = ModelBase.GetAnyParameter(name)
        ' Missing parameters and non-finite t values are both reported as ParameterNotAvailable.
        If pItem Is Nothing OrElse Double.IsNaN(pItem.TValue) OrElse Double.IsInfinity(pItem.TValue) Then
            Return New ParameterResult(ParameterResultStatus.ParameterNotAvailable)
        End If
        Return New ParameterResult(pItem.TValue, PrmFormat.Exponential)
    End Function

    Public Function ParameterUnit(ByVal param As ParamName) As String
        ' N/A without a current model, M for a KD derived on a non-affinity type; otherwise the
        ' unit of the first template parameter with the lower-cased name, or Nothing if none
        ' matches.
        If ModelBase Is Nothing Then
            Return "N/A"
        End If
        '5583
        ' 5941
        ' We should handle ka invariant and therefore we always must return "M". 
        If param = ParamName.KD_AFFINITY AndAlso ParameterType <> ModelType.KD_AFFINITY Then
            Return "M"
        End If
        Dim name As String = ParamNameToString(param)
        For Each pItem As TemplateParameterItem In ModelBase.ParametersTemplate
            If pItem.Name = name Then
                Return pItem.Unit
            End If
        Next
        Return Nothing
    End Function

    Public Function IsParameterConstant(ByVal name As String, ByVal unit As String) As Boolean
        ' With no current model, every parameter is treated as constant.
        If ModelBase Is Nothing Then
            Return True
        End If

        Return ModelBase.IsParameterConstant(name, unit)
    End Function

    Public Function HasModelResults(ByVal model As ModelBase) As Boolean
        ' Enumerable.Single throws when the model is not in the list by reference or sits in more
        ' than one entry.
        Return model IsNot Nothing AndAlso _models.Single(Function(m) m.ModelBase Is model).FitPerformed
    End Function

    '5175
    Public Function AnnotationCommentValue(ByVal annotationName As String) As ParameterResult
        ' Returns the comment of the first annotation whose text equals the name, or an
        ' empty-string result when none does.
        For Each ann As Annotation In AnnotationMapping.Keys
            If ann.Value = annotationName Then
                Return New ParameterResult(AnnotationMapping(ann).Value)
            End If
        Next

        Return New ParameterResult(String.Empty)

    End Function


    ''' <summary>
    ''' Display the ThumbnailPlotType curves in the chart.
    ''' </summary>
    ''' <param name="chart">The chart control.</param>
    ''' <param name="settings">Used for scaling</param>
    ''' <remarks>Only used in the Kinetics Summary</remarks>
    Public Sub DisplayInGraph(ByVal chart As AxBchart, ByVal settings As ThumbnailSettings)
        ' Fit arrays are built first. Each subset is then drawn as sensorgram curves or as a
        ' response-versus-concentration plot, each optionally overlaid in black with the fit
        ' stored under the same subset and cycle key.
        Dim BLACK As Color = Color.Black

        Dim scaleSettings As ThumbnailScaleSettings = settings.GetScaleSettings _
                        (_thumbnailPlotType)

        ' Create the arrays that is used to draw the fits
        Dim xArrays As Dictionary(Of SubsetCycle, Double()) = Nothing
        Dim fitArrays As Dictionary(Of SubsetCycle, Double()) = Nothing
        CreateFitArrays(xArrays, fitArrays)

        chart.AutoZoom = True
        chart.SuspendLayout()
        ' avoid flicker


        For Each subset As SampleSubSetItem In _curveSet
            ' A single subset is drawn with Color.Empty; with several subsets, each gets the color
            ' for its index.
            Dim subsetColor As Color
            If _curveSet.NoSubsets = 1 Then
                subsetColor = Color.Empty

            Else
                subsetColor = KineticsAffinity.GetColor(subset.SubsetIndex)
            End If

            ' Draw the sensorgram
            If _thumbnailPlotType = ThumbnailPlotType.Sensorgram Then
                For Each cycleID_cycleName As String In subset.SortedIncludedCycleNames()
                    Dim curveItem As KinCurveItem = subset.GetCurve(cycleID_cycleName)
                    curveItem.DisplayInChart(chart, Nothing, subsetColor)

                    ' Draw the associated fit (steady state and kinetics)
                    If scaleSettings.ShowFits Then
                        ' The key must match the one CreateFitArrays used for kinetic fits: subset
                        ' index plus the curve's cycle number.
                        Dim cycleKey As New SubsetCycle(subset.SubsetIndex, curveItem.CycleNumber)
                        If fitArrays.ContainsKey(cycleKey) Then
                            CreateCurve(chart, xArrays(cycleKey), fitArrays(cycleKey), BLACK)
                        End If
                    End If
                Next cycleID_cycleName

                ' RvsC plot
            ElseIf _thumbnailPlotType = ThumbnailPlotType.RespVsConc Then
                subset.DisplayRptResponseVsMolarConcentration(chart.lChart, subsetColor)

                ' Draw the fit (steady state)
                If scaleSettings.ShowFits Then
                    ' Cycle 0 is the key CreateFitArrays uses for the single affinity fit of each
                    ' subset.
                    Dim cycleKey As New SubsetCycle(subset.SubsetIndex, 0)
                    If fitArrays.ContainsKey(cycleKey) Then
                        CreateCurve(chart, xArrays(cycleKey), fitArrays(cycleKey), BLACK)
                    End If
                End If
            End If
        Next subset

        BChart5.cChartMaskErrMsgStatus(chart.lChart, 1, 0)

        ' For a log axis the code selects axis 0 or 2 through AxisId, sets its range to 1 to 10
        ' and turns on the log flag, then selects the other axis again.
        If scaleSettings.XLog Then
            chart.AxisId = 0
            chart.AxisMin = 1.0F
            chart.AxisMax = 10.0F
            chart.AxisLogScale = True
            chart.AxisId = 2
        End If
        If scaleSettings.YLog Then
            chart.AxisId = 2
            chart.AxisMin = 1.0F
            chart.AxisMax = 10.0F
            chart.AxisLogScale = True
            chart.AxisId = 0
        End If

        chart.DlgScale = 3
        chart.DlgLegend = 1
        chart.ResumeLayout()
        chart.Update()

        ' Both axis pairs are re-scaled only after layout has resumed and the chart has been
        ' updated.
        BChart5.cAxisAdjustScale(chart.lChart, BChartAxes.bcaLeftBot, BChart5.BCAAS_INIT)
        BChart5.cAxisAdjustScale(chart.lChart, BChartAxes.bcaRightTop, BChart5.BCAAS_INIT)
    End Sub

    Public Function CreateResultForm() As KineticsAffinityResultsForm
        ' Only items built from a live evaluation result can open a result form; all others get
        ' Nothing.
        If _evalItem IsNot Nothing Then
            Return New KineticsAffinityResultsForm(_evalItem, _names)
        End If

        Return Nothing
    End Function

    Public Shared Function ParamNameToString(ByVal param As ParamName) As String
        ' KD_AFFINITY maps to KD; every other member becomes its lower-case name, so KA gives ka,
        ' KD gives kd and KD1 gives kd1.
        Select Case param
            Case ParamName.KD_AFFINITY
                '5583
                Return "KD"
            Case Else
                Return param.ToString().ToLowerInvariant()
        End Select
    End Function

#End Region


#Region " Overrides "

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        ' Equality and hashing rest only on the id-and-key string, so two items with the same id
        ' and key are equal whatever models they hold.
        Dim otherModelFit As ModelFit = CType(obj, ModelFit)
        Return otherModelFit IsNot Nothing AndAlso _idAndKey.Equals(otherModelFit._idAndKey)
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return _idAndKey.GetHashCode
    End Function

    Public Overrides Function ToString() As String
        Return _idAndKey.ToString()
    End Function

#End Region


#Region "Friend Procedures"

    ' Saves the internal state of this object
    Friend Sub Save(ByVal section As XmlSection, ByVal writer As BinaryWriter)
        ' Writes the layout that the reading constructor parses back: the curve set goes to the
        ' binary writer and the curveSet child, followed by the models, key, enum names, report
        ' point settings, cut settings, preferred scale and annotation id pairs.
        Dim doc As XmlDocument = section.Document
        Dim helpSection As XmlSection

        ' No curveSet child is written when there is no curve set, and the reader then leaves the
        ' curve set as Nothing.
        If _curveSet IsNot Nothing Then
            helpSection = Util.CreateSection(_CURVE_SET_SECTION, doc)
            _curveSet.Save(_mode, helpSection, writer)
            section.AddChildSection(helpSection)
        End If

        Dim modelsSection As XmlSection = Util.CreateSection(_MODELS_SECTION, doc)

        ' modelCounter becomes the index attribute that the reader sorts by, so entries come back
        ' in list order.
        Dim modelCounter As Integer = 0
        For Each extendedModel As ModelBaseExtended In _models
            Dim modelExtSection As XmlSection = Util.CreateSection(_MODEL_EXTENDED_SECTION, doc)
            modelExtSection.AddAttribute(_INDEX_ATTRIBUTE, modelCounter)
            helpSection = Util.CreateSection(_MODEL_SECTION, doc)
            ' An empty entry still gets a model child, but without ModelName, which the reader
            ' turns back into a Nothing model.
            If extendedModel.ModelBase IsNot Nothing Then
                helpSection.AddAttribute("ModelName", extendedModel.ModelBase.ModelName)
                helpSection.AddAttribute("ClassName", extendedModel.ModelBase.[GetType]().Name)
                extendedModel.ModelBase.Save(helpSection)
            End If

            modelExtSection.AddChildSection(helpSection)

            modelExtSection.AddChildNode(_FIT_PERFORMED_NODE, extendedModel.FitPerformed)
            ' Base64 keeps arbitrary message text intact inside XML; empty messages are omitted,
            ' and the reader tests whether the node exists.
            If extendedModel.MessageBuilder.Length > 0 Then
                modelExtSection.AddChildNode _
                    (_MESSAGES_NODE, _
                    Convert.ToBase64String _
                        (System.Text.Encoding.UTF8.GetBytes(extendedModel.MessageBuilder.ToString())), _
                     XmlSectionValueNodeType.CData)
            End If

            modelsSection.AddChildSection(modelExtSection)
            modelCounter += 1
        Next
        section.AddChildSection(modelsSection)
        section.AddChildNode(_CURRENT_MODEL_INDEX_NODE, _currentModelIndex)

        helpSection = Util.CreateSection(_KEY_SECTION, doc)
        _key.Save(helpSection)
        section.AddChildSection(helpSection)

        ' blrName is always written, so the reader's fallback to the data reader applies only to
        ' sections without it.
        section.AddChildNode(_BLR_NAME, _blrName, XmlSectionValueNodeType.CData)
        section.AddChildNode(_MODE_NODE, _mode.ToString(), XmlSectionValueNodeType.CData)
        section.AddChildNode(_TYPE_NODE, _type.ToString(), XmlSectionValueNodeType.CData)
        section.AddChildNode _
            (_THUMBNAIL_PLOT_TYPE_NODE, _thumbnailPlotType.ToString(), XmlSectionValueNodeType.CData)
        section.AddChildNode(_CHECKED_IN_KINETICS_SUMMARY_NODE, _isCheckedInKineticsSummary)
        section.AddChildNode(_IMAGE_FILE_NODE, _imageFile, XmlSectionValueNodeType.CData)
        section.AddChildNode(_FIT_STATUS_NODE, _fitStatus.ToString(), XmlSectionValueNodeType.CData)

        helpSection = Util.CreateSection(_REPORT_POINT_SETTINGS_SECTION, doc)
        _reportPointSettings.Save(helpSection)
        section.AddChildSection(helpSection)

        ' Outer and inner elements share the name cutSettings; the reader takes the outer one and
        ' parses each child's key attribute back into a CutType.
        helpSection = Util.CreateSection("cutSettings", doc)
        For Each cutSettingsForCutType As KeyValuePair(Of CutType, CutSettings) In _cutSettings
            Dim cutSettingsSection As XmlSection = Util.CreateSection("cutSettings", doc)
            cutSettingsSection.AddAttribute("key", cutSettingsForCutType.Key.ToString())
            cutSettingsForCutType.Value.Save(cutSettingsSection)
            helpSection.AddChildSection(cutSettingsSection)
        Next
        section.AddChildSection(helpSection)

        Util.SaveRectangleF(section, _PREFERRED_GRAPH_SCALE_SECTION, _preferredGraphScale)

        '5175
        helpSection = Util.CreateSection(_ANNOTATIONS_SECTION, doc)

        ' Only ids are stored, so the reader needs the same annotation objects, with matching ids,
        ' to rebuild the map.
        For Each Ann As Annotation In AnnotationMapping.Keys
            Dim childSection As XmlSection = Util.CreateSection(_ANNOTATION_SECTION, doc)
            childSection.AddAttribute(_ANNOTATION_ID, Ann.Id.ToString())
            childSection.AddAttribute(_COMMENT_ID, AnnotationMapping(Ann).Id.ToString())
            helpSection.AddChildSection(childSection)
        Next

        section.AddChildSection(helpSection)

    End Sub

    ''' <summary>
    ''' Save the Modelbase definitions (Used internally when evaluate returns to kinetics summary) Will save parameter
    ''' definition and constant values 
    ''' </summary>
    ''' <param name="section"></param>
    ''' <param name="modelBase"></param>
    Friend Sub SaveToMethod(ByVal section As XmlSection, ByVal modelBase As ModelBase)

        ' The model must be one of this item's entries by reference; a clone made by
        ' RecreateAllModels no longer matches an older reference.
        If Not _models.Any(Function(m) m.ModelBase Is modelBase) Then
            Throw New ArgumentException("modelBase")
        End If

        Dim doc As XmlDocument = section.Document

        ' Save model
        section.AddChildSection(modelBase.GetModelSection())

        ' Save report point
        If _mode = KineticsAffinityMode.AffinityScreen Then
            ' Report point settings are added only in AffinityScreen mode.
            Dim helpSection As XmlSection = Util.CreateSection _
                (_REPORT_POINT_SETTINGS_SECTION, doc)
            _reportPointSettings.Save(helpSection)
            section.AddChildSection(helpSection)
        End If

    End Sub

    Friend Sub SetCurrentModel(ByVal currentModelIndex As Integer)
        ' Accepts 0 to Count - 1; with three models, for example, 3 throws. Changing the current
        ' model also recomputes _type.
        If currentModelIndex < 0 OrElse currentModelIndex > _models.Count - 1 Then
            Throw New ArgumentException(_CURRENT_MODEL_INDEX_NODE)
        End If

        _currentModelIndex = currentModelIndex
        SetThumbnailType()
    End Sub

    ''' <summary>
    ''' Add a new model to the set of models. The null indicates 
    ''' that the ModelBase will be created as a copy of the 
    ''' currently selected ModelBase. 
    ''' </summary>
    Protected Friend Sub AddNewModel()
        ' The new empty entry becomes current at once, so ModelBase is Nothing and HasResults is
        ' False until UpdateModel supplies a model.
        _models.Add(New ModelBaseExtended(Nothing))
        SetCurrentModel(_models.Count - 1)
    End Sub

    Friend Sub DeleteModel()
        ' At least one entry always remains. The current entry is removed and the previous one
        ' selected. When the first entry is removed, the index stays 0, which now names the former
        ' second entry, and _type is not recomputed in that case.
        If _models.Count < 2 Then
            Throw New InvalidOperationException()
        End If

        _models.RemoveAt(_currentModelIndex)
        If _currentModelIndex > 0 Then
            SetCurrentModel(_currentModelIndex - 1)
        End If
    End Sub

    ''' <summary>
    ''' Update/Replace a model in the set. Model cannot be set to 
    ''' null. If you want to remove the model use <see cref="HasResults"/> 
    ''' to set to false.
    ''' </summary>
    Friend Sub UpdateModel(ByVal model As ModelBase, ByVal adjustmentSettings As IAdjustmentSettings)
        ' Prepares the new model as InitializeDefaultModel does: parameters reset, current curve
        ' set attached, adjustment settings applied to affinity models. It then replaces the
        ' current entry, which also discards its messages.
        If model Is Nothing Then
            Throw New InvalidOperationException _
                ("Set HasResults to False instead of removing the model.")
        End If

        model.ResetParameters()

        model.AddCurveSet(_curveSet, String.Empty)
        Dim affinityModel = TryCast(model, ModelAffinity)
        If affinityModel IsNot Nothing Then
            affinityModel.AdjustmentSettings = adjustmentSettings 'reset the default setting 
        End If

        Me.ModelBase = model

        _models(_currentModelIndex).FitPerformed = False

        SetThumbnailType()
    End Sub

    ''' <summary>
    ''' This function is used when the Advanced options are updated. 
    ''' </summary>
    ''' <param name="adjustmentSettings"></param>
    Friend Sub RecreateAllModels(ByVal adjustmentSettings As IAdjustmentSettings)

        For Each modelExtended As ModelBaseExtended In _models
            modelExtended.FitPerformed = False
            modelExtended.MessageBuilder.Length = 0

            If modelExtended.ModelBase IsNot Nothing Then
                ' Each model is replaced by a clone before being reset, so references obtained
                ' earlier through ModelBase or AllModelBase stop matching entries in SaveToMethod,
                ' ToPreview and HasModelResults. Empty entries stay empty but still lose their fit
                ' flag and messages.
                modelExtended.ModelBase = modelExtended.ModelBase.Clone()
                modelExtended.ModelBase.ResetParameters()

                modelExtended.ModelBase.AddCurveSet(_curveSet, String.Empty)
                Dim affinityModel = TryCast(modelExtended.ModelBase, ModelAffinity)
                If affinityModel IsNot Nothing Then
                    affinityModel.AdjustmentSettings = adjustmentSettings 'reset the default setting 
                End If

            End If

        Next


    End Sub

    Friend Sub UpdateCurveSet(ByVal curveSet As CurveSetItem)
        ' Only the reference changes. Models keep the curve set they received through AddCurveSet
        ' until UpdateModel or RecreateAllModels attaches the new one, and the old curve set is
        ' not disposed here.
        If _curveSet IsNot curveSet Then
            _curveSet = curveSet
        End If
    End Sub

    Friend Sub ExportToXML(ByRef section As XmlSection)
        ' An empty ligand name is written as N/A, as in Ligand. Accepted items export only the
        ' current model, and only if it has results; other statuses export every entry with
        ' FitPerformed set.
        Dim doc As XmlDocument = section.Document

        If [String].IsNullOrEmpty(_curveSet.LigandName) Then
            section.AddChildNode("LigandName", "N/A", XmlSectionValueNodeType.CData)

        Else
            section.AddChildNode("LigandName", _curveSet.LigandName, XmlSectionValueNodeType.CData)
        End If
        section.AddChildNode("SampleName", _curveSet.SampleName, XmlSectionValueNodeType.CData)
        section.AddChildNode("Temperature", _curveSet.Temperature)
        section.AddChildNode("CurveName", _curveSet.CurveNameForUI(), XmlSectionValueNodeType.CData)

        ' Fits.
        Dim fitsSection As XmlSection = Util.CreateSection("Fits", doc)
        If _fitStatus = FitStatus.Accepted Then
            ' Current models only.
            If HasResults Then
                fitsSection.AddChildSection(Me.ModelBase.Export2XML())
            End If

        Else
            ' All models that have been fitted and are accepted by the user.
            For Each modelExt As ModelBaseExtended In _models
                If modelExt.FitPerformed Then
                    fitsSection.AddChildSection(modelExt.ModelBase.Export2XML())
                End If
            Next
        End If
        section.AddChildSection(fitsSection)
    End Sub

    Friend Sub ExportToExcel(ByVal workSheet As ExportToExcel.ExcelWorkSheet)
        ' Writes label and value pairs, one row each, then exports models chosen as in
        ' ExportToXML.
        workSheet.InsertText("Ligand:")
        If String.IsNullOrEmpty(_curveSet.LigandName) Then
            workSheet.InsertText("N/A")
        Else
            workSheet.InsertText(_curveSet.LigandName)
        End If

        workSheet.GotoNextRow()
        workSheet.InsertText("Sample:")
        workSheet.InsertText(_curveSet.SampleName)

        workSheet.GotoNextRow()
        workSheet.InsertText("Temperature:")
        ' The temperature uses the current culture, unlike the invariant formats used for stored
        ' indices.
        workSheet.InsertText(_curveSet.Temperature.ToString(NumberFormatInfo.CurrentInfo))

        workSheet.GotoNextRow()
        workSheet.InsertText("Curve:")
        workSheet.InsertText(_curveSet.CurveNameForUI())

        If _fitStatus = FitStatus.Accepted Then
            ' Current models only.
            If HasResults Then
                Me.ModelBase.Export2Excel(workSheet)
            End If
        Else
            ' All models that have been fitted and are accepted by the user.
            For Each modelExt As ModelBaseExtended In _models
                If modelExt.FitPerformed Then
                    modelExt.ModelBase.Export2Excel(workSheet)
                End If
            Next
        End If
    End Sub

    Friend Function UpdateBlankSubtraction() As Boolean
        ' Subsets are processed in order, and the first non-empty failure message stops the loop,
        ' so later subsets are not blank-subtracted. The message goes to the current model and
        ' False is returned; success clears that message.
        Dim failureMessage As String = ""
        For Each sub1 As SampleSubSetItem In CurveSet
            sub1.PerformBlankSubtraction(failureMessage, False)
            If Not String.IsNullOrEmpty(failureMessage) Then
                AssignMessage("Blank subtraction failed for the following curves:" & vbNewLine & failureMessage)
                Return False
            End If
        Next sub1
        ClearMessage()
        Return True
    End Function

    Friend Sub UpdateReportPoint()
        ' Collects one line per subset without valid report points, prefixed with the curve name
        ' only when there are several subsets. In AffinityScreen mode such a subset always yields
        ' a line; in other modes only when it has no included curves. With subsets A and B where
        ' only B lacks points, AffinityScreen gives B: No valid report points could be found.
        Dim messageBuilder As New StringBuilder()
        For Each subSet As SampleSubSetItem In CurveSet
            subSet.UpdateReportPoint(Me.ReportPointSettings.Window, Me.ReportPointSettings.Position, _
                                     Me.ReportPointSettings.Relative)
            If subSet.NumberOfValidReportPoints = 0 Then
                Dim startOfLine As String = If(CurveSet.NoSubsets > 1, subSet.CurveName & ": ", String.Empty)
                If _mode = KineticsAffinityMode.AffinityScreen Then
                    messageBuilder.AppendLine(startOfLine & "No valid report points could be found.")
                Else
                    If subSet.NumberOfIncludedCurves = 0 Then
                        messageBuilder.AppendLine(startOfLine & "No curves with non-zero conc are included.")
                    End If
                End If
            End If
        Next subSet

        If messageBuilder.Length > 0 Then
            AssignMessage(messageBuilder.ToString)
        Else
            ClearMessage()
        End If

    End Sub

    Friend Sub ClearMessage()
        ' Empties the current model's message in place; other entries keep theirs.
        _models(_currentModelIndex).MessageBuilder.Length = 0

    End Sub

    Friend Sub AssignMessage(ByVal message As String)
        ' Replaces rather than appends, because the previous message is cleared first.
        ClearMessage()
        _models(_currentModelIndex).MessageBuilder.Append _
            (message)

    End Sub


    Friend Function GetCutSettings(ByVal cutType As CutType) As CutSettings
        ' Dictionary indexer: an unknown cut type throws KeyNotFoundException, and items from the
        ' first public constructor have no dictionary at all.
        Return _cutSettings(cutType)
    End Function

    Friend Sub ClearResultsForAllModels()
        ' Clears only the fit flags; models, messages and fit status stay as they are.
        For Each extendedModel As ModelBaseExtended In Models
            extendedModel.FitPerformed = False
        Next
    End Sub

    Friend Sub ClearResultsForAllModelsWithConstRmax()
        For Each extendedModel As ModelBaseExtended In Models
            ' Only entries holding a model whose Rmax is constant lose their fit flag.
            If extendedModel.ModelBase IsNot Nothing AndAlso extendedModel.ModelBase.HasConstRmax Then
                extendedModel.FitPerformed = False
            End If
        Next
    End Sub

    Friend Function GetModelsWithFits(ByVal modelName As String) As List(Of ModelBase)
        ' Returns fitted models whose name matches exactly and case-sensitively, in list order;
        ' empty entries are skipped.
        Dim v = From m As ModelBaseExtended In _models
                Where m.ModelBase IsNot Nothing AndAlso m.FitPerformed AndAlso _
                        [String].Equals(m.ModelBase.ModelName, modelName, StringComparison.Ordinal)
                    Select m.ModelBase

        Return v.ToList()
    End Function

    Friend Function ToPreview(ByVal cutSettings As MasterCutSettings, ByVal annotations As List(Of Annotation), ByVal modelBase As ModelBase, Optional ByVal title As String = Nothing) As String
        ' The model must be one of the entries by reference. The preview lists an optional
        ' underlined title, the model's own preview, report point settings in AffinityScreen mode
        ' only, removed data ranges, and annotations with their comments, separated by empty rows.
        If Not _models.Any(Function(m) m.ModelBase Is modelBase) Then

            Throw New ArgumentException("modelBase")
        End If


        Dim previewGenerator As New EvalItemPreviewGenerator()

        If Not String.IsNullOrEmpty(title) Then
            previewGenerator.AddUnderlinedRow(title)
            previewGenerator.AddEmptyRow()
        End If

        modelBase.ToPreview(previewGenerator)
        previewGenerator.AddEmptyRow()


        If _mode = KineticsAffinityMode.AffinityScreen Then
            previewGenerator.AddRow("Report point")
            With ReportPointSettings
                Dim relativeText As String = ""
                ' Any Relative value other than the three handled leaves the text empty.
                Select Case .Relative
                    Case RelativeToInjection.AfterInjectionStart
                        relativeText = "after injection start"
                    Case RelativeToInjection.BeforeInjectionStop
                        relativeText = "before injection stop"
                    Case RelativeToInjection.AfterInjectionStop
                        relativeText = "after injection stop"
                End Select
                previewGenerator.AddIndentedRow("Position:", .Position.ToString(NumberFormatInfo.CurrentInfo) & " (s) " & relativeText)
                previewGenerator.AddIndentedRow("Window:", .Window.ToString(NumberFormatInfo.CurrentInfo) & " (s)")
            End With
            previewGenerator.AddEmptyRow()
        End If


        'range
        With cutSettings
            previewGenerator.AddRow("Ranges")

            If Not .HasRanges Then
                previewGenerator.AddIndentedRow("No data ranges removed")

            Else
                ' Begin values are printed with a minus sign and end values with a plus sign;
                ' StartBegin -2 and StartEnd 5, for example, print as injection start -2.0 (s) to
                ' injection start +5.0 (s), with the current culture's decimal separator.
                previewGenerator.AddIndentedRow("Remove data from injection start " & _
                                                        FormatRangeValue(.StartBegin, False) & " to injection start " & _
                                                        FormatRangeValue(.StartEnd, True))
                previewGenerator.AddIndentedRow("and from injection end " & _
                                                        FormatRangeValue(.StopBegin, False) & " to injection end " & _
                                                        FormatRangeValue(.StopEnd, True))
            End If
        End With

        previewGenerator.AddEmptyRow()

        'annotations
        previewGenerator.AddRow("Annotations")


        ' A Nothing or empty list prints No annotations.
        If annotations IsNot Nothing AndAlso annotations.Count > 0 Then
            For Each Ann As Annotation In annotations
                previewGenerator.AddIndentedRow(Ann.Value)

                For Each Com As Comment In Ann.Comments
                    previewGenerator.AddIndentedRow("", Com.Value)
                Next

            Next
        Else
            previewGenerator.AddIndentedRow("No annotations")
        End If


        Return previewGenerator.ToString()
    End Function

    Public Sub ShareData(ByVal itemData As EvaluationItemData, ByVal className As String)
        ' Data is shared only for a thermodynamic query when at least one entry is fitted.
        ' Accepted items share just the current entry, others every entry. Children are numbered
        ' only over the fits written, so fitted entries 0 and 2 become Fit0 and Fit1.
        If itemData.ThermodynamicQuery AndAlso HasAnyResults Then
            Dim itemSection As XmlSection = itemData.CreateNewEvaluationItemSection()
            Dim fitsSection, fitSection As XmlSection
            Dim fitCounter As Integer
            Dim doc As XmlDocument = itemSection.Document

            itemSection.AddChildNode("ClassName", className, XmlSectionValueNodeType.CData)
            itemSection.AddChildNode("Name", _names.ItemName, XmlSectionValueNodeType.CData)
            itemSection.AddChildNode("Mode", _mode.ToString(), XmlSectionValueNodeType.CData)
            ' Ligand, sample and temperature come from the key here, not from the curve set as in
            ' the exports.
            itemSection.AddChildNode("LigandName", _key.LigandName, XmlSectionValueNodeType.CData)
            itemSection.AddChildNode("SampleName", _key.SampleName, XmlSectionValueNodeType.CData)
            itemSection.AddChildNode("Temperature", _key.Temperature)

            fitsSection = Util.CreateSection("Fits", doc)
            fitCounter = 0
            For Each modelExt As ModelBaseExtended In If(_fitStatus = FitStatus.Accepted, _
                                                         New ModelBaseExtended() {_models(_currentModelIndex)}, _
                                                         _models.ToArray())
                If modelExt.ModelBase IsNot Nothing AndAlso modelExt.FitPerformed Then
                    fitSection = Util.CreateSection("Fit" & fitCounter.ToString(), doc)
                    modelExt.ModelBase.ShareThermodynamicData(fitSection)
                    fitsSection.AddChildSection(fitSection)
                    fitCounter += 1
                End If
            Next
            itemSection.AddChildSection(fitsSection)
        End If
    End Sub

#End Region


#Region "Private Procedures"

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Creates an array of values that contains the fit.
    ' Used in when the item are presented in the KS.
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub CreateFitArrays _
        (ByRef xArrays As Dictionary(Of SubsetCycle, Double()), _
        ByRef fitArrays As Dictionary(Of SubsetCycle, Double()))

        ' Both dictionaries are always created, and stay empty when the current model has no
        ' results, so callers can test keys without null checks.
        fitArrays = New Dictionary(Of SubsetCycle, Double())
        xArrays = New Dictionary(Of SubsetCycle, Double())

        If HasResults Then
            For Each subSet As SampleSubSetItem In _curveSet
                ' The model type picks the key scheme: kinetic fits get one array pair per
                ' included cycle, affinity fits one pair per subset under cycle 0, and any other
                ' model type adds nothing.
                If TypeOf (Me.ModelBase) Is ModelKinetics Then
                    For Each cycleID_cycleName As String In _
                        subSet.SortedIncludedCycleNames()

                        Dim curveItem As KinCurveItem = subSet.GetCurve _
                                        (cycleID_cycleName)
                        Dim cycleKey As New SubsetCycle(subSet.SubsetIndex, curveItem.CycleNumber)
                        ' A cycle number already seen in the subset keeps its first fit; x values
                        ' come from the curve's own data and y values from the model.
                        If Not fitArrays.ContainsKey(cycleKey) Then
                            fitArrays(cycleKey) = CType(Me.ModelBase, ModelKinetics).GetCurveFit _
                                            (curveItem, subSet.SubsetIndex, cycleID_cycleName)
                            Dim xArray As Double() = Nothing
                            Dim yArray As Double() = Nothing
                            curveItem.GetDoubleArrays(True, xArray, yArray)
                            xArrays(cycleKey) = xArray
                        End If
                    Next cycleID_cycleName
                ElseIf TypeOf (Me.ModelBase) Is ModelAffinity Then
                    ' Affinity
                    Dim cycleKey As New SubsetCycle(subSet.SubsetIndex, 0)
                    If Not fitArrays.ContainsKey(cycleKey) Then
                        Dim xArray As Double() = Nothing
                        Dim yArray As Double() = Nothing
                        CType(Me.ModelBase, ModelAffinity).GetCurveFit(subSet, xArray, yArray)
                        xArrays(cycleKey) = xArray
                        fitArrays(cycleKey) = yArray
                    End If
                End If
            Next subSet
        End If
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' CreateCurve creates a curve in a specific BChart
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Shared Function CreateCurve _
        (ByVal chart As AxBchart, _
           ByVal xArray As Double(), _
           ByVal yArray As Double(), _
           ByVal curveColor As Color) As Integer

        ' Local variables.
        Dim BChartErrorCode As Integer
        Dim curveId As Integer

        ' The handles are freed in Finally, so they are released even when curve creation or the
        ' array transfer throws.
        Dim xHandle As New Handle(xArray)
        Dim yHandle As New Handle(yArray)

        Try
            curveId = BChart5.cCrvCreate _
                (chart.lChart, _
                 "fit", _
                 -1, _
                 0, 0, 0, _
                 RGB(curveColor.R, curveColor.G, curveColor.B))

            ' A negative curve id, or a non-zero code from the array call, is turned into a
            ' BChartException naming the failing call.
            If curveId < 0 Then
                Throw New BChartException("cCrvCreate", curveId)
            End If

            BChartErrorCode = BChart5.cCrvXYSetArrays _
                (chart.lChart, curveId, xHandle.Type, xHandle.NoPoints, xHandle.Handle, yHandle.Handle)

            If BChartErrorCode <> 0 Then
                Throw New BChartException("cCrvXYSetArrays", BChartErrorCode)
            End If

        Finally
            xHandle.Free()
            yHandle.Free()
        End Try
    End Function

    Private Sub InitializeDefaultModel(ByVal adjustmentSettings As IAdjustmentSettings)
        ' Resets the current model's parameters, attaches the curve set and, for affinity models,
        ' applies the adjustment settings. The method-section constructor calls it once the single
        ' default entry exists.
        Me.ModelBase.ResetParameters()

        Me.ModelBase.AddCurveSet(_curveSet, String.Empty)
        Dim affinityModel = TryCast(Me.ModelBase, ModelAffinity)
        If affinityModel IsNot Nothing Then
            affinityModel.AdjustmentSettings = adjustmentSettings 'reset the default setting 
        End If

    End Sub

    Private Sub SetThumbnailType()
        ' Default parameter type.
        If _mode = KineticsAffinityMode.AffinityScreen Then
            _type = ModelType.KD_AFFINITY
            Return
        End If

        ' Outside AffinityScreen the type comes from the template: a KD1 template parameter means
        ' MULTIPLE_KAKD, otherwise, or with no current model, SINGLE_KAKD. The first public
        ' constructor checks fitted parameters instead.
        If _models(_currentModelIndex).ModelBase IsNot Nothing AndAlso _
            Me.ModelBase.GetTemplateParameter(ParamNameToString(ParamName.KD1), False) IsNot Nothing Then
            _type = ModelType.MULTIPLE_KAKD
        Else
            _type = ModelType.SINGLE_KAKD
        End If
    End Sub

    '5583
    Private Function CalculateKD() As ParameterResult
        ' Derived KD is kd divided by ka; kd 1e-3 and ka 1e5, for example, give 1e-8, and a
        ' missing value on either side makes it unavailable. Both lookups use ParamName values
        ' other than KD_AFFINITY, so they do not route back here.
        Dim KA As ParameterResult = ParameterValue(ParamName.KA)
        Dim KD As ParameterResult = ParameterValue(ParamName.KD)
        If KA.HasValue AndAlso KD.HasValue Then
            Return New ParameterResult(KD.Value / KA.Value, PrmFormat.Exponential)
        Else
            Return New ParameterResult(ParameterResultStatus.ParameterNotAvailable)
        End If
    End Function

    Private Function CalculateHalfLife() As ParameterResult
        ' Half-life is ln 2 divided by kd, so kd 0.01 gives about 69.3; a zero, negative or
        ' missing kd makes it unavailable, so no division by zero occurs.
        Dim KD As ParameterResult = ParameterValue(ParamName.KD)
        If KD.HasValue AndAlso KD.Value > 0 Then
            Return New ParameterResult(System.Math.Log(2) / KD.Value, PrmFormat.Exponential)
        Else
            Return New ParameterResult(ParameterResultStatus.ParameterNotAvailable)
        End If
    End Function

    ''' <summary>
    ''' 5757
    ''' Get Rmax for a curve.
    ''' </summary>
    ''' <param name="name">"Rmax, curve x" where x is the index of the curve.</param>
    Private Function GetRmaxCurve(ByVal name As String) As ParameterResult
        ' The text after the last space is the one-based curve number: Rmax, curve 3 gives index 3
        ' and subset index 2. The value is unavailable when that number exceeds the number of
        ' subsets or when the Rmax template is global.
        Dim index As Integer = Integer.Parse _
            (name.Substring(name.LastIndexOf(" ", StringComparison.Ordinal) + 1), _
             NumberStyles.Integer, NumberFormatInfo.InvariantInfo)

        If ModelBase.CurveSet.NoSubsets < index Then
            Return New ParameterResult(ParameterResultStatus.ParameterNotAvailable)
        End If

        Dim rmaxTemplate As TemplateParameterItem = ModelBase.GetTemplateParameter("Rmax", True)
        If rmaxTemplate.IsGlobal Then
            Return New ParameterResult(ParameterResultStatus.ParameterNotAvailable)
        End If

        Dim subSetIndex As Integer = index - 1

        Dim value As Double = ModelBase.GetParameterValue(subSetIndex, "Rmax")
        Return New ParameterResult(value, PrmFormat.Response)
    End Function


    ''' <summary>
    ''' GetDefaultModel
    ''' </summary>
    ''' <param name="mode"></param>
    Private Shared Function GetDefaultModel(ByVal mode As EnumsAndHelp.KineticsAffinityMode) As String
        ' Modes not listed, such as Undefined, get Nothing.
        Select Case mode
            Case KineticsAffinityMode.Affinity
                Return "Steady State Affinity"

            Case KineticsAffinityMode.AffinityScreen
                Return "Steady State Affinity"

            Case KineticsAffinityMode.Kinetics
                Return "1:1 Binding"

            Case KineticsAffinityMode.KineticScreen
                Return "1:1 Binding"

        End Select
        Return Nothing
    End Function

    Private Function CreateIdAndKey() As String
        ' For id 7 the result is 7, then the separator, then the key text; invariant formatting
        ' keeps the id part independent of culture.
        Return _id.ToString(NumberFormatInfo.InvariantInfo) & SampleDictionaryKey.Separator & _key.Key
    End Function

    Private Shared Function FormatRangeValue(ByVal value As Double, ByVal isPositive As Boolean) As String
        ' isPositive picks the sign prefix, and a begin value is negated before formatting: -2.5
        ' prints as -2.5 (s), and 3 with isPositive prints as +3.0 (s).
        If isPositive Then
            Return "+" & value.ToString("f1", CultureInfo.CurrentCulture) & " (s)"
        Else
            Return "-" & (-value).ToString("f1", CultureInfo.CurrentCulture) & " (s)"
        End If
    End Function

    Private Function OpenModelBase(ByVal childSection As XmlSection, ByVal adjustmentSettings As IAdjustmentSettings) As ModelBase
        ' Returns Nothing for a missing section or a missing ModelName, the form Save writes for
        ' an empty entry. User-defined classes are built with their saved name, and all others
        ' through the factory by class name. Adjustment settings are applied before Open, which
        ' receives _curveSet, so the curve set must already be read.
        If childSection Is Nothing Then
            Return Nothing
        End If

        Dim modelNameAttribute As XmlAttribute = childSection.GetAttribute("ModelName")
        If modelNameAttribute Is Nothing Then
            Return Nothing
        End If

        Dim modelName As String = modelNameAttribute.Value
        Dim className As String = childSection.GetAttribute("ClassName").Value
        Dim createdModel As ModelBase
        Select Case className
            Case "ModelAffinityUserDefined"
                createdModel = New ModelAffinityUserDefined(modelName)

            Case "ModelKineticsUserDefined"
                createdModel = New ModelKineticsUserDefined(modelName)

            Case Else
                createdModel = KineticsAffinity.ModelCreators.CreateModelFromClassName(className)
        End Select

        Dim affinityModel = TryCast(createdModel, ModelAffinity)
        If affinityModel IsNot Nothing Then
            affinityModel.AdjustmentSettings = adjustmentSettings
        End If
        createdModel.Open(childSection, _curveSet)
        Return createdModel
    End Function

#End Region

End Class
