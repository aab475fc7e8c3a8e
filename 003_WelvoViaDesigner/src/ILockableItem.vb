''' <summary>
''' Contract for items with disabled and locked flags, lock details and a disabled reason.
''' </summary>
Public Interface ILockableItem
    ReadOnly Property DisabledReason As String
    Property IsDisabled As Boolean
    Property LockInfo As LockInfo
    Property IsLocked As Boolean
End Interface
