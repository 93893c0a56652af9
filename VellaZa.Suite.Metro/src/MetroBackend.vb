Imports VellaZa.Suite.Metro.Themes

''' <summary>
''' Holds the theme every Metro control draws with and the subscriptions of the controls that
''' follow its changes. Controls subscribe in their constructors and unsubscribe in Dispose.
''' </summary>
Public Module MetroBackend

    ''' <summary>
    ''' Carries no data; handlers read the new values from ActiveTheme.
    ''' </summary>
    Public Class PropertyChangedEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>
    ''' One per subscribed control. The backend raises PropertyChanged on it after each theme change.
    ''' </summary>
    Public Class Subscription
        Public Event PropertyChanged(e As PropertyChangedEventArgs)

        ''' <summary>
        ''' The owner only names the subscribing control; the subscription keeps no reference to it.
        ''' </summary>
        Public Sub New(owner As Object)
        End Sub

        Friend Sub Notify()
            RaiseEvent PropertyChanged(New PropertyChangedEventArgs)
        End Sub
    End Class

    ' Declared before ActiveTheme: building the theme sets its accent, which notifies this list.
    Private ReadOnly _subscriptions As New List(Of Subscription)

    ''' <summary>
    ''' Built when the module is first touched, so before any control is constructed. On Windows
    ''' MetroTheme takes the desktop colorization colour; elsewhere there is none, and the theme is
    ''' given DeepSkyBlue, the colour MetroTheme puts in place of the default glass colour.
    ''' </summary>
    Public ReadOnly Property ActiveTheme As BaseTheme =
        If(Environment.OSVersion.Platform = PlatformID.Win32NT, New MetroTheme(), New MetroTheme(Color.DeepSkyBlue))

    Public Sub AddSubscription(subscription As Subscription)
        SyncLock _subscriptions
            If Not _subscriptions.Contains(subscription) Then _subscriptions.Add(subscription)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Dispose calls this unconditionally, possibly on the finalizer thread, so Nothing and a
    ''' subscription already removed are ignored.
    ''' </summary>
    Public Sub RemoveSubscription(subscription As Subscription)
        If subscription Is Nothing Then Return
        SyncLock _subscriptions
            _subscriptions.Remove(subscription)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Raised outside the lock on a copy of the list, so a handler may add or remove subscriptions.
    ''' </summary>
    Public Sub NotifySubscriptions()
        Dim current As Subscription()
        SyncLock _subscriptions
            current = _subscriptions.ToArray()
        End SyncLock
        For Each s As Subscription In current
            s.Notify()
        Next
    End Sub

End Module
