' Holds button-specific theme settings on top of the shared BaseControl settings and pushes them
' onto a live control: the image, its alignment, the flat style and the flat-appearance values.
' Callers set the properties, usually through a property grid, then call Apply. Apply runs the
' base copy first and only then, for ButtonBase targets, copies the button values. The attributes
' drive both the grid and XML serialization: XmlAttribute members become attributes, XmlIgnore
' members are skipped, and DefaultValue marks the value the serializer may omit.
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace AppFramework.Theming.BaseControls


    <Serializable>
    <XmlType("AppFramework.Theming.BaseControls.BaseButtonControl")>
    Public Class BaseButtonControl
        Inherits BaseControl

#Region " private variables "

        Private _image As Image
        ''' <summary>
        ''' Each initializer in this block matches its property's DefaultValue. XmlSerializer omits
        ''' values equal to DefaultValue, so a mismatch would make a default value come back as the
        ''' initializer after a round trip.
        ''' </summary>
        Private _imageAlign As ContentAlignment = ContentAlignment.MiddleCenter

        Private _flatStyle As FlatStyle = FlatStyle.Standard
        Private _flatAppearanceBorderColor As Color = Color.Empty
        ''' <summary>
        ''' Starts at 1, the same value the setter falls back to for negative input.
        ''' </summary>
        Private _flatAppearanceBorderSize As Integer = 1
        Private _flatAppearanceCheckedBackColor As Color = Color.Empty
        Private _FlatAppearanceMouseDownBackColor As Color = Color.Empty
        Private _flatAppearanceMouseOverBackColor As Color = Color.Empty

#End Region

#Region " constructors "

        Public Sub New(ByVal type As Type, ByVal image As Image)
            MyBase.New(type, image)
        End Sub

        Public Sub New(ByVal type As Type)
            MyBase.New(type)
        End Sub

        ''' <summary>
        ''' Leaves BaseType Nothing, so BaseType must be set before CreateEditorInstance is called
        ''' on such an instance.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

#End Region

#Region " properties "

        ''' <summary>
        ''' XmlSerializer skips this property, so the image is not part of the XML output.
        ''' </summary>
        <Category("Appearance (BaseButton)")>
        <DefaultValue(GetType(Image), Nothing)>
        <Description("")>
        <Browsable(True)>
        <XmlIgnore>
        Public Property Image() As Image
            Get
                Return _image
            End Get
            Set(value As Image)
                _image = value
            End Set
        End Property

        <Category("Appearance (BaseButton)")>
        <DefaultValue(GetType(ContentAlignment), "MiddleCenter")>
        <DisplayName("Image Align")>
        <Description("")>
        <Browsable(True)>
        <XmlAttribute>
        Public Property ImageAlign() As ContentAlignment
            Get
                Return _imageAlign
            End Get
            Set(value As ContentAlignment)
                _imageAlign = value
            End Set
        End Property

        <Category("Appearance (BaseButton)")>
        <DefaultValue(GetType(FlatStyle), "Standard")>
        <Description("")>
        <Browsable(True)>
        <XmlAttribute>
        Public Property FlatStyle() As FlatStyle
            Get
                Return _flatStyle
            End Get
            Set(value As FlatStyle)
                _flatStyle = value
            End Set
        End Property

        ''' <summary>
        ''' All four flat-appearance colors are XmlIgnore, so only FlatStyle and border size of this
        ''' group are written, as attributes.
        ''' </summary>
        <Category("Appearance (BaseButton)")>
        <DefaultValue(GetType(Color), "Empty")>
        <DisplayName("FlatStyle, Border Color")>
        <Description("")>
        <Browsable(True)>
        <XmlIgnore>
        Public Property FlatAppearanceBorderColor() As Color
            Get
                Return _flatAppearanceBorderColor
            End Get
            Set(value As Color)
                _flatAppearanceBorderColor = value
            End Set
        End Property

        <Category("Appearance (BaseButton)")>
        <DefaultValue(1)>
        <DisplayName("FlatStyle, Border Size")>
        <Description("")>
        <Browsable(True)>
        <XmlAttribute>
        Public Property FlatAppearanceBorderSize() As Integer
            Get
                Return _flatAppearanceBorderSize
            End Get
            Set(value As Integer)
                _flatAppearanceBorderSize = value

                ' Negative sizes fall back to 1 rather than 0: setting -3 stores 1, while 0 is
                ' kept. This keeps Apply from handing a negative value to
                ' FlatAppearance.BorderSize, which rejects negatives.
                If _flatAppearanceBorderSize < 0 Then
                    _flatAppearanceBorderSize = 1
                End If
            End Set
        End Property

        <Category("Appearance (BaseButton)")>
        <DefaultValue(GetType(Color), "Empty")>
        <DisplayName("FlatStyle, Checked Back Color")>
        <Description("")>
        <Browsable(True)>
        <XmlIgnore>
        Public Property FlatAppearanceCheckedBackColor() As Color
            Get
                Return _flatAppearanceCheckedBackColor
            End Get
            Set(value As Color)
                _flatAppearanceCheckedBackColor = value
            End Set
        End Property

        <Category("Appearance (BaseButton)")>
        <DefaultValue(GetType(Color), "Empty")>
        <DisplayName("FlatStyle, Mouse Down Back Color")>
        <Description("")>
        <Browsable(True)>
        <XmlIgnore>
        Public Property FlatAppearanceMouseDownBackColor() As Color
            Get
                Return _FlatAppearanceMouseDownBackColor
            End Get
            Set(value As Color)
                _FlatAppearanceMouseDownBackColor = value
            End Set
        End Property

        <Category("Appearance (BaseButton)")>
        <DefaultValue(GetType(Color), "Empty")>
        <DisplayName("FlatStyle, Mouse Over Back Color")>
        <Description("")>
        <Browsable(True)>
        <XmlIgnore>
        Public Property FlatAppearanceMouseOverBackColor() As Color
            Get
                Return _flatAppearanceMouseOverBackColor
            End Get
            Set(value As Color)
                _flatAppearanceMouseOverBackColor = value
            End Set
        End Property

