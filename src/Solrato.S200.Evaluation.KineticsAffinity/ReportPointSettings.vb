' Holds one report-point definition (a window, a position and whether it is measured relative to
' injection start or stop), with defaults from module constants. It can be read from or written to
' an XmlSection and copied as a new object or into an existing one. ReportPointChangedEventArgs
' carries an ApplyTo value together with a settings object, so a handler learns both the new
' settings and how widely to apply them.
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.XmlManagement
Friend Class ReportPointChangedEventArgs
   Inherits EventArgs
   Private ReadOnly _applyTo As ApplyTo
   Private ReadOnly _settings As ReportPointSettings

   ReadOnly Property ApplyTo() As ApplyTo
      Get
         Return _applyTo
      End Get
   End Property

   ReadOnly Property Settings() As ReportPointSettings
      Get
         Return Me._settings
      End Get
   End Property

   ''' <summary>
   ''' Keeps the settings reference as given, so the handler and the raiser share one object unless
   ''' the caller passes a clone.
   ''' </summary>
   Public Sub New(ByVal applyTo As ApplyTo, ByVal settings As ReportPointSettings)
      Me._applyTo = applyTo
      Me._settings = settings
   End Sub
End Class

Friend Class ReportPointSettings
   Implements ICloneable
   Private Const _WINDOW_NODE As String = "window"
   Private Const _POSITION_NODE As String = "position"
   Private Const _RELATIVE_NODE As String = "relative"

   Public Property Window() As Integer
   Public Property Position() As Integer
   Public Property Relative() As EnumsAndHelp.RelativeToInjection

   ''' <summary>
   ''' Defaults come from AFFINITY_RPT_WINDOW and AFFINITY_RPT_POSITION, with the point placed
   ''' before injection stop.
   ''' </summary>
   Public Sub New()
      Window = AFFINITY_RPT_WINDOW
      Position = AFFINITY_RPT_POSITION
      Relative = EnumsAndHelp.RelativeToInjection.BeforeInjectionStop
   End Sub

   Public Sub New(ByVal section As XmlSection)
      Window = section.GetInteger(_WINDOW_NODE)
      Position = section.GetInteger(_POSITION_NODE)
      ' The relative node holds the enum member name written by Save through ToString; a name that
      ' is not a RelativeToInjection member makes Enum.Parse throw.
      Relative = CType([Enum].Parse(GetType(EnumsAndHelp.RelativeToInjection), _
                        section.GetString(_RELATIVE_NODE)), EnumsAndHelp.RelativeToInjection)
   End Sub

   Public Sub Save(ByVal section As XmlSection)
      section.AddChildNode(_WINDOW_NODE, Window)
      section.AddChildNode(_POSITION_NODE, Position)
      section.AddChildNode(_RELATIVE_NODE, Relative.ToString(), XmlSectionValueNodeType.Attribute)
   End Sub

   ''' <summary>
   ''' Satisfies ICloneable by returning the typed Clone as Object, so interface callers also get a
   ''' separate instance.
   ''' </summary>
   Public Function CloneMe() As Object Implements System.ICloneable.Clone
      Return Me.Clone()
   End Function

   Public Function Clone() As ReportPointSettings
      Return New ReportPointSettings() With { _
               .Window = Me.Window, _
               .Position = Me.Position, _
               .Relative = Me.Relative}
   End Function

   ''' <summary>
   ''' Overwrites the target's three values in place, so every holder of that target reference sees
   ''' the change; a Nothing target throws.
   ''' </summary>
   Public Sub CopyTo(ByVal reportPointSettings As ReportPointSettings)
      reportPointSettings.Window = Me.Window
      reportPointSettings.Position = Me.Position
      reportPointSettings.Relative = Me.Relative
   End Sub
End Class
