''' <summary>
''' Names help buttons; its only member refers to the printer selection dialog.
''' </summary>
Public Enum HelpButtons
  SelectPrinterDialog
End Enum
