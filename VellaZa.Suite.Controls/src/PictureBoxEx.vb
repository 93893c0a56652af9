''' <summary>
''' A picture box whose image position is chosen by ImagePosition; FitToViewRatio scales the image
''' to the view, keeping its aspect ratio, and centres it.
''' </summary>
Public Class PictureBoxEx
    Inherits PictureBox

    Public Enum ImagePositionFlags
        FitToViewRatio = 0
    End Enum

    Private _imagePosition As ImagePositionFlags = ImagePositionFlags.FitToViewRatio

    Public Sub New()
        Me.ApplyImagePosition()
    End Sub

    <DefaultValue(GetType(ImagePositionFlags), "FitToViewRatio")>
    Public Property ImagePosition As ImagePositionFlags
        Get
            Return _imagePosition
        End Get
        Set(value As ImagePositionFlags)
            _imagePosition = value
            Me.ApplyImagePosition()
        End Set
    End Property

    Private Sub ApplyImagePosition()
        Select Case _imagePosition
            Case ImagePositionFlags.FitToViewRatio
                Me.SizeMode = PictureBoxSizeMode.Zoom
        End Select
    End Sub

End Class
