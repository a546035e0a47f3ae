' Common result record: Result and Error are separate flags, with text and typed values.
Namespace Structures
    Public Structure FunctionResponse
        Dim Result As Boolean
        Dim [Error] As Boolean
        Dim Description As String
        Dim Values As FunctionResponseValues
    End Structure
End Namespace
