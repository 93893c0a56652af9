Namespace Forms.Controls.Internal
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ListView
    Inherits System.Windows.Forms.ListView

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.tmrItemHover = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'tmrItemHover
        '
        Me.tmrItemHover.Interval = 400
        '
        'ListView
        '
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tmrItemHover As System.Windows.Forms.Timer
End Class
End Namespace
