Imports System.Windows.Forms
Imports VellaZa.Suite.Controls
Imports VellaZa.Suite.Controls.ExtensionMethods
Imports VellaZa.Suite.Controls.ExtensionMethodsStringEmpty
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Namespace AppFramework.Settings
    Public Class PropertyCollection
        ''' <summary>
        ''' Private, but opted into JSON by JsonProperty. Values are Object, so after loading
        ''' through Newtonsoft.Json integers come back as Int64 and lists as JArray, not the types
        ''' that were added. Keys use the default comparer, so they are case-sensitive.
        ''' </summary>
        <JsonProperty> Private _list As New Dictionary(Of String, Object)

        ''' <summary>
        ''' Adds a settings for the specified control
        ''' </summary>
        ''' <param name="ctrl">The contol the value pertains to.</param>
        ''' <param name="property">The name of the property where to be added.</param>
        ''' <param name="value">The value of this setting.</param>
        ''' <remarks>Internally adds this property to a dictionary with a unique property name. 
        ''' The uniquie property name is defined by the controls full path.</remarks>
        Public Sub Add(ctrl As Control, [property] As String, value As Integer)
            ' The key is the control's full path plus "." plus the property, the same key that
            ' Item(ctrl, property) builds.
            If ctrl.Name.IsEmpty = True Then Throw New ArgumentException("The specified control must have a non-empty Name property.", NameOf(ctrl))
            If [property].IsEmpty = True Then Throw New ArgumentNullException(NameOf([property]), $"The {NameOf([property])} parameter must contain the name of the property that is being saved.")

            AddItem(ctrl.GetFullPath & "." & [property], value)
        End Sub

        ''' <summary>
        ''' Raw keys are stored without checks, and adding an existing key replaces its value.
        ''' </summary>
        Public Sub Add(key As String, value As List(Of String))
            AddItem(key, value)
        End Sub

        Public Sub Add(key As String, value As Integer)
            AddItem(key, value)
        End Sub

        Public Sub Add(key As String, value As String)
            AddItem(key, value)
        End Sub

        Public Sub Add(key As String, value As Boolean)
            AddItem(key, value)
        End Sub

        Public Sub Add(key As String, value As Date)
            AddItem(key, value)
        End Sub

        Public Sub Remove(key As String)
            'make sure the specified key exists
            If _list.ContainsKey(key) Then
                'if so then remove it from the collection
                _list.Remove(key)
            End If
        End Sub

        ''' <summary>
        ''' An absent or unnamed control returns defaultValue instead of throwing as Add does.
        ''' </summary>
        Public Function Item(Of T)(ctrl As Control, [property] As String, Optional defaultValue As T = Nothing) As T
            'make sure the specified control is valid
            If ctrl Is Nothing OrElse ctrl.Name.IsEmpty = True Then
                'if not then just return the default value
                Return defaultValue
            End If

            If [property].IsEmpty = True Then Throw New ArgumentNullException(NameOf([property]), $"The {NameOf([property])} parameter must contain the name of the property that settings are being obtained from.")

            'generate the item
            Dim key As String = ctrl.GetFullPath & "." & [property]

            'make sure that the specified property exists
            If _list.ContainsKey(key) Then
                Return _list.Item(key)
            Else
                Return defaultValue
            End If
        End Function

        ''' <summary>
        ''' A missing key returns Nothing, which is the default of T: 0 for Integer, False for
        ''' Boolean.
        ''' </summary>
        Public Function Item(Of T)(key As String) As T
            If _list.ContainsKey(key) Then
                Dim value As Object = _list.Item(key)
                If TypeOf value Is JToken Then Return DirectCast(value, JToken).ToObject(Of T)()
                Return CType(value, T)
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Returns the live dictionary, not a copy, so changes made through it change this
        ''' collection.
        ''' </summary>
        Friend Function GetList() As Dictionary(Of String, Object)
            Return _list
        End Function

        Public Function Count() As Integer
            If _list Is Nothing Then Return 0
            Return _list.Count
        End Function

        ''' <summary>
        ''' Inserts or overwrites, so the last value added for a key wins.
        ''' </summary>
        Private Sub AddItem(key As String, value As Object)
            If _list.ContainsKey(key) = False Then
                _list.Add(key, value)
            Else
                _list.Item(key) = value
            End If
        End Sub
    End Class
End Namespace
