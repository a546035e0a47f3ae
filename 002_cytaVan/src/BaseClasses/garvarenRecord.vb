' Minimal contract for a record keyed by an Int32 ID.
Namespace BaseClasses
    Public Interface garvarenRecord
        Property ID() As Int32
    End Interface
End Namespace
