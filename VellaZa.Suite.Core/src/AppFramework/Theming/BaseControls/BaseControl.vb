' Serves as the root theme description for one control type: it stores the type it targets, the
' shared appearance values and a lazily built preview control. A property-grid editor edits an
' instance, and CreateEditorInstance builds or reuses the preview. Apply copies the stored colors
' and background onto that preview or onto any other control. Subclasses override Apply, call this
' version first, then add their own values. The attributes split the members into those shown in
' the grid and those written as XML attributes, and keep the preview out of XML, data-contract and
' Json output.
Imports System.ComponentModel
Imports Newtonsoft.Json
Imports System.Runtime.Serialization
Imports System.Xml.Serialization

Namespace AppFramework.Theming.BaseControls

    <Serializable>
    <XmlType("AppFramework.Theming.BaseControls.BaseControl")>
    Public Class BaseControl

#Region " private variables "

        ''' <summary>
        ''' Control type that CreateEditorInstance instantiates; stays Nothing when the
        ''' parameterless constructor is used.
        ''' </summary>
        Private _baseType As Type

        ''' <summary>
        ''' Writable by subclasses and the same assembly, while the public BaseImage property is
        ''' read-only.
        ''' </summary>
        Protected Friend _baseImage As Image

        ''' <summary>
        ''' Only the three-argument constructor replaces this, so the other constructors keep
        ''' "Common".
        ''' </summary>
        Private _baseCategory As String = "Common"

        ''' <summary>
        ''' Cached preview built by CreateEditorInstance; once set, every later call reuses it.
        ''' </summary>
        Protected Friend _editorControlInstance As Control

        Private _name As String = ""
        ''' <summary>
        ''' Read-only to outside callers; subclass constructors set it, as Separator sets Custom.
        ''' </summary>
        Protected Friend _origin As Origins = Origins.None

        Private _group As String = "Global"
        Private _enabled As Boolean = True

        Private _BackColor As Color = SystemColors.Control
        Private _foreColor As Color = SystemColors.ControlText
        Private _backgroundImage As Image
        ''' <summary>
        ''' Has no initializer, so it starts at ImageLayout.None, the enum's zero value, which
        ''' matches its DefaultValue of "None".
        ''' </summary>
        Private _backgroundImageLayout As ImageLayout
        Private _supportsTransparency As Boolean = True

        ''' <summary>
        ''' The font is kept as a family-name string plus a size and a style. Apply in this class
        ''' uses none of the three, nor Enabled or SupportsTransparency.
        ''' </summary>
        Private _font As String = ""
        Private _fontSize As Single = 8
        Private _fontStyle As FontStyle = FontStyle.Regular

#End Region

#Region " constructors "

        ''' <summary>
        ''' The constructors store their arguments without checks, so a Nothing type or image is
        ''' accepted.
        ''' </summary>
        Public Sub New(ByVal type As Type, ByVal image As Image, ByVal category As String)
            _baseType = type
            _baseImage = image
            _baseCategory = category
        End Sub


        Public Sub New(ByVal type As Type, ByVal image As Image)
            _baseType = type
            _baseImage = image
        End Sub

        Public Sub New(ByVal type As Type)
            _baseType = type
        End Sub

        ''' <summary>
        ''' Assigning None repeats the field's initial value, and BaseType and the image stay
        ''' Nothing.
        ''' </summary>
        Public Sub New()
            _origin = Origins.None
        End Sub

#End Region

