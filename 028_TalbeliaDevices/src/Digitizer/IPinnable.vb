' Declares pin and unpin operations and a two-value pinned-state enum.
Namespace Digitizer
    Public Interface IPinnable
        Sub PinInMemory()
        Sub UnPinInMemory()

        Enum PinnedStates
            Pinned
            Unpinned
        End Enum
    End Interface
End Namespace
