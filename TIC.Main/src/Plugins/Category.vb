Imports Newtonsoft.Json

Namespace Plugins

    ''' <summary>
    ''' A download target: a named folder shown in the categories list. Directory is kept as typed;
    ''' RealDirectory expands the %TICDRIVE% code. Categories sort by group, then by name.
    ''' </summary>
    <Serializable()>
    Public Class Category
        Implements IComparable(Of Category)

        Public Enum CategoryAction
            None = 0
            OpenCategoryFolder
            EditCategory
        End Enum

        Public Sub New()
        End Sub

        Public Sub New(name As String)
            Me.Name = name
        End Sub

        Public Property Name As String
        Public Property Group As String
        Public Property Icon As String
        Public Property Directory As String
        Public Property IsEnabled As Boolean = True
        Public Property IsDefault As Boolean

        <Xml.Serialization.XmlIgnore(), JsonIgnore()>
        Public ReadOnly Property RealDirectory As String
            Get
                If Directory Is Nothing Then Return Nothing
                Return Directory.Replace("%TICDRIVE%", Common.Locations.TicDrive)
            End Get
        End Property

        <Xml.Serialization.XmlIgnore(), JsonIgnore()>
        Public ReadOnly Property DirectoryExists As Boolean
            Get
                Return Not String.IsNullOrEmpty(RealDirectory) AndAlso Global.System.IO.Directory.Exists(RealDirectory)
            End Get
        End Property

        ''' <summary>
        ''' The list label: the name, followed by the number of files in the folder when the
        ''' settings show item counts.
        ''' </summary>
        Public Overrides Function ToString() As String
            If Common.Settings.Main IsNot Nothing AndAlso Common.Settings.Main.Categories.ShowItemCounts AndAlso DirectoryExists Then
                Return $"{Name} ({Global.System.IO.Directory.GetFiles(RealDirectory).Length})"
            End If
            Return Name
        End Function

        Public Function CompareTo(other As Category) As Integer Implements IComparable(Of Category).CompareTo
            If other Is Nothing Then Return 1
            Dim result = String.Compare(Group, other.Group, StringComparison.CurrentCultureIgnoreCase)
            If result = 0 Then result = String.Compare(Name, other.Name, StringComparison.CurrentCultureIgnoreCase)
            Return result
        End Function

    End Class

End Namespace
