Imports System.Net
Imports VellaZa.Pique

''' <summary>
''' A small window whose button throws. VellaZa.Pique.PiqueExceptionHandler is set up as TIC's
''' Startup does (Application.ThreadException and AppDomain.UnhandledException), so the error shows
''' the report dialog, and Send report posts the report to SubmissionUrl.
''' Arguments: a submission address (default: the example's own HttpListener on 127.0.0.1, which
''' prints the posted report fields); --auto clicks the button, presses Send report after a
''' moment and exits.
''' </summary>
Module Program

    Private _form As Form
    Private _listener As HttpListener

    <STAThread>
    Sub Main(args As String())
        Application.EnableVisualStyles()
        Dim url As String = args.FirstOrDefault(Function(a) a <> "--auto")
        If url Is Nothing Then url = StartServer()
        Console.WriteLine("Reports go to " & url)

        ' As TIC's Startup.SetupPique.
        Dim handler As New PiqueExceptionHandler With {
            .SubmissionUrl = url,
            .CompanyName = "vendor.example",
            .ApplicationName = Application.ProductName,
            .ApplicationVersion = Application.ProductVersion}
        AddHandler Application.ThreadException, AddressOf handler.OnThreadException
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf handler.OnThreadExceptionAppDomain

        _form = New Form With {.Text = "Pique Example", .ClientSize = New Size(320, 120), .StartPosition = FormStartPosition.CenterScreen}
        Dim crash As New Button With {.Text = "Throw an exception", .AutoSize = True, .Location = New Point(20, 20)}
        AddHandler crash.Click, Sub() Throw New InvalidOperationException("The example's button threw this on purpose.")
        _form.Controls.Add(crash)
        _form.Controls.Add(New Label With {.Text = "The report dialog opens; the program goes on after it.", .AutoSize = True, .Location = New Point(20, 70)})
        If args.Contains("--auto") Then AddHandler _form.Shown, Sub() RunAuto(crash)
        Application.Run(_form)
        If _listener IsNot Nothing Then _listener.Close()
    End Sub

    ''' <summary>
    ''' Clicks the button, then presses the dialog's Send report, then closes the window.
    ''' </summary>
    Private Sub RunAuto(crash As Button)
        ' The watcher runs on during the modal dialog and presses its Send report button.
        Dim sent As Boolean = False
        Dim watcher As New Timer With {.Interval = 1000}
        AddHandler watcher.Tick,
            Sub()
                Dim dialog As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Text.EndsWith("Error Report"))
                If Not sent AndAlso dialog IsNot Nothing Then
                    sent = True
                    Console.WriteLine("auto: dialog """ & dialog.Text & """ open, pressing Send report")
                    FindButton(dialog, "Send report").PerformClick()
                ElseIf sent AndAlso dialog Is Nothing Then
                    watcher.Stop()
                    Console.WriteLine("auto: dialog closed, the program went on; exiting")
                    _form.Close()
                End If
            End Sub
        Dim clicker As New Timer With {.Interval = 1000}
        AddHandler clicker.Tick,
            Sub()
                clicker.Stop()
                watcher.Start()
                Console.WriteLine("auto: clicking the button")
                ' A real click's exception reaches Application.ThreadException through the message
                ' loop; one thrown in a Timer's Tick would not under Mono, so hand it on the same way.
                Try
                    crash.PerformClick()
                Catch ex As Exception
                    Application.OnThreadException(ex)
                End Try
            End Sub
        clicker.Start()
    End Sub

    Private Function FindButton(parent As Control, caption As String) As Button
        For Each child As Control In parent.Controls
            If TypeOf child Is Button AndAlso child.Text = caption Then Return DirectCast(child, Button)
            Dim found = FindButton(child, caption)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' A report server on 127.0.0.1 and a free port that prints each posted report's fields.
    ''' </summary>
    Private Function StartServer() As String
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim url As String = "http://127.0.0.1:" & CType(probe.LocalEndpoint, IPEndPoint).Port & "/"
        probe.Stop()
        _listener = New HttpListener()
        _listener.Prefixes.Add(url)
        _listener.Start()
        Dim worker As New Threading.Thread(
            Sub()
                While _listener.IsListening
                    Dim context As HttpListenerContext
                    Try
                        context = _listener.GetContext()
                    Catch ex As Exception
                        Exit While
                    End Try
                    Using reader As New IO.StreamReader(context.Request.InputStream)
                        Console.WriteLine($"server: {context.Request.HttpMethod} {context.Request.Url.AbsolutePath} report:")
                        For Each pair In reader.ReadToEnd().Split("&"c)
                            Dim kv = pair.Split({"="c}, 2)
                            Dim value As String = Uri.UnescapeDataString(kv(1).Replace("+", " "))
                            Console.WriteLine($"  {kv(0)} = {value.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).FirstOrDefault()}")
                        Next
                    End Using
                    Dim body As Byte() = Text.Encoding.ASCII.GetBytes("OK")
                    context.Response.OutputStream.Write(body, 0, body.Length)
                    context.Response.Close()
                End While
            End Sub) With {.IsBackground = True}
        worker.Start()
        Return url & "submit.php"
    End Function

End Module
