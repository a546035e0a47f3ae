' Carries one notification: its text, links, product targets and a display window. Active compares
' that window with the current local time, and Clear puts every property back to a fixed baseline.
' A structure created without Clear starts with Target as Nothing and both dates at Date.MinValue.
Namespace WebServiceTools
    Public Structure NotifyMessage : Implements INotifyMessage
        Public Property ID As Integer Implements INotifyMessage.ID
        Public Property Company As String Implements INotifyMessage.Company
        Public Property Title As String Implements INotifyMessage.Title
        Public Property Group As String Implements INotifyMessage.Group
        Public Property Description As String Implements INotifyMessage.Description
        Public Property SerialNumber As String Implements INotifyMessage.SerialNumber
        Public Property Type As NotifyType Implements INotifyMessage.Type
        Public Property Product As NotifyProductType Implements INotifyMessage.Product
        ''' <summary>
        ''' A List is a reference, so copies of this structure share one Target list until one of
        ''' them calls Clear.
        ''' </summary>
        Public Property Target As List(Of NotifyProduct) Implements INotifyMessage.Target
        Public Property Link As String Implements INotifyMessage.Link
        Public Property DetailTitle As String Implements INotifyMessage.DetailTitle
        Public Property DetailLink As String Implements INotifyMessage.DetailLink
        Public Property DateStart As Date Implements INotifyMessage.DateStart
        Public Property DateEnd As Date Implements INotifyMessage.DateEnd

        ''' <summary>
        ''' Both ends are inclusive, and Date.Now is read twice. After Clear both dates are the same
        ''' early sentinel, so Active is False.
        ''' </summary>
        Public ReadOnly Property Active As Boolean Implements INotifyMessage.Active
            Get
                Return Me.DateStart <= Date.Now And Me.DateEnd >= Date.Now
            End Get
        End Property

        ''' <summary>
        ''' Target gets a new empty list instead of Nothing, so code can add items right after
        ''' Clear.
        ''' </summary>
        Public Sub Clear()
            Try
                ID = 0
                Company = ""
                Title = ""
                Description = ""
                Group = ""
                SerialNumber = ""
                Type = NotifyType.Generic
                Product = NotifyProductType.Cloud
                Target = New List(Of NotifyProduct)
                Link = ""
                DetailTitle = ""
                DetailLink = ""
                DateStart = New Date(1900, 1, 1)
                DateEnd = New Date(1900, 1, 1)
            Catch ex As Exception

            End Try
        End Sub
    End Structure
End Namespace
