Imports Solrato.X100.Evaluation.Shared
Imports Solrato.X100.SecurityManagement
Imports System.Drawing


Friend Module X100EvalGlobal

    Public Const APPLICATION_MAJORVER As Integer = 2
    Public Const APPLICATION_MINORVER As Integer = 0

    Public ReadOnly APPLICATION_FULLNAME As String = "Solrato X100 Evaluation Software"
    ''' <summary>
    ''' Chr(153) is converted through the current ANSI code page, and under Windows-1252 it gives
    ''' the trademark sign.
    ''' </summary>
    Public ReadOnly APPLICATIONTM_FULLNAME As String = "Solrato" & Chr(153) & " X100 Evaluation Software"
    Private _mainForm As MainForm
    Public softwareRegistration As SoftwareRegistration
    Private _productImage As Image
    Private _productIcon As Icon
    Private _ApplicationVersion As String = Application.ProductVersion
    ''' <summary>
    ''' This starts as the raw product version when the module loads. GlobalInitialization later
    ''' replaces it with the version merged with the edition.
    ''' </summary>
    Public applicationVersion_gb As String = ApplicationVersion

    ' service mode level
    Public _serviceModeLevel As ServiceModeLevels = ServiceModeLevels.None

    Private ReadOnly Property ApplicationVersion() As String
        Get
            Return _ApplicationVersion
        End Get
    End Property

    ''' <summary>
    ''' This must run once with the main form before MainForm, ProductIcon or ProductImage is read,
    ''' because until then they return Nothing. Both resources are looked up in the main form's
    ''' assembly, with their names scoped by the namespace of the form's type.
    ''' </summary>
    Public Sub GlobalInitialization( _
            ByVal mainForm As MainForm)

        _mainForm = mainForm

        applicationVersion_gb = [Shared].SoftwareUpdates.MergeVersionNumberAndEdition(ApplicationVersion)

        softwareRegistration = New SoftwareRegistration
        Using stream As System.IO.Stream = _mainForm.GetType().Assembly.GetManifestResourceStream( _
                _mainForm.GetType(), _
                "Product.ico" _
            )
            _productIcon = New Icon(stream)
        End Using
        ' The image's stream is not wrapped in Using and stays open, since GDI+ needs it for the
        ' bitmap's whole lifetime.
        _productImage = New Bitmap( _
            _mainForm.GetType().Assembly.GetManifestResourceStream( _
                _mainForm.GetType(), _
                "Mimera_logo.jpg" _
            ) _
        )
    End Sub

    ''' <summary>
    ''' ServiceModeLogin writes this level. It stays None until a password matches.
    ''' </summary>
    Public Property ServiceModeLevel() As ServiceModeLevels
        Get
            Return _serviceModeLevel
        End Get
        Set(ByVal Value As ServiceModeLevels)
            _serviceModeLevel = Value
        End Set
    End Property

    Public ReadOnly Property MainForm() As MainForm
        Get
            Return _mainForm
        End Get
    End Property

    Public ReadOnly Property ProductIcon() As Icon
        Get
            Return _productIcon
        End Get
    End Property

    Public ReadOnly Property ProductImage() As Image
        Get
            Return _productImage
        End Get
    End Property

End Module
