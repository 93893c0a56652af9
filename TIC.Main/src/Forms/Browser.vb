' Hosts a WebBrowser control in a window with an address box, Back, Forward, Go/Refresh and a Home
' menu. Every navigation ends in the Url property setter, whether it was typed or came from a menu
' or from Back/Forward. The setter fills the address box, navigates, and records the address in a
' private history list with a current index. Back and Forward first ask the control to move, and
' use that list only when the control reports it could not. Saved metrics from Common.Settings are
' applied on load and updated on close.
Imports VellaZa.Suite.Core.ExtensionMethodsStringEmpty

Namespace Forms
Class Browser
    ''' <summary>
    ''' The {title} placeholder is replaced with the document title once a page has finished
    ''' loading.
    ''' </summary>
    Private windowText As String = "TIC: {title}"

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
    End Sub
    Private _url As String = ""
    ' The addresses the window was sent to, for Back and Forward where the WebBrowser keeps no
    ' history (it has no engine under Mono).
    Private ReadOnly _history As New List(Of String)
    ''' <summary>
    ''' A value of -1 means the list is empty; otherwise this points at the entry currently shown.
    ''' </summary>
    Private _historyIndex As Integer = -1
    Public Property Url() As String
        Get
            Return _url
        End Get
        Set(ByVal value As String)
            _url = value
            If tbrMain_Address.Text <> _url Then
                tbrMain_Address.Text = _url
            End If
            WebBrowser.Navigate(_url)
            ' A new address drops every entry after the current one before being appended. For
            ' example, with [a, b, c] at index 1, setting d gives [a, b, d] at index 2. On the
            ' first call the index is -1, so RemoveRange(0, 0) removes nothing.
            If _historyIndex < 0 OrElse _history(_historyIndex) <> _url Then
                _history.RemoveRange(_historyIndex + 1, _history.Count - _historyIndex - 1)
                _history.Add(_url)
                _historyIndex = _history.Count - 1
            End If
            tbrMain_Back.Enabled = WebBrowser.CanGoBack OrElse _historyIndex > 0
            tbrMain_Forward.Enabled = WebBrowser.CanGoForward OrElse _historyIndex < _history.Count - 1
        End Set
    End Property

#Region "Form load/close"
    Private Sub Browser_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = Common.Gui.IconFromBitmap(My.Resources.Browser32)
        Common.Settings.Main.Metrics.Browser.Apply(Me)
        ' Mono lays the hosted address box out one pixel wide until its width is set once the form exists.
        tbrMain_Address.Width = 500
    End Sub

    Private Sub Browser_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Common.Settings.Main.Metrics.Browser.Update(Me)
        Common.Forms.Browser = Nothing
    End Sub
#End Region

#Region "Browser buttons"
    Private Sub tbrMain_Back_Click(sender As Object, e As EventArgs) Handles tbrMain_Back.Click
        ' The index is moved before Url is set, so the setter finds its address already at that
        ' index and adds no history entry.
        If Not WebBrowser.GoBack() AndAlso _historyIndex > 0 Then
            _historyIndex -= 1
            Url = _history(_historyIndex)
        End If
    End Sub
    Private Sub tbrMain_Forward_Click(sender As Object, e As EventArgs) Handles tbrMain_Forward.Click
        If Not WebBrowser.GoForward() AndAlso _historyIndex < _history.Count - 1 Then
            _historyIndex += 1
            Url = _history(_historyIndex)
        End If
    End Sub
    Private Sub tbrMain_GoRefresh_Click(sender As Object, e As EventArgs) Handles tbrMain_GoRefresh.Click
        If tbrMain_Address.TextLength > 0 Then
            Url = tbrMain_Address.Text
        End If
    End Sub
    Private Sub tbrMain_Home_ButtonClick(sender As Object, e As EventArgs) Handles tbrMain_Home.ButtonClick
        GotoUrl(Common.Locations.File.Documentation)
    End Sub
#End Region

#Region "Browser menu"
    Private Sub tbrMain_Home_Forum_Click(sender As Object, e As EventArgs) Handles tbrMain_Home_Forum.Click
        GotoUrl("http://software.example/?id=theimagecollector&view=forum")
    End Sub

    Private Sub tbrMain_Home_TheImageCollector_Click(sender As Object, e As EventArgs) Handles tbrMain_Home_TheImageCollector.Click
        GotoUrl("http://tic.example/")
    End Sub

    Private Sub tbrMain_Home_AuthorTwitter_Click(sender As Object, e As EventArgs) Handles tbrMain_Home_AuthorTwitter.Click
        GotoUrl("http://twitter.com/example_author")
    End Sub

    Private Sub tbrMain_Home_PremiumPacks_Click(sender As Object, e As EventArgs) Handles tbrMain_Home_PremiumPacks.Click
        GotoUrl("http://tic.example/premium.php")
    End Sub
#End Region

#Region "Browser events"
    ''' <summary>
    ''' These handlers reflect only the control's own state, not the private history list.
    ''' </summary>
    Private Sub WebBrowser_CanGoBackChanged(sender As Object, e As EventArgs) Handles WebBrowser.CanGoBackChanged
        tbrMain_Back.Enabled = WebBrowser.CanGoBack
    End Sub
    Private Sub WebBrowser_CanGoForwardChanged(sender As Object, e As EventArgs) Handles WebBrowser.CanGoForwardChanged
        tbrMain_Forward.Enabled = WebBrowser.CanGoForward
    End Sub
    Private Sub WebBrowser_StatusTextChanged(sender As Object, e As EventArgs) Handles WebBrowser.StatusTextChanged
        Dim rdState As System.Windows.Forms.WebBrowserReadyState = WebBrowser.ReadyState
        ' The title is copied only when loading is Complete, so pages that are still loading do
        ' not change the caption.
        If rdState = WebBrowserReadyState.Complete Then
            Me.Text = windowText.Replace("{title}", WebBrowser.DocumentTitle)
        End If
        If Not WebBrowser.DocumentTitle.IsEmpty Then
            tssGeneral.Text = WebBrowser.StatusText
        End If
    End Sub
#End Region

#Region "Supporting functions"
    ''' <summary>
    ''' Routing through the Go/Refresh click means the Url setter records history, and an empty
    ''' address is ignored.
    ''' </summary>
    Private Sub GotoUrl(ByVal url As String)
        tbrMain_Address.Text = url
        tbrMain_GoRefresh.PerformClick()
    End Sub
#End Region

End Class
End Namespace
