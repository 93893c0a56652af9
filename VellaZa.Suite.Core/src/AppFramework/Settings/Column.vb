' Remembers a ListView column's width and text alignment only when they differ from the values the
' column header had when this Column was created. The remembered values are keyed by the
' ListView's full path plus the header's Name, or its Tag when Name is empty. Update compares the
' header with that starting baseline and stores either the new value or Nothing. Apply writes the
' stored values back onto a header. StoreOptions decides which of width and alignment either
' method touches.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Windows.Forms
Imports System.Xml.Serialization
Imports VellaZa.Suite.Controls
Imports VellaZa.Suite.Controls.ExtensionMethods
Imports VellaZa.Suite.Controls.ExtensionMethodsStringEmpty
Imports Newtonsoft.Json

Namespace AppFramework.Settings
    Public Class Column

        <XmlIgnore, JsonIgnore, IgnoreDataMember, EditorBrowsable(EditorBrowsableState.Advanced)>
        Public Property StoreOptions As StoreFlags = StoreFlags.All

        ''' <summary>
        ''' The width and alignment captured here are the baseline that Update compares against. The
        ''' parameterless constructor leaves the baseline at width 0 and Left alignment.
        ''' </summary>
        Public Sub New(columnHeader As ColumnHeader, storeOptions As StoreFlags)
            'ensure the column header is not null
            If columnHeader Is Nothing Then Throw New ArgumentNullException("columnHeader", $"The {NameOf(columnHeader)} parameter is null (Nothing in Visual Basic).")

            'apply any options
            Me.StoreOptions = storeOptions

            'otherwise store the default info
            startingWidth = columnHeader.Width
            startingTextAlign = columnHeader.TextAlign

            'set the full name
            _name = columnHeader.ListView.GetFullPath & "." & If(columnHeader.Name.IsNotEmpty, columnHeader.Name, CStr(columnHeader.Tag))
        End Sub

        ''' <summary>
        ''' All equals Metrics Or Text (1 + 2 = 3), so HasFlag(Metrics) is true for both 1 and 3.
        ''' </summary>
        <Flags, EditorBrowsable(EditorBrowsableState.Advanced), XmlType("Controls.AppFramework.Settings.Column.StoreFlags")>
        Public Enum StoreFlags
            Metrics = 1
            Text = 2
            All = 3
        End Enum

        Public Sub New()

        End Sub

        Private startingWidth As Integer
        Private startingTextAlign As HorizontalAlignment = HorizontalAlignment.Left
        <Category(""), Description(""), Browsable(True), DefaultValue(""), JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property Name As String = ""
        ''' <summary>
        ''' Width and TextAlign are nullable so that an unchanged value can be left as Nothing and
        ''' left out of saved settings.
        ''' </summary>
        <Category(""), Description(""), Browsable(True), JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property Width As Integer?
        <Category(""), Description(""), Browsable(True), JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property TextAlign As HorizontalAlignment?

        Public Sub Update(columnHeader As ColumnHeader, Optional purgeDefaultMetrics As Boolean = True)
            'update the metrics
            If StoreOptions.HasFlag(StoreFlags.Metrics) Then
                ' For example, with a starting width of 100: a header at 150 stores 150, and a
                ' header dragged back to 100 stores Nothing again.
                If startingWidth <> columnHeader.Width Then Me.Width = columnHeader.Width Else Me.Width = Nothing
            End If

            'update the text alignment
            If StoreOptions.HasFlag(StoreFlags.Text) Then
                If startingTextAlign <> columnHeader.TextAlign Then Me.TextAlign = columnHeader.TextAlign Else Me.TextAlign = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Apply overwrites StoreOptions, so a later Update uses the same flags.
        ''' </summary>
        Public Sub Apply(columnHeader As ColumnHeader, options As StoreFlags)
            'apply any options
            Me.StoreOptions = options

            'apply the metrics
            If StoreOptions.HasFlag(StoreFlags.Metrics) Then
                ' Only a stored value is written, and it is skipped when it already equals the
                ' header's current value.
                If Me.Width.HasValue AndAlso Me.Width <> columnHeader.Width Then columnHeader.Width = Me.Width.Value
            End If

            'apply the text alignment
            If StoreOptions.HasFlag(StoreFlags.Text) Then
                If Me.TextAlign.HasValue AndAlso Me.TextAlign <> columnHeader.TextAlign Then columnHeader.TextAlign = Me.TextAlign.Value
            End If
        End Sub

        Public Sub Apply(columnHeader As ColumnHeader)
            ' Reuses the options from the constructor or from the last Apply call.
            Apply(columnHeader, StoreOptions)
        End Sub
    End Class
End Namespace
