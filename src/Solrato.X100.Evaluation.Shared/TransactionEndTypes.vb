''' <summary>
''' Values follow declaration order: Commit 0, Rollback 1, Release 2.
''' </summary>
Public Enum TransactionEndTypes
    Commit
    Rollback
    Release
    ' The names the X100 evaluation file (010 FileItem) ends its save with
    CommitTransaction = Commit
    AbortTransaction = Rollback
End Enum