#End Region

#Region " methods "

        ''' <summary>
        ''' Order matters: MyBase.Apply sets the colors and background first, then the button values
        ''' are laid over them. Each value is compared before assignment, so the control is only
        ''' written where it differs.
        ''' </summary>
        Public Overrides Sub Apply(control As Object)
            MyBase.Apply(control)

            ' Any other object, including a plain Control or Nothing, receives only what the base
            ' call applied; ButtonBase covers Button, CheckBox and RadioButton.
            If TypeOf control Is ButtonBase Then

                Dim editorControl As ButtonBase = DirectCast(control, ButtonBase)

                ' Compared by reference, so a different Image object with the same pixels is still
                ' assigned, and Nothing clears the control's image.
                If _image IsNot editorControl.Image Then
                    editorControl.Image = _image
                End If

                If _imageAlign <> editorControl.ImageAlign Then
                    editorControl.ImageAlign = _imageAlign
                End If

                If _flatStyle <> editorControl.FlatStyle Then
                    editorControl.FlatStyle = _flatStyle
                End If

                ' Color's <> also compares whether a color is named, so Color.Red and
                ' FromArgb(255, 0, 0) count as different and trigger an assignment. The control
                ' only draws these four values when FlatStyle is Flat, but they are copied for any
                ' style.
                If _flatAppearanceBorderColor <> editorControl.FlatAppearance.BorderColor Then
                    editorControl.FlatAppearance.BorderColor = _flatAppearanceBorderColor
                End If

                If _flatAppearanceBorderSize <> editorControl.FlatAppearance.BorderSize Then
                    editorControl.FlatAppearance.BorderSize = _flatAppearanceBorderSize
                End If

                If _flatAppearanceCheckedBackColor <> editorControl.FlatAppearance.CheckedBackColor Then
                    editorControl.FlatAppearance.CheckedBackColor = _flatAppearanceCheckedBackColor
                End If

                If _FlatAppearanceMouseDownBackColor <> editorControl.FlatAppearance.MouseDownBackColor Then
                    editorControl.FlatAppearance.MouseDownBackColor = _FlatAppearanceMouseDownBackColor
                End If

                If _flatAppearanceMouseOverBackColor <> editorControl.FlatAppearance.MouseOverBackColor Then
                    editorControl.FlatAppearance.MouseOverBackColor = _flatAppearanceMouseOverBackColor
                End If

            End If

        End Sub

#End Region

    End Class

End Namespace
