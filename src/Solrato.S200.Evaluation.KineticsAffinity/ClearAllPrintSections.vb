''' <summary>
''' Signature for a parameterless callback that clears all print sections.
''' </summary>
Friend Delegate Sub ClearAllPrintSections()
