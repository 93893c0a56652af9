Namespace Forms.Controls

    ''' <summary>
    ''' A flat button in the active theme: a dark border, darkened while the mouse is over it or
    ''' pressed. The colours follow every theme change.
    ''' </summary>
    Public Class MetroButton
        Inherits System.Windows.Forms.Button

        Private WithEvents Subscription As MetroBackend.Subscription

        Public Sub New()
            FlatStyle = FlatStyle.Flat
            Subscription = New MetroBackend.Subscription(Me)
            MetroBackend.AddSubscription(Subscription)
            ApplyTheme()
        End Sub

        Private Sub ApplyTheme()
            FlatAppearance.BorderColor = MetroBackend.ActiveTheme.Colors.ControlDarkDark
            FlatAppearance.MouseOverBackColor = MetroBackend.ActiveTheme.Colors.ControlLight
            FlatAppearance.MouseDownBackColor = MetroBackend.ActiveTheme.Colors.ControlDark
        End Sub

        Private Sub Subscription_PropertyChanged(e As MetroBackend.PropertyChangedEventArgs) Handles Subscription.PropertyChanged
            ApplyTheme()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            MetroBackend.RemoveSubscription(Subscription)
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
