' Keeps one shared, lazily built list of theme entries, one per supported control type, and
' exposes it read-only.
Imports System.Collections.ObjectModel

Namespace AppFramework.Theming.BaseControls

    Public Class ControlPool

        ''' <summary>
        ''' Stays Nothing until List is first read, and CreatePool then fills it.
        ''' </summary>
        Private Shared _list As List(Of BaseControl)

        ''' <summary>
        ''' The wrapper blocks adding or removing entries, but the entries are the shared instances
        ''' themselves, so edits to them are seen by every caller.
        ''' </summary>
        Public Shared ReadOnly Property List() As ReadOnlyCollection(Of BaseControl)
            Get
                If _list Is Nothing Then
                    CreatePool()
                End If

                Return _list.AsReadOnly
            End Get
        End Property

        Private Shared Sub CreatePool()
            _list = New List(Of BaseControl)
            ' The base entry comes first, then seven WinForms entries, then five custom ones,
            ' thirteen in total.
            _list.Add(New BaseControl())

            ' winforms
            _list.Add(New WinForms.Form())
            _list.Add(New WinForms.Button())
            _list.Add(New WinForms.CheckBox())
            _list.Add(New WinForms.Label())
            _list.Add(New WinForms.LinkLabel())
            _list.Add(New WinForms.RadioButton())
            _list.Add(New WinForms.RichTextBox())

            ' custom
            _list.Add(New Custom.GradientPanel())
            _list.Add(New Custom.ListView())
            _list.Add(New Custom.PictureBoxEx())
            _list.Add(New Custom.Separator())
            _list.Add(New Custom.SimpleGradientPanel())
        End Sub

    End Class

End Namespace
