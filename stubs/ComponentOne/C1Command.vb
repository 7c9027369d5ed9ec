' Stand-in for ComponentOne's C1Command, written from the calls of DiagramControl's designer code:
' the command holder and a command link as components that hold their owner and nothing more.
Namespace C1.Win.C1Command

    Public Class C1CommandHolder
        Inherits Component
        Implements ISupportInitialize

        Public Property Owner() As Control

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class C1CommandLink
        Inherits Component
    End Class

End Namespace
