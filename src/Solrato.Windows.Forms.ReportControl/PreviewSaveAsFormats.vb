''' <summary>
''' Formats a preview can be saved in; PDF is the only member.
''' </summary>
Public Enum PreviewSaveAsFormats
  PDF
End Enum
