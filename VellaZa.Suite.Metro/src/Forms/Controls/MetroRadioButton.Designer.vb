Namespace Forms.Controls

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Class MetroRadioButton

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            MetroBackend.RemoveSubscription(Subscription)
            Try
                If disposing AndAlso components IsNot Nothing Then
                    components.Dispose()
                End If
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

        Private components As System.ComponentModel.IContainer

        <System.Diagnostics.DebuggerStepThrough()>
        Private Sub InitializeComponent()
            Me.SuspendLayout()
            '
            'MetroRadioButton
            '
            Me.BackColor = System.Drawing.Color.Transparent
            Me.Name = "MetroRadioButton"
            Me.Size = New System.Drawing.Size(191, 23)
            Me.ResumeLayout(False)

        End Sub

    End Class

End Namespace
