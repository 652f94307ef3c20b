''' <summary>
''' GetVariableProperty reads the object's height from the layout for ObjectHeigth and its width for
''' every other value. The names after the first two are the callers' names for these two sizes.
''' </summary>
Public Enum VariableProperties
  ObjectHeigth
  ObjectWidth
  Height = ObjectHeigth
  ImageHeight = ObjectHeigth
  MetafileHeight = ObjectHeigth
  DesiredHeight = ObjectHeigth
  Pixel2ContentHeight = ObjectHeigth
  MaxRows = ObjectHeigth
  MarginRight = ObjectHeigth
  PixelFraction = ObjectHeigth
  Size = ObjectHeigth
  Width = ObjectWidth
  ImageWidth = ObjectWidth
  MetafileWidth = ObjectWidth
  DesiredWidth = ObjectWidth
  Pixel2ContentWidth = ObjectWidth
  MaxWidth = ObjectWidth
  MarginLeft = ObjectWidth
  FileFraction = ObjectWidth
  MapMode = ObjectWidth
  StartPosition = ObjectWidth
End Enum
