Namespace NotifyObjects

    Public Class NotifyList(Of T As WebServiceTools.INotifyMessage)
        Inherits BaseClasses.cytaVanList(Of T)

        Public Sub New()

        End Sub

        Public Sub SortByGroup()

            ' Orders the notifications by Group, so those of one group stand together.
            Me.Items.Sort(Function(x, y) String.Compare(x.Group, y.Group))

        End Sub

    End Class

End Namespace
