Imports System.ComponentModel
Imports System.Windows.Forms
Imports VellaZa.Suite.Controls.ExtensionMethods
Imports VellaZa.Suite.Controls.ExtensionMethodsStringEmpty
Namespace AppFramework.Settings
    ''' <summary>
    ''' Holds one Column per list view column, keyed by the ListView's full path plus the header's
    ''' Name or Tag. This lets several list views share one instance.
    ''' </summary>
    Public Class ColumnSettings

        <Category(""), Description(""), Browsable(True)>
        Public Property List As List(Of Column) = New List(Of Column)

        ''' <summary>
        ''' A stored column pushes its saved values onto its header and takes options as its store
        ''' flags. A header with no stored column is added instead.
        ''' </summary>
        Public Sub Apply(listView As Windows.Forms.ListView, options As Column.StoreFlags)
            'make sure that the listview exists
            If listView Is Nothing OrElse listView.IsDisposed = True Then Throw New ArgumentNullException("listView", $"The {NameOf(listView)} ListView is either null (Nothing in Visual Basic), or disposed.")

            'iterate through all of the columns within the listview, applying settings
            For Each ch As ColumnHeader In listView.Columns
                'get the corresponding column from the class, based on the column header
                Dim c As Column = GetExistingColumnByColumnHeader(ch)
                'if the column doesn't already exist in the class, then create a new Column() and add it to the class
                If c IsNot Nothing Then
                    'if the column was found, then apply its settings to the column header
                    c.Apply(ch, options)
                Else
                    ' The new entry records the header's current width and alignment as the
                    ' baseline that Update compares against.
                    _list.Add(New Column(ch, options))
                End If
            Next
        End Sub

        ''' <summary>
        ''' Only widths are applied and tracked here; alignment is left untouched.
        ''' </summary>
        Public Sub Apply(listView As Windows.Forms.ListView)
            Apply(listView, Column.StoreFlags.Metrics)
        End Sub

        ''' <summary>
        ''' Every header must have been seen by Apply first, so a column added after Apply makes
        ''' this throw.
        ''' </summary>
        Public Sub Update(listView As Windows.Forms.ListView)
            'make sure that the listview exists
            If listView Is Nothing OrElse listView.IsDisposed = True Then Throw New ArgumentNullException("listView", $"The {NameOf(listView)} is either null (Nothing in Visual Basic), or disposed.")

            'iterate through all of the columns within the listview, updating columns
            For Each ch As ColumnHeader In listView.Columns
                'get the corresponding column from the class, based on the column header
                Dim c As Column = GetExistingColumnByColumnHeader(ch)
                'if the column exists, then update its settings
                If c IsNot Nothing Then
                    c.Update(ch)
                Else
                    Throw New InvalidOperationException($"Apply() was not previously called on the {listView.Name} ListView; it needs to be called before Update() can be used.")
                End If
            Next
        End Sub

        Private Function GetExistingColumnByColumnHeader(ch As ColumnHeader) As Column
            If ch.ListView Is Nothing Then Throw New InvalidOperationException("Please ensure the ColumnHeader has previously been added to an existing ListView.")
            ' Name wins over Tag when both are set.
            If ch.Name.IsEmpty AndAlso CStr(ch.Tag).IsEmpty Then Throw New InvalidOperationException($"Please ensure all ColumnHeaders within the {ch.ListView.Name} ListView have a populated Name property. If you are setting Name via the designer, also enter the name in the .Tag property as the Name property can't actually be obtained at runtime.")

            'generate the search column
            Dim searchColumn As String = ch.ListView.GetFullPath & "." & (If(ch.Name.IsNotEmpty, ch.Name, CStr(ch.Tag)))
            ' Upper-cased with the invariant culture so the lookup ignores case. Two headers that
            ' resolve to the same key share one Column.
            searchColumn = searchColumn.ToUpperInvariant

            'search for the corresponding column
            For Each c As Column In _list
                If c.Name.ToUpperInvariant = searchColumn Then
                    Return c
                End If
            Next

            'if no column is found, then return Nothing
            Return Nothing
        End Function

    End Class
End Namespace
