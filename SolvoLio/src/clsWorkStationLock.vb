''' <summary>
''' Lock state of the desktop session. Windows reports locking and unlocking to the session; this
''' machine has no such signal, so the state stays "unlocked" and WorkStationLockChanged is never
''' raised here.
''' </summary>
Public Class clsWorkStationLock

    ''' <summary>Raised when the desktop is locked (True) or unlocked (False).</summary>
    Public Event WorkStationLockChanged(ByVal Locked As Boolean)

    Private Locked As Boolean = False

    ''' <summary>Element (1) is the lock state, as MainForm reads it; element (0) is the same.</summary>
    Public ReadOnly Property WorkStationISLocked() As Object
        Get
            Return New Boolean() {Locked, Locked}
        End Get
    End Property

End Class
