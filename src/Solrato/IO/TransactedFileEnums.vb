' Groups three separate enumerations for transacted file work: how a transaction ends, why
' transacted file work fails, and whether the writer creates or opens a file.
Namespace IO
    Public Enum TransactionEndTypes
        Commit
        Rollback
        Release
    End Enum

    Public Enum TransactedFileExceptionTypes
        TransactionAlreadyActive
        NoTransactionIsActive
        TransactionEndFailure
        UpdateDestinationFileFailure
        UpdateTempFileFailure
        DestinationFileLockTimeout
        DestinationNotAvailable
        TemporaryFileAccessFailure
        NotEnoughDiscSpace
    End Enum

    Public Enum TransactedFileWriterModes
        CreateNew
        OpenExisting
    End Enum
End Namespace
