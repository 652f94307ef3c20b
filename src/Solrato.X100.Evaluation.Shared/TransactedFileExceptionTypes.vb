''' <summary>
''' Members carry no explicit values, so they number 0 to 7 in declaration order; add new
''' members at the end to keep existing numbers unchanged. TransactionEndFailure covers a failed
''' commit as a whole, while the two Update members name the delete and rename steps inside it.
''' </summary>
Public Enum TransactedFileExceptionTypes

    ''' <summary>
    ''' The method to begin a transaction was called when a transaction was already active
    ''' </summary>
    ''' <remarks></remarks>
    TransactionAlreadyActive
    ''' <summary>
    ''' A method other than the method to begin a transaction or dispose of the object
    ''' was called when no transaction was active.
    ''' </summary>
    ''' <remarks></remarks>
    NoTransactionIsActive
    ''' <summary>
    ''' An error occured when trying to commit the transaction.
    ''' </summary>
    ''' <remarks></remarks>
    TransactionEndFailure
    ''' <summary>
    ''' An error occured when deleting the original file (to make way for the renamed
    ''' temporary file in a commit)
    ''' </summary>
    ''' <remarks></remarks>
    UpdateDestinationFileFailure
    ''' <summary>
    ''' An error occured when renaming the temporary file to hold the updated file inside
    ''' a commit
    ''' </summary>
    ''' <remarks></remarks>
    UpdateTempFileFailure
    ''' <summary>
    ''' The file that is to be accessed has been locked by another process. This exception
    ''' is thrown when the source code logic has confirmed the locking process has terminated
    ''' </summary>
    ''' <remarks></remarks>
    DestinationFileLockTimeout
    ''' <summary>
    ''' An error occured when attempting to read out data from an existing destination file
    ''' to the temporary file.
    ''' </summary>
    ''' <remarks></remarks>
    TemporaryFileAccessFailure
    ''' <summary>
    ''' There is not enough disc space to complete the required operation. 
    ''' </summary>
    ''' <remarks></remarks>
    NotEnoughDiscSpace
End Enum
