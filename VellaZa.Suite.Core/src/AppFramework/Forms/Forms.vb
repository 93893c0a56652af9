Namespace AppFramework.Forms

    ''' <summary>
    ''' The splash window App shows while starting: a gradient panel with the splash image and the
    ''' application name, and a status line that App.SplashStatus writes.
    ''' </summary>
    Public Class Splash
        Inherits Form

        Friend graBackground As VellaZa.Suite.Controls.GradientPanel
        Private lblStatus As Label

        Public Sub New()
            FormBorderStyle = FormBorderStyle.None
            StartPosition = FormStartPosition.CenterScreen
            ShowInTaskbar = False
            ClientSize = New Size(420, 240)
            graBackground = New VellaZa.Suite.Controls.GradientPanel With {.Dock = DockStyle.Fill}
            lblStatus = New Label With {.Dock = DockStyle.Bottom, .Height = 22, .BackColor = Color.Transparent, .TextAlign = ContentAlignment.MiddleLeft}
            graBackground.Controls.Add(lblStatus)
            Controls.Add(graBackground)
        End Sub

        Public Sub SplashText(text As String)
            lblStatus.Text = text
            lblStatus.Refresh()
        End Sub

    End Class

End Namespace

Namespace AppFramework.Forms.Editors

    ''' <summary>
    ''' The theme editor window (App.ThemeEditorForm).
    ''' </summary>
    Friend Class ThemeEditor
        Inherits Form
    End Class

    ''' <summary>
    ''' The language editor window (App.LanguageEditorForm).
    ''' </summary>
    Friend Class LanguageEditor
        Inherits Form
    End Class

End Namespace

Namespace AppFramework.Forms.Controls.Components

    ''' <summary>
    ''' Raises UserIdle once no keyboard or mouse input has reached the application's windows for
    ''' Interval milliseconds, and UserWakeUp at the next input after that.
    ''' </summary>
    Public Class UserIdle
        Inherits ComponentModel.Component
        Implements IMessageFilter

        Public Event UserIdle(sender As Object, e As EventArgs)
        Public Event UserWakeUp(sender As Object, e As EventArgs)

        Private WithEvents timer As New Timer With {.Interval = 1000}
        Private lastInput As Date = Date.Now
        Private isIdle As Boolean
        Private _enabled As Boolean

        Public Property Interval As Integer

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                If value = _enabled Then Return
                _enabled = value
                If _enabled Then
                    lastInput = Date.Now
                    Application.AddMessageFilter(Me)
                Else
                    Application.RemoveMessageFilter(Me)
                End If
                timer.Enabled = _enabled
            End Set
        End Property

        ''' <summary>
        ''' Notes keyboard and mouse messages (WM_KEYFIRST..WM_KEYLAST, WM_MOUSEFIRST..WM_MOUSELAST); lets every message through.
        ''' </summary>
        Private Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
            If (m.Msg >= &H100 AndAlso m.Msg <= &H109) OrElse (m.Msg >= &H200 AndAlso m.Msg <= &H20E) Then
                lastInput = Date.Now
                If isIdle Then
                    isIdle = False
                    RaiseEvent UserWakeUp(Me, EventArgs.Empty)
                End If
            End If
            Return False
        End Function

        Private Sub timer_Tick(sender As Object, e As EventArgs) Handles timer.Tick
            If Not isIdle AndAlso (Date.Now - lastInput).TotalMilliseconds >= Interval Then
                isIdle = True
                RaiseEvent UserIdle(Me, EventArgs.Empty)
            End If
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then
                Enabled = False
                timer.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