#Region " properties "

        <Category("(Design)")>
        <DefaultValue(GetType(Type), Nothing)>
        <Description("")>
        <Browsable(False)>
        Public Property BaseType() As Type
            Get
                Return _baseType
            End Get
            Set(value As Type)
                _baseType = value
            End Set
        End Property

        <Category("(Design)")>
        <DefaultValue(GetType(Image), Nothing)>
        <Description("")>
        <Browsable(False)>
        Public ReadOnly Property BaseImage() As Image
            Get
                Return _baseImage
            End Get
        End Property

        <Category("(Design)")>
        <DefaultValue("Common")>
        <Description("")>
        <Browsable(False)>
        Public ReadOnly Property BaseCategory() As String
            Get
                Return _baseCategory
            End Get
        End Property

        <Category("(Design)")>
        <DefaultValue("")>
        <DisplayName("Dummy Control")>
        <Description("Emulate a fully populated control. These settings are not persisted with the theme.")>
        <Browsable(True)>
        <XmlIgnore>
        <IgnoreDataMember>
        <JsonIgnore>
        Public ReadOnly Property EditorControlInstance As Control
            Get
                Return _editorControlInstance
            End Get
        End Property

        <Category("(Design)")>
        <DefaultValue("")>
        <ParenthesizePropertyName(True)>
        <Description("")>
        <Browsable(True)>
        <XmlAttribute>
        Public Property Name() As String
            Get
                Return _name
            End Get
            Set(value As String)
                _name = value
            End Set
        End Property

        <Category("(Design)")>
        <DefaultValue(GetType(Origins), "None")>
        <Description("")>
        <Browsable(False)>
        <XmlAttribute>
        Public ReadOnly Property Origin() As Origins
            Get
                Return _origin
            End Get
        End Property

        <Category("(Design)")>
        <DefaultValue("Global")>
        <Description("")>
        <Browsable(True)>
        <XmlAttribute>
        Public Property Group() As String
            Get
                Return _group
            End Get
            Set(value As String)
                _group = value
            End Set
        End Property

        <Category("(Design)")>
        <DefaultValue(True)>
        <Description("")>
        <Browsable(True)>
        <XmlAttribute>
        Public Property Enabled() As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
            End Set
        End Property

        <Category("Appearance (Base)")>
        <DefaultValue(GetType(Color), "Control")>
        <DisplayName("Color, Background")>
        <Description("")>
        <Browsable(True)>
        <XmlIgnore>
        Public Property BackColor() As Color
            Get
                Return _BackColor
            End Get
            Set(value As Color)
                _BackColor = value
            End Set
        End Property

        <Category("Appearance (Base)")>
        <DefaultValue(GetType(Color), "ControlText")>
        <DisplayName("Color, Foreground")>
        <Description("")>
        <Browsable(True)>
        <XmlIgnore>
        Public Property ForeColor() As Color
            Get
                Return _foreColor
            End Get
            Set(value As Color)
                _foreColor = value
            End Set
        End Property

        <Category("Appearance (Base)")>
        <DefaultValue(GetType(Image), Nothing)>
        <DisplayName("Background Image")>
        <Description("")>
        <Browsable(True)>
        <XmlIgnore>
        Public Property BackgroundImage() As Image
            Get
                Return _backgroundImage
            End Get
            Set(value As Image)
                _backgroundImage = value
            End Set
        End Property

        ''' <summary>
        ''' This is the only appearance property written as a child element.
        ''' </summary>
        <Category("Appearance (Base)")>
        <DefaultValue(GetType(ImageLayout), "None")>
        <DisplayName("Background Image Layout")>
        <Description("")>
        <Browsable(True)>
        Public Property BackgroundImageLayout() As ImageLayout
            Get
                Return _backgroundImageLayout
            End Get
            Set(value As ImageLayout)
                _backgroundImageLayout = value
            End Set
        End Property

        <Category("")>
        <DefaultValue(True)>
        <DisplayName("Supports Transparency")>
        <Description("")>
        <Browsable(False)>
        <XmlAttribute>
        Public Property SupportsTransparency() As Boolean
            Get
                Return _supportsTransparency
            End Get
            Set(value As Boolean)
                _supportsTransparency = value
            End Set
        End Property

        <Category("Appearance (Base)")>
        <DefaultValue("")>
        <Description("")>
        <Browsable(True)>
        <XmlAttribute>
        Public Property Font() As String
            Get
                Return _font
            End Get
            Set(value As String)
                _font = value
            End Set
        End Property

        <Category("Appearance (Base)")>
        <DefaultValue(8.0F)>
        <DisplayName("Font Size")>
        <Description("")>
        <Browsable(True)>
        <XmlAttribute>
        Public Property FontSize() As Single
            Get
                Return _fontSize
            End Get
            Set(value As Single)
                _fontSize = value
            End Set
        End Property

        <Category("Appearance (Base)")>
        <DefaultValue(GetType(FontStyle), "Regular")>
        <DisplayName("Font Style")>
        <Description("")>
        <Browsable(True)>
        <XmlAttribute>
        Public Property FontStyle() As FontStyle
            Get
                Return _fontStyle
            End Get
            Set(value As FontStyle)
                _fontStyle = value
            End Set
        End Property

#End Region

#Region " methods "

        ''' <summary>
        ''' Builds the preview once and caches it in _editorControlInstance, so later calls return
        ''' the cached control and ignore editorSize. BaseType must be a Control type with a public
        ''' parameterless constructor; otherwise Activator.CreateInstance throws or the assignment
        ''' fails.
        ''' </summary>
        Public Overridable Function CreateEditorInstance(ByVal editorSize As Size) As Control

            If _editorControlInstance IsNot Nothing Then
                Return _editorControlInstance
            End If

            _editorControlInstance = Activator.CreateInstance(BaseType)
            ' For example, a BaseType of System.Windows.Forms.Button gives the text "Button
            ' Preview".
            _editorControlInstance.Text = BaseType.Name + " Preview"
            ' The width becomes half the editor width by integer division, so 401 gives 200; the
            ' height stays at the control's own default.
            _editorControlInstance.Size = New Size(editorSize.Width \ 2, _editorControlInstance.Size.Height)

            Return _editorControlInstance
        End Function
        ''' <summary>
        ''' Copies only the two colors and the background image and layout, and silently skips
        ''' Nothing or a non-Control object. Each value is compared first, so the control is only
        ''' written where it differs.
        ''' </summary>
        Public Overridable Sub Apply(control As Object)

            If TypeOf control Is Control Then

                Dim editorControl As Control = DirectCast(control, Control)

                ' Color's <> also checks named state, so SystemColors.Control and a color with the
                ' same ARGB value still count as different and get reassigned.
                If editorControl.BackColor <> BackColor Then
                    editorControl.BackColor = BackColor
                End If

                If editorControl.ForeColor <> ForeColor Then
                    editorControl.ForeColor = ForeColor
                End If

                ' Reference comparison: a separate but identical Image object is still assigned.
                If editorControl.BackgroundImage IsNot BackgroundImage Then
                    editorControl.BackgroundImage = BackgroundImage
                End If

                If editorControl.BackgroundImageLayout <> BackgroundImageLayout Then
                    editorControl.BackgroundImageLayout = BackgroundImageLayout
                End If
            End If
        End Sub

#End Region

        ''' <summary>
        ''' Marked Advanced so IntelliSense may hide it by default. _origin starts at None, and
        ''' Separator's constructor sets Custom.
        ''' </summary>
        <EditorBrowsable(EditorBrowsableState.Advanced)>
        Public Enum Origins
            None
            WinForms
            Custom
        End Enum
    End Class

End Namespace
