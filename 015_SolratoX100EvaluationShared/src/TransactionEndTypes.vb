''' <summary>
''' Values follow declaration order: Commit 0, Rollback 1, Release 2.
''' </summary>
Public Enum TransactionEndTypes
    Commit
    Rollback
    Release
End Enum
