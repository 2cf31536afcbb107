''' <summary>
''' Lock or unlock choice, where Lock is 0 and Unlock is 1.
''' </summary>
Public Enum R_eLockUnlock
    Lock
    Unlock
End Enum
