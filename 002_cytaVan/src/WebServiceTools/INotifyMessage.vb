' A service notification with text, links, a target product list and validity dates; Active is
' read-only here, so it cannot be set directly.
Namespace WebServiceTools
    Public Interface INotifyMessage
        Property ID() As Int32
        Property Company() As String
        Property Title() As String
        Property Description() As String
        Property SerialNumber() As String
        Property Group() As String
        Property Type() As NotifyType
        Property Product() As NotifyProductType
        ''' <summary>
        ''' A list, so one message can address several NotifyProduct areas at once.
        ''' </summary>
        Property Target() As List(Of NotifyProduct)
        Property Link() As String
        Property DetailTitle() As String
        Property DetailLink() As String
        Property DateStart() As Date
        Property DateEnd() As Date
        ReadOnly Property Active() As Boolean
    End Interface
End Namespace
