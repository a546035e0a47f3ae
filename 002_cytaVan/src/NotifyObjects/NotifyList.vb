Namespace NotifyObjects

    Public Class NotifyList(Of T As WebServiceTools.INotifyMessage)
        Inherits BaseClasses.cytaVanList(Of T)

        Public Sub New()

        End Sub

        Public Sub SortByGroup()

            ' Ordering comes from T's default comparison; nothing here groups items explicitly.
            Me.Items.Sort()

        End Sub

    End Class

End Namespace
