Namespace Forms
''' <summary>
''' Shows the full image of the last previewed item. One window is kept in Common.Forms.Viewer and
''' reused; closing it clears that reference so the next preview makes a new one.
''' </summary>
Public Class Viewer

    Private _item As Plugins.Item
    Private _showAnimationControls As Boolean = True

    ''' <summary>
    ''' A page view for items the picture box cannot show. None is created here (WebM items go to
    ''' an external viewer), so it stays Nothing.
    ''' </summary>
    Friend Browser As System.Windows.Forms.WebBrowser

    Protected Overrides ReadOnly Property ShowWithoutActivation() As Boolean
        Get
            Return Common.Settings.Main.Viewer.ShowWithoutActivation
        End Get
    End Property

    ''' <summary>
    ''' Setting an item with a full image shows that image. Nothing (View menu, Arrange Windows)
    ''' only brings up the window and keeps what is shown.
    ''' </summary>
    Public Property Item As Plugins.Item
        Get
            Return _item
        End Get
        Set(value As Plugins.Item)
            If value Is Nothing OrElse value.FullImage Is Nothing Then Exit Property
            _item = value
            picViewer.ImagePosition = Common.Settings.Main.Viewer.Mode
            picViewer.Image = value.FullImage
            Text = "Viewer - " & value.FullUrl
            UpdateAnimationControls()
        End Set
    End Property

    Public Property ShowAnimationControls As Boolean
        Get
            Return _showAnimationControls
        End Get
        Set(value As Boolean)
            _showAnimationControls = value
            UpdateAnimationControls()
        End Set
    End Property

    ''' <summary>
    ''' Removes the shown item and its image.
    ''' </summary>
    Public Sub Clear()
        _item = Nothing
        picViewer.Image = Nothing
        Text = "Viewer"
        UpdateAnimationControls()
    End Sub

    Private Sub Viewer_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Icon = Common.Gui.IconFromBitmap(My.Resources.Logo16)
        Common.Settings.Main.Metrics.Viewer.Apply(Me)
        picViewer.ImagePosition = Common.Settings.Main.Viewer.Mode
        ShowAnimationControls = Common.Settings.Main.Viewer.ShowAnimationControls
    End Sub

    Private Sub Viewer_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Common.Settings.Main.Metrics.Viewer.Update(Me)
        Common.Forms.Viewer = Nothing
    End Sub

    Private Sub Viewer_KeyUp(sender As Object, e As KeyEventArgs) Handles MyBase.KeyUp
        Core.Keyboard.HandleInput(e)
    End Sub

    ''' <summary>
    ''' The animation bar shows only for an animated image (GIF) and while the setting asks for it.
    ''' </summary>
    Private Sub UpdateAnimationControls()
        tbrAnimation.Visible = _showAnimationControls AndAlso picViewer.Image IsNot Nothing AndAlso ImageAnimator.CanAnimate(picViewer.Image)
        picViewer.Enabled = True
        tbrAnimation_Pause.Text = "Pause"
    End Sub

    ''' <summary>
    ''' A disabled picture box stops animating its image; enabling it again resumes.
    ''' </summary>
    Private Sub tbrAnimation_Pause_Click(sender As Object, e As EventArgs) Handles tbrAnimation_Pause.Click
        picViewer.Enabled = Not picViewer.Enabled
        tbrAnimation_Pause.Text = If(picViewer.Enabled, "Pause", "Play")
    End Sub

End Class
End Namespace
