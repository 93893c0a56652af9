' Keeps a list of backup or restore locations, each either a folder path or a file, with its
' group, image, display name, description, item strings and a checked flag, plus a reference to
' the owning App. ContainsName scans every location's items case-insensitively and returns the
' first location that holds the given name. The class is marked for opt-in Json.NET serialization,
' and both the locations list and the parent are flagged to be ignored by the XML, JSON and
' data-contract serializers. LocationPath and LocationFile add nothing to LocationBase except a
' ToString that shows the name.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Drawing
Imports VellaZa.Suite.Controls
Imports VellaZa.Suite.Controls.ExtensionMethods
Imports Newtonsoft.Json
Imports System.Runtime.Serialization
Imports System.Xml.Serialization
Namespace AppFramework.Settings
    <EditorBrowsable(EditorBrowsableState.Advanced)>
    <JsonObject(MemberSerialization.OptIn)>
    Public Class BackupRestoreSettings

        ''' <summary>
        ''' The back-reference to the owning App is set by the constructor and kept out of every
        ''' serializer's output.
        ''' </summary>
        <XmlIgnore, JsonIgnore, IgnoreDataMember>
        Friend _parent As App

        Private _locations As Collection(Of LocationBase)

        #Region "Constructor"

        Sub New(app As App)

            'Default value
            _parent = app
            ' The list starts empty rather than Nothing, so ContainsName can loop over it straight
            ' away.
            _locations = New Collection(Of LocationBase)()
        End Sub

        #End Region

        <XmlIgnore, JsonIgnore, IgnoreDataMember>
        Protected Friend ReadOnly Property Parent As App
            Get
                Return _parent
            End Get
        End Property

        #Region "Locations"

        ''' <summary>
        ''' The setter stores the caller's collection reference without copying it, so later changes
        ''' the caller makes to that collection are seen here.
        ''' </summary>
        <Category(""),
         DefaultValue(""),
         Description(""),
         Browsable(True),
         XmlIgnore, IgnoreDataMember, JsonIgnore>
        Public Property Locations() As Collection(Of LocationBase)
            Get
                Return _locations
            End Get
            Set(value As Collection(Of LocationBase))
                _locations = value
            End Set
        End Property

        #End Region


        ''' <summary>
        ''' Comparison is  case-insensitive.
        ''' </summary>
        Public Function ContainsName(name As String) As LocationBase
            ' The search name is lowered once and each item is lowered as it is compared, using
            ' the invariant culture so the match does not depend on the user's locale; for example
            ' "Settings" matches an item "SETTINGS".
            name = name.ToLowerInvariant
            ' Locations and items are walked in collection order, so if two locations list the
            ' same item, only the earlier location is ever returned.
            For Each location In _locations
                For Each item In location.Items
                    If item.ToLowerInvariant = name Then
                        Return location
                    End If
                Next
            Next
            ' When no item matches, the result is Nothing rather than a Boolean, despite the
            ' Contains prefix.
            Return Nothing
        End Function

        ''' <summary>
        ''' The fields below are Protected so that the derived classes' ToString can read _name
        ''' directly.
        ''' </summary>
        <EditorBrowsable(EditorBrowsableState.Advanced)>
        Public MustInherit Class LocationBase

            Private _image As Image
            ''' <summary>
            ''' The empty-string and True initial values match the DefaultValue attributes on the
            ''' matching properties.
            ''' </summary>
            Protected _name As String = ""
            Protected _description As String = ""
            Private _items As Collection(Of String)
            Protected _group As String = ""
            Protected _isChecked As Boolean = True

            #Region "Properties"

            <Category(""),
            DefaultValue(GetType(Image), Nothing),
            Description(""),
            Browsable(True)>
            Public Property Image As Image
                Get
                    Return _image
                End Get
                Set(value As Image)
                    _image = value
                End Set
            End Property

            <Category(""),
             DefaultValue(""),
             Description(""),
             Browsable(True),
             XmlAttribute>
            Public Property Name As String
                Get
                    Return _name
                End Get
                Set(value As String)
                    _name = value
                End Set
            End Property

            <Category(""),
             DefaultValue(""),
             Description(""),
             Browsable(True),
             XmlAttribute>
            Public Property Description As String
                Get
                    Return _description
                End Get
                Set(value As String)
                    _description = value
                End Set
            End Property

            <Category(""),
             DefaultValue(GetType(Collection(Of String)), Nothing),
             Description(""),
             Browsable(True),
             XmlAttribute>
            Public Property Items As Collection(Of String)
                Get
                    Return _items
                End Get
                Set(value As Collection(Of String))
                    _items = value
                End Set
            End Property

            <Category(""),
             DefaultValue(""),
             Description(""),
             Browsable(True),
             XmlAttribute>
            Public Property Group As String
                Get
                    Return _group
                End Get
                Set(value As String)
                    _group = value
                End Set
            End Property

            <Category(""),
             DefaultValue(True),
             Description(""),
             Browsable(True),
             XmlAttribute>
            Public Property IsChecked As Boolean
                Get
                    Return _isChecked
                End Get
                Set(value As Boolean)
                    _isChecked = value
                End Set
            End Property

            #End Region

            #Region "Constructors"

            ''' <summary>
            ''' Properties are assigned through their setters, and the ParamArray is copied into a
            ''' new collection. Later changes to the caller's array do not reach Items. For example,
            ''' passing "a", "b" gives Items {"a", "b"}, and passing no items gives an empty
            ''' collection.
            ''' </summary>
            Public Sub New(group As String, image As Image, name As String, description As String, ParamArray items As String())

                Me.Group = group
                Me.Image = image
                Me.Name = name
                Me.Description = description

                _items = New Collection(Of String)
                For Each item In items
                    _items.Add(item)
                Next

            End Sub

            ''' <summary>
            ''' This constructor leaves Image and Items as Nothing, so Items has to be assigned
            ''' before ContainsName looks through this location.
            ''' </summary>
            Public Sub New()

            End Sub

            #End Region

        End Class

        <EditorBrowsable(EditorBrowsableState.Advanced)>
        Public Class LocationPath
            Inherits LocationBase

            #Region "Constructor"

            Sub New(group As String, image As Image, name As String, description As String, ParamArray items As String())

                MyBase.New(group, image, name, description, items)

            End Sub

            Sub New()

            End Sub

            #End Region

            #Region "Methods"

            ''' <summary>
            ''' Returns the name when it is non-empty. Otherwise it falls back to Object.ToString,
            ''' which gives the type name. The Nothing check covers a name set to Nothing through
            ''' the Name setter.
            ''' </summary>
            Public Overrides Function ToString() As String
                If _name IsNot Nothing AndAlso _name.Length > 0 Then
                    Return _name
                Else
                    Return MyBase.ToString
                End If
            End Function

            #End Region

        End Class

        <EditorBrowsable(EditorBrowsableState.Advanced)>
        Public Class LocationFile
            Inherits LocationBase

            #Region "Constructor"

            Sub New(group As String, image As Image, name As String, description As String, ParamArray items As String())

                MyBase.New(group, image, name, description, items)

            End Sub

            Sub New()

            End Sub

            #End Region

            #Region "Methods"

            ''' <summary>
            ''' Works the same way as LocationPath.ToString; the two subclasses differ only in their
            ''' type.
            ''' </summary>
            Public Overrides Function ToString() As String
                If _name IsNot Nothing AndAlso _name.Length > 0 Then
                    Return _name
                Else
                    Return MyBase.ToString
                End If
            End Function

            #End Region

        End Class

    End Class
End Namespace
