Namespace Forms.Controls

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Class Tabber
        Inherits MetroBaseControl

        Protected Overrides Sub Dispose(disposing As Boolean)
            Try
                If disposing Then
                    If Not DesignMode Then
                        RemoveHandler _tabs.CollectionChanged, AddressOf Tab_CollectionChanged

                        MetroBackend.RemoveSubscription(Subscription)
                    End If
                    If components IsNot Nothing Then
                        components.Dispose()
                    End If
                End If
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

        ''' <summary> 
        ''' Required designer variable.
        ''' </summary>
        Private components As System.ComponentModel.IContainer

        ''' <summary> 
        ''' Required method for Designer support - do not modify 
        ''' the contents of this method with the code editor.
        ''' </summary>
        <System.Diagnostics.DebuggerStepThrough()>
        Private Sub InitializeComponent()
            Me.SuspendLayout()
            '
            'Tabber
            '
            Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Name = "Tabber"
            Me.Size = New System.Drawing.Size(114, 400)
            Me.ResumeLayout(False)

        End Sub

    End Class

End Namespace
