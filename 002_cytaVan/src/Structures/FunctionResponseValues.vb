' One slot per returned value type: String, Int32, DateTime and Object.
Namespace Structures
    Public Structure FunctionResponseValues
        Dim [String] As String
        Dim [Integer] As Int32
        Dim [DateTime] As DateTime
        Dim [Object] As Object
    End Structure
End Namespace
