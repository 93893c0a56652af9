' Lets mouse input over a Tabber's tabs reach the control at design time, while clicks elsewhere
' keep normal designer selection and dragging.
Imports System.ComponentModel
Imports System.Windows.Forms.Design
Imports System.Drawing.Design

Namespace Forms.Controls.Design

Public Class TabberDesigner : Inherits ControlDesigner

    Dim tabber As VellaZa.Suite.Metro.Forms.Controls.Tabber

#Region " Overridden Methods "

    Public Overrides Sub Initialize(ByVal component As IComponent)
        MyBase.Initialize(component)
        tabber = Me.Control
    End Sub

    ''' <summary>
    ''' The point arrives in screen coordinates, hence PointToClient; returning True passes the
    ''' mouse message to the control itself.
    ''' </summary>
    Protected Overrides Function GetHitTest(ByVal point As Point) As Boolean

        Dim tab As VellaZa.Suite.Metro.Forms.Controls.Tabber.Tab = tabber.GetTabAtPoint(tabber.PointToClient(point))

        If tab Is Nothing Then
            Return False
        Else
            Return True
        End If

    End Function

#End Region

End Class

End Namespace
