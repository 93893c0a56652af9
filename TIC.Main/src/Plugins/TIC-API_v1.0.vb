' Gathers the application functions reachable from the Plugins namespace. TicSystem groups one
' backend object each for system, GUI, services, categories, items, viewer and utility access, all
' created when a TicSystem is constructed. Categories passes on the active category and a
' selection event that code in this assembly raises through a Friend method; Gui exposes the main
' form, status messages and message boxes.
Imports VellaZa.Suite.Core.ExtensionMethodsStringEmpty
Imports System.Xml.Serialization
Imports TIC.Main.Plugins
Imports Core = TIC.Main.Core

Namespace Plugins

    Public Class TicSystem
        Implements IDisposable

        Public Property System As New TicSystemBackend.System
        Public Property Gui As New TicSystemBackend.Gui
        Public Property Services As New TicSystemBackend.Services
        Public Property Categories As New TicSystemBackend.Categories
        Public Property Items As New TicSystemBackend.Items
        Public Property Viewer As New TicSystemBackend.Viewer
        Public Property Utility As New TicSystemBackend.Utility


#Region "IDisposable Support"
        Private _disposedValue As Boolean ' To detect redundant calls

        Protected Overridable Sub Dispose(disposing As Boolean)
            ' The backend objects are released by dropping references, not by disposing them.
            If Not _disposedValue AndAlso disposing Then
                Me.System = Nothing
                Gui = Nothing
                Services = Nothing
                Categories = Nothing
                Items = Nothing
                Viewer = Nothing
            End If
            _disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
    End Class

End Namespace

Namespace Plugins.TicSystemBackend

    <XmlType("Plugins.TicSystemBackend.Categories")>
    Public Class Categories

        Public Event CategorySelected(listViewItem As ListViewItem, category As Category)
        ''' <summary>
        ''' Friend keeps raising the event within this assembly, since a VB event can only be raised
        ''' inside its declaring class.
        ''' </summary>
        Friend Sub RaiseEvent_CategorySelected(lvItem As ListViewItem, category As Category)
            RaiseEvent CategorySelected(lvItem, category)
        End Sub

        Public ReadOnly Property Active As Category
            Get
                ' Reads Core.Categories.Active on every access, so callers always see the current
                ' category rather than a stored copy.
                Return Core.Categories.Active
            End Get
        End Property

    End Class

    <XmlType("Plugins.TicSystemBackend.Gui")>
    Public Class Gui
        ''' <summary>
        ''' Friend lets this assembly assign the form while plugins can only read it through
        ''' MainForm.
        ''' </summary>
        Friend _mainForm As Form

        Public ReadOnly Property MainForm As Form
            Get
                Return _mainForm
            End Get
        End Property

        Public Sub Status(text As String, type As Common.Gui.StatusType)

            Common.Gui.Status(text, type)

        End Sub

        Public Sub Status(text As String)
            Common.Gui.Status(text)
        End Sub

        Public Function Message(text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon) As DialogResult
            ' When the text counts as empty, no box is shown and No is returned.
            If text.IsEmpty Then Return DialogResult.No

            ' Pipe characters become line breaks, so "Saved|Restart now?" shows as two lines.
            Message = MessageBox.Show(text.Replace("|", vbCrLf), caption, buttons, icon)
        End Function

    End Class

End Namespace
