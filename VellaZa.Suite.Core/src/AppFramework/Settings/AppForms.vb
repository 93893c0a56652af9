Namespace AppFramework.Settings

    ''' <summary>
    ''' Forms registered with the App. With Auto, a form's position and size are restored from
    ''' Settings.System.Metrics when it loads and recorded there when it closes.
    ''' </summary>
    Public Class AppForms

        Friend _parent As App

        Public Sub New(app As App)
            _parent = app
        End Sub

        Public Enum RegisterFormOptions
            Auto
            None
        End Enum

        Public Sub Register(form As Form, options As RegisterFormOptions)
            If options = RegisterFormOptions.None Then Return
            AddHandler form.Load, AddressOf Form_Load
            AddHandler form.FormClosing, AddressOf Form_FormClosing
        End Sub

        ''' <summary>
        ''' The metric stored for the form's Name, added when there is none.
        ''' </summary>
        Private Function GetMetric(form As Form) As Metric
            Dim metrics = _parent.Settings.System.Metrics
            For Each item In metrics.List
                If item.Name = form.Name Then Return item
            Next
            Dim newMetric As New Metric With {.Name = form.Name}
            metrics.List.Add(newMetric)
            Return newMetric
        End Function

        Private Sub Form_Load(sender As Object, e As EventArgs)
            GetMetric(DirectCast(sender, Form)).Apply(DirectCast(sender, Form))
        End Sub

        Private Sub Form_FormClosing(sender As Object, e As FormClosingEventArgs)
            GetMetric(DirectCast(sender, Form)).Update(DirectCast(sender, Form))
        End Sub

    End Class

End Namespace
