Imports System.Runtime.CompilerServices

Namespace ExtensionMethods

    ''' <summary>
    ''' Extensions for list view items, controls and collections.
    ''' </summary>
    Public Module ControlExtensions

        ''' <summary>
        ''' Selects and focuses the item; with ensureVisible the list also scrolls to it.
        ''' </summary>
        <Extension()>
        Public Sub [Select](item As ListViewItem, ensureVisible As Boolean)
            item.Selected = True
            item.Focused = True
            If ensureVisible Then item.EnsureVisible()
        End Sub

        ''' <summary>
        ''' The names of the control and its named parents, from the top-level control down, joined
        ''' by dots (e.g. "Main.split.lvwItems"; unnamed containers such as split panels are left out).
        ''' </summary>
        <Extension()>
        Public Function GetFullPath(control As Control) As String
            Dim path As String = control.Name
            Dim parent As Control = control.Parent
            While parent IsNot Nothing
                If parent.Name.Length > 0 Then path = parent.Name & "." & path
                parent = parent.Parent
            End While
            Return path
        End Function

        ''' <summary>
        ''' True when the collection is Nothing or holds no element.
        ''' </summary>
        <Extension()>
        Public Function IsEmpty(list As System.Collections.ICollection) As Boolean
            Return list Is Nothing OrElse list.Count = 0
        End Function

    End Module

End Namespace
