' Contract for an employee's identity, credentials, badge, enabled flag and level; FullName is
' read-only, so callers cannot set it.
Namespace Employees
    Public Interface IEmployee
        Property ID() As Int32
        Property FirstName() As String
        Property LastName() As String
        Property Username() As String
        Property Enabled() As Boolean
        Property Level() As EmployeeLevel
        Property Password() As String
        Property Badge() As String
        ReadOnly Property FullName() As String
        Sub Clear()
    End Interface
End Namespace
