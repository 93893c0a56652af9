' Shows an About dialog whose contents come from an AppProxyAbout passed to the constructor and
' read once, in the Load handler. Load copies the title, blurb, disclaimer, version, release date
' and logo onto the form's controls, then PopulateLinks fills six fixed link labels from the
' proxy's Links list through SetLink. Each shown label keeps its URL in Tag, and a click opens
' that URL with the system's default handler. AboutLinkProxy holds one link's text, URL and
' tooltip.
Imports System.ComponentModel
Imports VellaZa.Suite.FileSystem

Namespace Forms
Public Class AboutMetroForm
  ''' <summary>
  ''' Kept so the Load handler, which runs after the constructor, can read it; changes made to the
  ''' proxy after Load do not reach the form.
  ''' </summary>
  Private appProxy As AppProxyAbout

#Region " Constructors "

  Public Sub New(appProxy As AppProxyAbout)
    InitializeComponent()
    Me.appProxy = appProxy
  End Sub

#End Region

#Region " Form Event Handlers "

  Private Sub AboutMetroForm_Load(sender As Object, e As EventArgs) Handles Me.Load
    ' Follows the main form's TopMost so the dialog is not hidden behind an always-on-top main
    ' window; a missing proxy or main form gives False.
    TopMost = (appProxy IsNot Nothing AndAlso appProxy.MainForm IsNot Nothing AndAlso appProxy.MainForm.TopMost)
    Text = appProxy.Title
    labBlurb.Text = appProxy.ScrollText
    labDisclaimer.Text = appProxy.Disclaimer
    labVersion_Value.Text = appProxy.Version
    ' An unset ReleaseDate holds Date's default value, year 1, so it fails this year check and
    ' both release labels stay hidden.
    labReleased.Visible = (appProxy.ReleaseDate.Year > 2000)
    labReleased_Value.Visible = labReleased.Visible
    labReleased_Value.Text = appProxy.ReleaseDate.ToReadableDate()
    labTarget_Value.Text = "x86"
    ToolTip.SetToolTip(labTarget_Value, "This build of the software has been specifically optimised for 32-BIT computers")
    ' Falls back to the about resource image when no 256 logo is supplied.
    WatermarkImage = If(appProxy.Logo256 IsNot Nothing, appProxy.Logo256, My.Resources.about)
    PopulateLinks()
  End Sub

  Private Sub AboutMetroForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
  End Sub

  Private Sub AboutMetroForm_WindowActivityChanged(sender As Object, e As WindowActivityChangedEventArgs) Handles Me.WindowActivityChanged
  End Sub

#End Region

