' Provides string emptiness checks, a day-plus-ordinal date format, an image contrast helper and a
' way to run form operations on the form's UI thread. The form helpers go through
' UiThread_Perform, which either runs an action directly or posts itself back to the form's thread
' with BeginInvoke, so callers on worker threads never touch the form directly.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' Metro Form Extensions.
''' </summary>
Public Module ExtensionMethods

    <EditorBrowsable(EditorBrowsableState.Advanced), System.Runtime.CompilerServices.Extension()>
    Public Function IsEmpty(value As String, trim As Boolean) As Boolean
        ' Nothing always counts as empty, whatever the trim flag is.
        If value Is Nothing Then Return True

        ' With trim set, a whitespace-only string such as "   " counts as empty; without it, only
        ' a zero-length string does.
        If trim Then
            Return (value.Trim.Length = 0)
        End If
        Return (value.Length = 0)
    End Function

    <EditorBrowsable(EditorBrowsableState.Advanced), System.Runtime.CompilerServices.Extension()>
    Public Function IsEmpty(value As String) As Boolean
        Return IsEmpty(value, False)
    End Function

    <EditorBrowsable(EditorBrowsableState.Advanced), System.Runtime.CompilerServices.Extension()>
    Public Function IsNotEmpty(value As String, trim As Boolean) As Boolean
        Return Not IsEmpty(value, trim)
    End Function

    <EditorBrowsable(EditorBrowsableState.Advanced), System.Runtime.CompilerServices.Extension()>
    Friend Function IsNotEmpty(value As String) As Boolean
        Return Not IsEmpty(value)
    End Function

    <EditorBrowsable(EditorBrowsableState.Advanced)>
    Friend Function GetDaySuffix(aDateTime As DateTime) As String
        ' Days 11, 12 and 13 fall through to "th", which gives "11th" rather than "11st".
        Select Case aDateTime.Day
            Case 1, 21, 31 : Return "st"
            Case 2, 22 : Return "nd"
            Case 3, 23 : Return "rd"
            Case Else : Return "th"
        End Select
    End Function

    <EditorBrowsable(EditorBrowsableState.Advanced), System.Runtime.CompilerServices.Extension()>
    Friend Function ToReadableDate(dateTime As DateTime) As String
        ' A day of 22 produces "22nd", then the full month name in the current culture, a comma,
        ' the four-digit year and a closing period.
        Return dateTime.Day.ToString & GetDaySuffix(dateTime) & " " & dateTime.ToString("MMMM") & ", " & dateTime.ToString("yyyy") & "."
    End Function

    <System.Runtime.CompilerServices.Extension()> Friend Function SetupMetroImageContrast(image As Image, Optional contrast As Single = 0.5, Optional brightness As Single = 0.0) As Image
        ' The contrast value is passed on as SetBrightness's second argument, with brightness as
        ' its third.
        Return Utility.Image.SetBrightness(image, contrast, brightness)
    End Function

    <EditorBrowsable(EditorBrowsableState.Advanced)>
    Friend Enum UiThreadActions
        WindowState
        Bounds
        Location
        Close
        [Opacity]
    End Enum

    Private Delegate Sub UiThread_PerformDelegate(form As Form, action As UiThreadActions, ByVal parameters As Object())

    ''' <summary>
    ''' From a worker thread this returns at once and the close happens later; on the UI thread the
    ''' form closes before the call returns.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> Friend Sub CloseAsync(form As Form)
        UiThread_Perform(form, UiThreadActions.Close)
    End Sub

    Private Sub UiThread_Perform(form As Form, action As UiThreadActions, ByVal ParamArray parameters As Object())
        If (form Is Nothing OrElse form.IsDisposed) Then
            ' A disposed form is rejected with the same ArgumentNullException as a null one.
            Throw New ArgumentNullException("form", "Form is either null (Nothing in Visual Basic) or disposed.")
        End If
        If form.InvokeRequired Then
            Dim d As New UiThread_PerformDelegate(AddressOf UiThread_Perform)
            ' BeginInvoke queues this same method on the form's thread, where InvokeRequired is
            ' false and the action runs; the parameters array is passed through unchanged.
            form.BeginInvoke(d, New Object() {form, action, parameters})
        Else
            Select Case action
                Case UiThreadActions.WindowState
                    form.WindowState = CType(CInt(parameters(0)), FormWindowState)
                Case UiThreadActions.Bounds
                    form.Bounds = CType(parameters(0), Rectangle)
                Case UiThreadActions.Location
                    form.Location = CType(parameters(0), Point)
                Case UiThreadActions.Close
                    form.Close()
                Case UiThreadActions.Opacity
                    form.Opacity = CDbl(parameters(0))
            End Select
        End If
    End Sub
End Module
