Imports System.ComponentModel
Imports System.Windows.Forms

Imports Newtonsoft.Json
Imports VellaZa.Suite.Metro.Themes
Imports MetroBackend

Namespace Forms.Controls

    Public Class MetroPanel
        Inherits Panel
        ''' <summary>
        ''' Theme changes arrive through this subscription's PropertyChanged event, and the panel's
        ''' only response is a repaint.
        ''' </summary>
        Friend WithEvents Subscription As MetroBackend.Subscription
        ''' <summary>
        ''' Holds the hosting MetroForm from handle creation until handle destruction, and stays
        ''' Nothing when the panel is not on a MetroForm.
        ''' </summary>
        Protected Friend _metroForm As MetroForm

        Private _allowFormDrag As Boolean = True
        ''' <summary>
        ''' True only while this panel is registered with _metroForm as a form dragger.
        ''' </summary>
        Private _addedAsFormDragger As Boolean
        Private _isDragging As Boolean

        Sub New()
            MyBase.New
            InitializeComponent()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.SupportsTransparentBackColor Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)

            Subscription = New MetroBackend.Subscription(Me)
            ' Removed again in Dispose.
            MetroBackend.AddSubscription(Subscription)

        End Sub

        ''' <summary>
        ''' Hidden from the designer and from XML and JSON serialization because the value is found
        ''' at run time, not stored.
        ''' </summary>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Xml.Serialization.XmlIgnore, JsonIgnore()>
        Public ReadOnly Property MetroForm() As MetroForm
            Get
                Return _metroForm
            End Get
        End Property

        <Category("Behavior"), DefaultValue(True), Description("Gets or sets if the main form can be dragged around via the control."), Browsable(True)>
        Public Property AllowFormDrag() As Boolean
            Get
                Return _allowFormDrag
            End Get
            Set(ByVal value As Boolean)
                ' Only stores the flag. HandleCreated reads it, so a change counts from the next
                ' time a handle is created.
                _allowFormDrag = value
            End Set
        End Property

        <Category("Behavior"), Description("Determines whether the control is currently in the process of being dragged (moved) by the user."), Browsable(False), DefaultValue(False)>
        Public ReadOnly Property IsDragging() As Boolean
            Get
                Return _isDragging
            End Get
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            ' Always fills with the theme's AccentLightest and ignores BackColor. A theme change
            ' repaints it through the subscription.
            e.Graphics.Clear(MetroBackend.ActiveTheme.Colors.AccentLightest)
            MyBase.OnPaint(e)
        End Sub

        Private Sub MetroPanel_HandleCreated(sender As Object, e As EventArgs) Handles Me.HandleCreated
            ' Registration happens once, when the handle is created. Changing AllowFormDrag later
            ' neither adds nor removes the panel as a dragger.
            If TypeOf (FindForm()) Is MetroForm Then
                ' The TypeOf check just above makes this implicit conversion from Form to
                ' MetroForm succeed.
                _metroForm = FindForm()

                If _allowFormDrag Then
                    _metroForm.AddFormDragger(Me)
                    ' Records the registration so HandleDestroyed removes only a dragger that was
                    ' actually added.
                    _addedAsFormDragger = True
                End If
            End If
        End Sub

        Private Sub MetroPanel_HandleDestroyed(sender As Object, e As EventArgs) Handles Me.HandleDestroyed
            If _addedAsFormDragger AndAlso _metroForm IsNot Nothing Then
                _metroForm.RemoveFormDragger(Me)
            End If
            ' Clearing both fields lets a later re-creation of the handle register the panel
            ' afresh in HandleCreated.
            _addedAsFormDragger = False
            _metroForm = Nothing
        End Sub

        ''' <summary>
        ''' A bare Invalidate is enough because OnPaint reads the active theme colour on every
        ''' paint.
        ''' </summary>
        Private Sub Subscription_PropertyChanged(e As MetroBackend.PropertyChangedEventArgs) Handles Subscription.PropertyChanged
            Invalidate()
        End Sub
    End Class

End Namespace
