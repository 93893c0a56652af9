Imports System.Collections.Specialized
Imports System.Net

Namespace Global.VellaZa.Pique

    ''' <summary>
    ''' Crash reporter. Its handlers show the report dialog for an exception and, when the user
    ''' agrees, post the report to SubmissionUrl. After a UI-thread exception the program goes on.
    ''' </summary>
    Public Class PiqueExceptionHandler

        Public Property SubmissionUrl As String = ""
        Public Property CompanyName As String = ""
        Public Property ApplicationName As String = ""
        Public Property ApplicationVersion As String = ""

        ''' <summary>
        ''' For Application.ThreadException.
        ''' </summary>
        Public Sub OnThreadException(sender As Object, e As Threading.ThreadExceptionEventArgs)
            ShowReport(e.Exception)
        End Sub

        ''' <summary>
        ''' For AppDomain.UnhandledException.
        ''' </summary>
        Public Sub OnThreadExceptionAppDomain(sender As Object, e As UnhandledExceptionEventArgs)
            ShowReport(If(TryCast(e.ExceptionObject, Exception), New Exception(e.ExceptionObject.ToString())))
        End Sub

        Private Sub ShowReport(ex As Exception)
            Using dialog As New PiqueReportForm(Me, ex)
                If dialog.ShowDialog() = DialogResult.Yes Then Submit(ex)
            End Using
        End Sub

        ''' <summary>
        ''' Posts the report (form fields) to SubmissionUrl.
        ''' </summary>
        ''' <returns>True if the server accepted it.</returns>
        Public Function Submit(ex As Exception) As Boolean
            Dim report As New NameValueCollection From {
                {"company", CompanyName},
                {"application", ApplicationName},
                {"version", ApplicationVersion},
                {"exception", ex.GetType().FullName},
                {"message", ex.Message},
                {"details", ex.ToString()},
                {"os", Environment.OSVersion.ToString()},
                {"runtime", Environment.Version.ToString()},
                {"time", DateTime.UtcNow.ToString("o")}
            }
            Try
                Using client As New WebClient
                    client.UploadValues(SubmissionUrl, "POST", report)
                End Using
                Return True
            Catch
                Return False
            End Try
        End Function

    End Class

    ''' <summary>
    ''' The report dialog: the error, its details, and Send / Don't send (Yes / No).
    ''' </summary>
    Friend Class PiqueReportForm : Inherits Form

        Public Sub New(handler As PiqueExceptionHandler, ex As Exception)
            Text = handler.ApplicationName & " - Error Report"
            ClientSize = New Size(520, 360)
            MinimumSize = New Size(360, 260)
            StartPosition = FormStartPosition.CenterScreen
            ShowInTaskbar = True
            TopMost = True
            Padding = New Padding(10)

            Dim details As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both,
                .WordWrap = False, .Dock = DockStyle.Fill, .Text = ex.ToString()}
            Dim line As New Global.VellaZa.Pique.Controls.Separator With {.Dock = DockStyle.Bottom, .Height = 12}
            Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 34,
                .FlowDirection = FlowDirection.RightToLeft}
            Dim dontSend As New Button With {.Text = "Don't send", .DialogResult = DialogResult.No, .AutoSize = True}
            Dim send As New Button With {.Text = "Send report", .DialogResult = DialogResult.Yes, .AutoSize = True}
            buttons.Controls.Add(dontSend)
            buttons.Controls.Add(send)
            Dim message As New Label With {.Dock = DockStyle.Top, .Height = 64,
                .Text = handler.ApplicationName & " " & handler.ApplicationVersion & " has run into a problem:" & vbCrLf &
                        ex.Message & vbCrLf & vbCrLf &
                        "Send a report with the details below to " & handler.CompanyName & "?"}

            ' Docking takes the last added control first, so the fill box gets what is left.
            Controls.Add(details)
            Controls.Add(line)
            Controls.Add(buttons)
            Controls.Add(message)
            AcceptButton = send
            ActiveControl = send
            CancelButton = dontSend
        End Sub

    End Class

End Namespace
