' Device communication operations, each reporting through FunctionResponse; only Disconnect takes
' an argument, a handle index, so user and record data move outside these signatures.
Namespace AttendantDevices.R0701
    Public Interface IR0701Comm
        Function Connect() As cytaVan.Structures.FunctionResponse
        Function Disconnect(ByVal commHandleIndex As Integer) As cytaVan.Structures.FunctionResponse
        Function GetUsers() As cytaVan.Structures.FunctionResponse
        Function SetUsers() As cytaVan.Structures.FunctionResponse
        Function GetRecords() As cytaVan.Structures.FunctionResponse
    End Interface
End Namespace
