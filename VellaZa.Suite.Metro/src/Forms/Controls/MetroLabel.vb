' Draws a themed label. OnPaint paints the background, then an optional image, then the text in a
' colour picked from the enabled state and from whether the hosting metro form is active. A
' MetroBackend subscription registered in the constructor repaints the label on every
' PropertyChanged it raises. Layout flags come either from TextFlags or from TextAlign, and
' IgnoreTextFlags switches between them. The flag properties and the ForeColor and TextAlign hooks
' all invalidate, so the next paint uses the new values.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Imports VellaZa.Suite.Metro.Themes
Imports MetroBackend

Namespace Forms.Controls

    <DefaultEvent("Click")>
    <DefaultProperty("Text")>
    Public Class MetroLabel
        Inherits MetroBaseLabelControl
        Friend WithEvents Subscription As MetroBackend.Subscription

        Private _textFlags As TextFormatFlags = TextFormatFlags.WordBreak
        Private _ignoreTextFlags As Boolean

        Sub New()
            MyBase.New
            InitializeComponent()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)

            ' The subscription is created before it is registered with the backend, and WithEvents
            ' routes its PropertyChanged event to Subscription_PropertyChanged.
            Subscription = New MetroBackend.Subscription(Me)

            MetroBackend.AddSubscription(Subscription)

            ' Writes the current backing value back through ThemeColor so its setter runs once
            ' during construction.
            ThemeColor = _themeColor
        End Sub

        <Category("Appearance"), DefaultValue(GetType(TextFormatFlags), "WordBreak"), Description(""), Browsable(True)>
        Public Property TextFlags() As TextFormatFlags
            Get
                Return _textFlags
            End Get
            Set(ByVal value As TextFormatFlags)
                _textFlags = value
                Invalidate()
            End Set
        End Property

        <Category(""), DefaultValue(False), Description(""), Browsable(True)>
        Public Property IgnoreTextFlags() As Boolean
            Get
                Return _ignoreTextFlags
            End Get
            Set(ByVal value As Boolean)
                _ignoreTextFlags = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnForeColorChanged(e As EventArgs)
            MyBase.OnForeColorChanged(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnTextAlignChanged(e As EventArgs)
            MyBase.OnTextAlignChanged(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            InvokePaintBackground(Me, e)

            Dim rect As Rectangle = e.ClipRectangle

            ' Only MiddleRight is positioned; any other ImageAlign draws the image at its natural
            ' size from the top-left corner. For example, a 100x40 label with a 16x16 image at
            ' MiddleRight gives x = 84, y = 12.
            If Image IsNot Nothing Then
                Dim x As Integer = 0
                Dim y As Integer = 0

                Select Case ImageAlign
                    Case ContentAlignment.MiddleRight
                        x = Width - Image.Width
                        y = (Height \ 2) - (Image.Height \ 2)
                End Select

                e.Graphics.DrawImage(Image, x, y, Image.Width, Image.Height)
            End If

            If Not String.IsNullOrEmpty(Text) Then
                Dim s As Size = MeasureText(e.Graphics, Text, Font)

                Dim x As Integer = rect.Left
                Dim y As Integer = rect.Top
                Dim flags As New TextFormatFlags

                ' Maps each ContentAlignment to TextFormatFlags; TopLeft keeps zero flags, which
                ' lay text out top-left. These flags reach DrawText only when IgnoreTextFlags is
                ' True, otherwise the TextFlags property is used.
                Select Case TextAlign
                    Case ContentAlignment.TopLeft

                    Case ContentAlignment.TopCenter
                        x = (Width \ 2) - (s.Width \ 2)
                        flags = TextFormatFlags.HorizontalCenter

                    Case ContentAlignment.TopRight
                        x = Width - s.Width
                        flags = TextFormatFlags.Right

                    Case ContentAlignment.MiddleLeft
                        y = (Height \ 2) - (s.Height \ 2)
                        flags = TextFormatFlags.VerticalCenter

                    Case ContentAlignment.MiddleCenter
                        x = (Width \ 2) - (s.Width \ 2)
                        y = (Height \ 2) - (s.Height \ 2)
                        flags = TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter

                    Case ContentAlignment.MiddleRight
                        x = Width - s.Width
                        y = (Height \ 2) - (s.Height \ 2)
                        flags = TextFormatFlags.Right Or TextFormatFlags.VerticalCenter

                    Case ContentAlignment.BottomLeft
                        y = (Height - s.Height) + 1
                        flags = TextFormatFlags.Bottom

                    Case ContentAlignment.BottomCenter
                        x = (Width \ 2) - (s.Width \ 2)
                        y = (Height - s.Height) + 1
                        flags = TextFormatFlags.Bottom Or TextFormatFlags.HorizontalCenter

                    Case ContentAlignment.BottomRight
                        x = Width - s.Width
                        y = (Height - s.Height) + 1
                        flags = TextFormatFlags.Bottom Or TextFormatFlags.Right
                End Select

                Dim col As Color
                ' When the label is enabled and the form is active, the text uses ForeColor if the
                ' theme colour is AccentedColors.ForeColor, and the theme fore colour otherwise.
                ' An inactive form always greys the text. The remaining case, disabled on an
                ' active form, uses AccentLight.
                If Me.Enabled AndAlso _metroForm.IsActive Then
                    col = If(_themeColor = AccentedColors.ForeColor, ForeColor, _themeForeColor)
                ElseIf Not _metroForm.IsActive Then
                    col = MetroBackend.ActiveTheme.Colors.ControlGreyText
                Else
                    col = MetroBackend.ActiveTheme.Colors.AccentLight
                End If

                ' Lays the text out in the whole client area rather than the clip rectangle, so
                ' partial repaints keep the same layout.
                TextRenderer.DrawText(e.Graphics, Text, Font, New Rectangle(0, 0, Width, Height), col, If(_ignoreTextFlags, flags, _textFlags))
            End If
        End Sub

        Private Sub Subscription_PropertyChanged(e As MetroBackend.PropertyChangedEventArgs) Handles Subscription.PropertyChanged
            Invalidate()
        End Sub

        Public Function MeasureText(graphics As Graphics, text As String, font As Font) As Size
            Dim flags As TextFormatFlags = TextFormatFlags.NoPrefix Or TextFormatFlags.WordBreak Or TextFormatFlags.NoPadding
            Dim proposedSize As Size = New Size(Width, Height)

            ' Subtracting the width of "." alone from the width of the text plus "." keeps
            ' trailing whitespace and cancels fixed overhead. For example, if "." measures 4 and
            ' "ab ." measures 22, the width is 18, including the space. The height comes from the
            ' combined measurement, wrapped to the control's size.
            Dim refSize As Size = TextRenderer.MeasureText(graphics, ".", font, proposedSize, flags)
            Dim strSize As Size = TextRenderer.MeasureText(graphics, text & ".", font, proposedSize, flags)

            Return New Size(strSize.Width - refSize.Width, strSize.Height)
        End Function
    End Class

End Namespace
