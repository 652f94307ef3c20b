''' <summary>
''' A transacted file writer, upon "disposal", will, if active, save the temporary file
''' to the destination file. In the case where the System.IO.FileMode used is 
''' System.IO.FileMode.CreateNew, the destination file may not exist, in this case,
''' the correctly named temporary file will simply be renamed to the destination file
''' name. This enum is used with the creation methods in a transacted file writer or
''' 1 of the derived classes, to decide the type of transaction, which in effect
''' decides the FileMode used with the temporary file. 
''' </summary>
''' <remarks>Additionally, it should be noted that is is not valid to Commit a 
''' transaction in the case where a temporary file has not been created. This may
''' happen if a transactin is created and no calls are made to modify the destination
''' file. In this case, calling commit does not generate an error, but simply does
''' nothing</remarks>
Public Enum TransactedFileWriterModes
    ''' <summary>
    ''' Indicates 1 of 2 possible types of transactions. On End of the transaction,
    ''' the temporary file should be saved to the destination file. The destination
    ''' file should not already exist. When the temporary file is created a 
    ''' System.IO.FileMode.CreateNew should result for the temporary file.
    ''' </summary>
    ''' <remarks></remarks>
    CreateNew
    ''' <summary>
    ''' Indicates 1 of 2 possible types of transactions. On End of the transaction,
    ''' the temporary file should be saved to the destination file. If the 
    ''' destination file already exists, it either be overwritten with the new 
    ''' destination file, or, be updated as requested (via copying the contents
    ''' of the destination file into the temporary file, closing the destination
    ''' file, deleting the destination file, renaming the temporary file to hold
    ''' the updates to the destination file, and closing and reopening the 
    ''' temporary file ready for further updates). When the temporary file is 
    ''' created a System.IO.FileMode.Create should result for the temporary file.
    ''' </summary>
    ''' <remarks></remarks>
    OpenExisting
    ''' <summary>
    ''' The destination file is created, or truncated when it exists, with an empty temporary file.
    ''' </summary>
    CreateAlways
End Enum
