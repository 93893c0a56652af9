' Holds the app's start-up options: one flag, EnablePGO, which defaults to True and is kept in a
' field, plus a back-reference to the owning App set by the constructor. The flag carries ignore
' attributes for XML, JSON and data-contract serialization, and the class takes JSON members only
' on opt-in, so none of those serializers write it.
Imports VellaZa.Suite.Core.AppFramework
Imports Newtonsoft

Namespace AppFramework.Settings
    ''' <summary>
    ''' Represents the application's start settings.
    ''' </summary>
    <ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)>
    <Json.JsonObject(Json.MemberSerialization.OptIn)>
    Public Class StartupSettings

        ''' <summary>
        ''' Kept out of every serializer so the App link is never written.
        ''' </summary>
        <Xml.Serialization.XmlIgnore>
        <Json.JsonIgnore>
        <Runtime.Serialization.IgnoreDataMember>
        Friend _parent As App

        Private _enablePGO As Boolean = True

        Public Sub New(ByVal app As App)
            _parent = app
        End Sub

        ''' <summary>
        ''' Gets the parent of this StartupSettings object.
        ''' </summary>
        <Xml.Serialization.XmlIgnore>
        <Json.JsonIgnore>
        <Runtime.Serialization.IgnoreDataMember>
        Protected Friend ReadOnly Property Parent As App
            Get
                Return _parent
            End Get
        End Property

        <ComponentModel.Category("")>
        <ComponentModel.DefaultValue(True)>
        <ComponentModel.Description("")>
        <ComponentModel.Browsable(True)>
        <Xml.Serialization.XmlIgnore>
        <Json.JsonIgnore>
        <Runtime.Serialization.IgnoreDataMember>
        Public Property EnablePGO As Boolean
            Get
                Return _enablePGO
            End Get
            Set(value As Boolean)
                _enablePGO = value
            End Set
        End Property

    End Class
End Namespace
