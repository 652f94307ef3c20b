''' <summary>
''' Signature for a callback that registers a named print section with a display name and inclusion
''' status.
''' </summary>
Friend Delegate Sub AddPrintSection(ByVal sectionName As String, ByVal sectionDisplayName As String, ByVal inclusion As EvaluationManagement.PrintInclusionStatus)
