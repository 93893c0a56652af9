Imports Newtonsoft.Json

Namespace AppFramework.Settings

    ''' <summary>
    ''' The recorded window positions and sizes.
    ''' </summary>
    Public Class MetricsSettings

        ''' <summary>
        ''' A list written as null is left as it is on reading, so List is never Nothing after a load.
        ''' </summary>
        <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
        Public Property List As New ObjectModel.Collection(Of Metric)

    End Class

    ''' <summary>
    ''' A window's position and size, keyed by the form's Name (the shape of TIC's Types.Metric).
    ''' </summary>
    Public Class Metric

        Public Property Name As String = ""
        Public Property Location As Point
        Public Property Size As Size

        ''' <summary>
        ''' True while nothing has been recorded.
        ''' </summary>
        <JsonIgnore, Xml.Serialization.XmlIgnore>
        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return Size.IsEmpty
            End Get
        End Property

        ''' <summary>
        ''' Records the form's bounds while it is in the normal window state.
        ''' </summary>
        Public Sub Update(form As Form)
            If form.WindowState = FormWindowState.Normal Then
                Location = form.Location
                Size = form.Size
            End If
        End Sub

        ''' <summary>
        ''' Puts the form at the recorded bounds; nothing happens while nothing is recorded.
        ''' </summary>
        Public Sub Apply(form As Form)
            If IsEmpty OrElse form.WindowState <> FormWindowState.Normal Then Return
            form.StartPosition = FormStartPosition.Manual
            form.Location = Location
            form.Size = Size
        End Sub

    End Class

    ''' <summary>
    ''' The splitter positions part of the system settings.
    ''' </summary>
    Public Class SplitterContainerSettings
    End Class

End Namespace
