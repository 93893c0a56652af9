' Holds the flags for which actions a plugin offers: download, previous and next item, editable
' settings, a right-click shortcut, and fetching an item through the plugin.
Namespace Plugins

    Public Class PluginFeatures
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Only the three navigation and download flags are set here; the other flags keep their
        ''' defaults.
        ''' </summary>
        Public Sub New(supportsDownload As Boolean, supportsPrevious As Boolean, supportsNext As Boolean)
            Me.SupportsDownload = supportsDownload
            Me.SupportsPrevious = supportsPrevious
            Me.SupportsNext = supportsNext
        End Sub

        Public Property SupportsDownload As Boolean
        Public Property SupportsPrevious As Boolean
        Public Property SupportsNext As Boolean
        Public Property SupportsEditableSettings As Boolean
        ''' <summary>
        ''' This is the only flag that starts True; every other flag is False until set.
        ''' </summary>
        Public Property SupportsRightClickShortcut As Boolean = True

        Public Property GetItemViaPlugin As Boolean

    End Class

End Namespace
