Imports System.ComponentModel
Imports System.Xml.Serialization
Imports Newtonsoft.Json
Imports System.Runtime.Serialization

Namespace AppFramework.Settings

#Region " ListView Settings "

    ''' <summary>
    ''' Describes the settings of a ListView.
    ''' </summary>
    Public Class ListView

#Region " Members "

        ''' <summary>
        ''' The list
        ''' </summary>
        Dim _ListView As Windows.Forms.ListView

#End Region

#Region " Properties "

        ''' <summary>
        ''' Gets or sets the list view.
        ''' </summary>
        ''' <value>The list view.</value>
        <IgnoreDataMember()>
        <XmlIgnore()>
        <JsonIgnore()>
        Friend Property ListView As Windows.Forms.ListView
            Get
                ' The attributes above keep the live control out of data-contract, XML and
                ' Json.NET serialization. Friend limits access to this assembly.
                Return _ListView
            End Get
            Set(ByVal value As Windows.Forms.ListView)
                _ListView = value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' This is hidden from IntelliSense by default outside this project. Flags lets values be
        ''' combined with Or.
        ''' </summary>
        <EditorBrowsable(EditorBrowsableState.Advanced)>
        <Flags>
        Public Enum StoreFlags
            ''' <summary>
            ''' All is zero, the default value of StoreFlags, so an options argument left unset
            ''' means All.
            ''' </summary>
            All = 0
        End Enum

#Region " Constructor "

        ''' <summary>
        ''' Initializes a new instance of the <see cref="ListView"/> class.
        ''' </summary>
        ''' <param name="listView">The listView.</param>
        ''' <param name="storeOptions">The options.</param>
        Public Sub New(ByVal listView As Windows.Forms.ListView, ByVal storeOptions As StoreFlags)
        End Sub

        ''' <summary>
        ''' Initializes a new instance of the <see cref="ListView"/> class.
        ''' </summary>
        ''' <param name="form">The form.</param>
        Public Sub New(ByVal form As Windows.Forms.Form)
        End Sub

        ''' <summary>
        ''' Initializes a new instance of the <see cref="ListView"/> class.
        ''' </summary>
        Public Sub New()
        End Sub

#End Region

#Region " Methods "

        ''' <summary>
        ''' Callers that omit purgeDefaultMetrics get True.
        ''' </summary>
        Public Sub Update(ByVal listView As Windows.Forms.ListView, Optional ByVal purgeDefaultMetrics As Boolean = True)
        End Sub

        Public Sub Apply(ByVal listView As Windows.Forms.ListView, ByVal options As StoreFlags)
        End Sub

        Public Sub Apply(ByVal listView As Windows.Forms.ListView)
        End Sub

#End Region

    End Class

#End Region

End Namespace
