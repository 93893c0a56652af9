' Replaces standard radio button drawing with a themed ring, check dot and text, using the brush
' and pen set that RecreateColors chooses. Colours are rebuilt when Enabled changes, when the
' backend subscription reports a property change and when the hosting metro form's activity
' changes. The form link is made when the handle is created and undone when it is destroyed. On a
' metro form, the button is also registered as a form dragger.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Imports Newtonsoft.Json
Imports VellaZa.Suite.Metro.Themes
Imports MetroBackend

Namespace Forms.Controls
    ''' <summary>
    ''' Represents a <see cref="MetroForm" /> style radio button.
    ''' </summary>
    Public Class MetroRadioButton
        Inherits RadioButton
        Friend WithEvents Subscription As MetroBackend.Subscription

        Private textRendererLocation As Point
        Private _metroForm As MetroForm
        Private _enabled As Boolean = True
        Private _usesAlphaChannel As Boolean = True
        ''' <summary>
        ''' These fields reference theme-owned brushes and pens; the control only swaps the
        ''' references and never disposes them.
        ''' </summary>
        Private activeTextBrush As Brush
        Private activeFillBrush As Brush
        Private activeBorderPen As Pen

        Sub New()
            MyBase.New
            InitializeComponent()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.SupportsTransparentBackColor Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)

            Subscription = New MetroBackend.Subscription(Me)
            AddSubscription(Subscription)

            ' Text position for the TextRenderer path, used when UsesAlphaChannel is False; the
            ' DrawString path uses (15, 1).
            textRendererLocation = New Point(14, 1)

            Font = ActiveTheme.Fonts.Body
            RecreateColors()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.InvokePaintBackground(Me, e)
            e.Graphics.SmoothingMode = SmoothingMode.HighQuality
            ' The 12-pixel ring sits at (1, 2) and the 8-pixel dot at (3, 4), leaving a 2-pixel
            ' gap on every side so the dot is centred.
            e.Graphics.DrawEllipse(activeBorderPen, 1, 2, 12, 12)
            If Checked Then
                e.Graphics.FillEllipse(activeFillBrush, 3, 4, 8, 8)
            End If

            If Me.Text IsNot Nothing AndAlso Me.Text.Length > 0 Then
                ' The DrawString branch paints with the theme text brush while the TextRenderer
                ' branch uses ForeColor, so ForeColor affects the text only when UsesAlphaChannel
                ' is False.
                If _usesAlphaChannel Then
                    'TextRenderer.DrawText doesn't support drawing semi-transparent text.
                    e.Graphics.DrawString(Me.Text, Me.Font, activeTextBrush, 15, 1)
                Else
                    TextRenderer.DrawText(e.Graphics, Me.Text, Me.Font, textRendererLocation, ForeColor)
                End If
            End If
        End Sub

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Xml.Serialization.XmlIgnore, JsonIgnore()>
        Public ReadOnly Property MetroForm() As MetroForm
            Get
                Return _metroForm
            End Get
        End Property

        <Category(""), DefaultValue(True), Description(""), Browsable(True)>
        Public Overloads Property Enabled() As Boolean
            Get
                Return _enabled
            End Get
            Set(Value As Boolean)
                _enabled = Value
                MyBase.Enabled = _enabled
                Me.RecreateColors()
                Invalidate()
            End Set
        End Property

        <Category("Appearance"), DefaultValue(True), Description("If ForeColor uses any alpha values, then set to true so DrawString() is used for drawing the text but at the cost of the rendering not being quite 'right'."), Browsable(True)>
        Public Property UsesAlphaChannel() As Boolean
            Get
                Return _usesAlphaChannel
            End Get
            Set(Value As Boolean)
                _usesAlphaChannel = Value
                Invalidate()
            End Set
        End Property

        Private Sub MetroRadioButton_HandleCreated(sender As Object, e As EventArgs) Handles MyBase.HandleCreated
            ' Only a MetroForm host is tracked; on any other form _metroForm stays Nothing and the
            ' check dot uses the grey brush.
            If TypeOf (FindForm()) Is MetroForm Then
                _metroForm = FindForm()
                _metroForm.AddFormDragger(Me)
                AddHandler _metroForm.WindowActivityChanged, AddressOf Me.MetroRadioButton_WindowActivityChanged
            End If
        End Sub

        Private Sub MetroRadioButton_HandleDestroyed(sender As Object, e As EventArgs) Handles Me.HandleDestroyed
            ' Undoes both registrations made at handle creation, so the form stops calling into a
            ' control whose handle is gone.
            If _metroForm IsNot Nothing Then
                RemoveHandler _metroForm.WindowActivityChanged, AddressOf Me.MetroRadioButton_WindowActivityChanged
                _metroForm.RemoveFormDragger(Me)
            End If
            _metroForm = Nothing
        End Sub

        Private Sub MetroRadioButton_WindowActivityChanged(sender As Object, e As MetroForm.WindowActivityChangedEventArgs)
            Me.RecreateColors()
        End Sub
        Private Sub Subscription_PropertyChanged(e As MetroBackend.PropertyChangedEventArgs) Handles Subscription.PropertyChanged
            RecreateColors()
            Invalidate()
        End Sub
        Private Sub RecreateColors()
            ' Enabled: control text brush, accent fill only while the host form is active (grey
            ' otherwise), ControlDarkDark border. Disabled: grey text, AccentDisabled fill,
            ' ControlDark border.
            If Enabled Then
                activeTextBrush = ActiveTheme.Brushes.ControlText
                If _metroForm IsNot Nothing AndAlso _metroForm.IsActive = True Then
                    activeFillBrush = ActiveTheme.Brushes.Accent
                Else
                    activeFillBrush = ActiveTheme.Brushes.ControlGreyText
                End If
                activeBorderPen = ActiveTheme.Pens.ControlDarkDark
            Else
                activeTextBrush = ActiveTheme.Brushes.ControlGreyText
                activeFillBrush = ActiveTheme.Brushes.AccentDisabled
                activeBorderPen = ActiveTheme.Pens.ControlDark
            End If
            Invalidate()
        End Sub
    End Class
End Namespace