#Region " Private Methods "

  ''' <summary>
  ''' If starting the URL in Tag throws, the URL is copied to the clipboard as text instead.
  ''' </summary>
  Private Sub lnkLinks_Link_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)
    Dim link As LinkLabel = DirectCast(sender, LinkLabel)
    'Call the Process.Start method to open the default browser  
    'with a URL:
    If DirectCast(link.Tag, String).IsEmpty Then Exit Sub
    Try
      System.Diagnostics.Process.Start(DirectCast(link.Tag, String))
    Catch ex As Exception
      Clipboard.SetText(DirectCast(link.Tag, String), TextDataFormat.Text)
    End Try
  End Sub

  ''' <summary>
  ''' Tag holds the URL written by SetLink, and an empty Tag does nothing. Off Windows NT the URL is
  ''' handed to xdg-open. Any exception shows the URL in a message box so the user can enter it by
  ''' hand.
  ''' </summary>
  Private Sub lnkLink_Click(sender As Object, e As EventArgs) Handles lnkLinks1.Click, lnkLinks2.Click, lnkLinks3.Click, lnkLinks4.Click, lnkLinks5.Click, lnkLinks6.Click
    Dim url As String = DirectCast(DirectCast(sender, LinkLabel).Tag, String)
    If url.IsEmpty Then Exit Sub
    Try
      If Environment.OSVersion.Platform = PlatformID.Win32NT Then System.Diagnostics.Process.Start(url) Else System.Diagnostics.Process.Start("xdg-open", url)
    Catch ex As Exception
      MessageBox.Show("There was a problem launching the system's default browser. Please enter the below URL into a browser to visit it." & vbCrLf & vbCrLf & "  Url: " & url, "View Website", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try
  End Sub

  ''' <summary>
  ''' Slots are fixed: entries past the sixth in Links are ignored, and absent entries pass Nothing,
  ''' so that label is cleared and hidden. For example, with two links only labels 1 and 2 can show.
  ''' The links heading shows only if at least one slot is visible.
  ''' </summary>
  Private Sub PopulateLinks()
    Dim visibleExists As Boolean
    If SetLink(lnkLinks1, If(appProxy.Links.Count >= 1, appProxy.Links(0), Nothing)) Then visibleExists = True
    If SetLink(lnkLinks2, If(appProxy.Links.Count >= 2, appProxy.Links(1), Nothing)) Then visibleExists = True
    If SetLink(lnkLinks3, If(appProxy.Links.Count >= 3, appProxy.Links(2), Nothing)) Then visibleExists = True
    If SetLink(lnkLinks4, If(appProxy.Links.Count >= 4, appProxy.Links(3), Nothing)) Then visibleExists = True
    If SetLink(lnkLinks5, If(appProxy.Links.Count >= 5, appProxy.Links(4), Nothing)) Then visibleExists = True
    If SetLink(lnkLinks6, If(appProxy.Links.Count >= 6, appProxy.Links(5), Nothing)) Then visibleExists = True
    labLinks.Visible = visibleExists
  End Sub

  ''' <summary>
  ''' Returns the label's visibility, which needs both Text and Url to be non-empty, so a link with
  ''' text but no URL stays hidden. A tooltip is set only when non-empty, so an earlier tooltip on
  ''' the label is left in place.
  ''' </summary>
  Private Function SetLink(linkLabel As LinkLabel, link As AboutLinkProxy) As Boolean
    linkLabel.Text = If(link IsNot Nothing, link.Text, "")
    linkLabel.Tag = If(link IsNot Nothing, link.Url, "")
    If link IsNot Nothing AndAlso link.ToolTip.IsNotEmpty Then ToolTip.SetToolTip(linkLabel, link.ToolTip)
    linkLabel.Visible = (link IsNot Nothing AndAlso link.Text.IsNotEmpty AndAlso link.Url.IsNotEmpty)
    Return linkLabel.Visible
  End Function

#End Region

#Region " Exposed Interface "

  ''' <summary>
  ''' Carries every value the About form displays; the attributes set how each property appears in a
  ''' designer property grid.
  ''' </summary>
  Public Class AppProxyAbout

    Public Property AppName As String = ""
    Public Property MainForm As Form

    <Category(""), DefaultValue(""), Description(""), Browsable(True)>
    Public Property Title As String = ""

    <Category(""), DefaultValue("Application information and links..."), Description(""), Browsable(True)>
    Public Property TitleBody As String = "Application information and links..."

    <Category(""), DefaultValue(GetType(Image), Nothing), Description(""), Browsable(True)>
    Public Property Logo48 As Image

    <Category(""), DefaultValue(GetType(Image), Nothing), Description(""), Browsable(True)>
    Public Property Logo256 As Image

    <Category(""), DefaultValue(""), Description(""), Browsable(True)>
    Public Property Version As String = ""

    <Category(""), DefaultValue(GetType(Date), Nothing), Description(""), Browsable(True)>
    Public Property ReleaseDate As Date

    <Category(""), DefaultValue(""), Description("The text to display within the scroller part of the About form."), Browsable(True)>
    Public Property ScrollText As String = ""

    <Category(""), DefaultValue(""), Description(""), Browsable(True)>
    Public Property Message As String = ""

    <Category(""), DefaultValue("The software provided is provided 'as is' without any express or implied warranty of any kind. Under no circumstances will Sam Ortega be held liable for any direct, indirect, incidental, special, exemplary or consequential damages."), Description(""), Browsable(True)>
    Public Property Disclaimer As String = "The software provided is provided 'as is' without any express or implied warranty of any kind. Under no circumstances will Sam Ortega be held liable for any direct, indirect, incidental, special, exemplary or consequential damages."

    ''' <summary>
    ''' List order decides which of the six label slots each link fills.
    ''' </summary>
    Public Property Links As List(Of AboutLinkProxy) = New List(Of AboutLinkProxy)()

  End Class

  <EditorBrowsable(EditorBrowsableState.Advanced)>
  Public Class AboutLinkProxy

    Public Property Text As String = ""
    Public Property Url As String = ""
    Public Property ToolTip As String = ""

    Public Sub New(text As String, url As String, toolTip As String)
      Me.Text = text
      Me.Url = url
      Me.ToolTip = toolTip
    End Sub

    ''' <summary>
    ''' Gives the link text where one is set, otherwise the default type name.
    ''' </summary>
    Public Overrides Function ToString() As String
      If Me.Text.IsNotEmpty Then Return Me.Text
      Return MyBase.ToString()
    End Function

  End Class

#End Region

End Class
End Namespace
