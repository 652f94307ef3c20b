''' <summary>
''' Members take implicit values from zero, in declaration order.
''' </summary>
Public Enum VariableProperties
  ObjectHeigth
  ObjectWidth
End Enum
