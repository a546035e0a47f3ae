Namespace AttendantDevices.R0701
    ''' <summary>
    ''' Every call reports success or failure through FunctionResponse instead of returning data
    ''' directly.
    ''' </summary>
    Public Interface IR0701Comm
        Function Connect() As Structures.FunctionResponse
        Function Disconnect(ByVal commHandleIndex As Integer) As Structures.FunctionResponse
        Function GetUsers() As Structures.FunctionResponse
        Function SetUsers() As Structures.FunctionResponse
        Function GetRecords() As Structures.FunctionResponse
    End Interface
End Namespace
