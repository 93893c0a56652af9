Imports VellaZa.Suite.Controls
Imports VellaZa.Suite.Controls.ExtensionMethods
Imports VellaZa.Suite.Controls.ExtensionMethodsStringEmpty

''' <summary>
''' VellaZa.Suite.Controls: the rules the program's forms rely on. Runs under Xvfb.
''' </summary>
Public Class ControlsTests

    ''' <summary>
    ''' Builds a bitmap filled with one colour; the Graphics is disposed here, but the bitmap goes
    ''' to the caller, who owns and disposes it.
    ''' </summary>
    Private Shared Function SolidImage(width As Integer, height As Integer, color As Color) As Bitmap
        Dim bmp As New Bitmap(width, height)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(color)
        End Using
        Return bmp
    End Function

    ''' <summary>
    ''' Captures the control's current painting at its own size through DrawToBitmap, so tests can
    ''' compare exact pixels; the caller disposes the result.
    ''' </summary>
    Private Shared Function Render(control As Control) As Bitmap
        Dim bmp As New Bitmap(control.Width, control.Height)
        control.DrawToBitmap(bmp, New Rectangle(0, 0, control.Width, control.Height))
        Return bmp
    End Function

    <Fact>
    Public Sub GetOrCreateGroupFindsCaseInsensitivelyOrAdds()
        ' Looking up a header that differs only in case must return the existing group and must
        ' not add a second one.
        Using list As New VellaZa.Suite.Controls.ListView
            Dim still As ListViewGroup = list.GetOrCreateGroup("Still Images")
            Assert.Same(still, list.GetOrCreateGroup("STILL IMAGES"))
            ' With a second argument the group is keyed by that name and the first argument
            ' becomes its header, so a later call with the same name but another header returns
            ' this group.
            Dim rated As ListViewGroup = list.GetOrCreateGroup("Five stars", "5")
            Assert.Equal("5", rated.Name)
            Assert.Equal("Five stars", rated.Header)
            Assert.Same(rated, list.GetOrCreateGroup("other label", "5"))
            ' Two groups result: "Still Images", found again regardless of case, and the group
            ' named "5"; the "other label" call added nothing.
            Assert.Equal(2, list.Groups.Count)
        End Using
    End Sub

    <Fact>
    Public Sub SetGroupStateSucceedsWithoutWindowsListViewMessages()
        ' The list sits on a shown form so that it has a handle; the test requires only that
        ' SetGroupState reports True on this platform.
        Using form As New Form With {.ShowInTaskbar = False}, list As New VellaZa.Suite.Controls.ListView
            form.Controls.Add(list)
            form.Show()
            list.GetOrCreateGroup("Default")
            Assert.True(list.SetGroupState(VellaZa.Suite.Controls.ListView.ListViewGroupState.CollapsibleOpen))
            form.Close()
        End Using
    End Sub

    <Fact>
    Public Sub ManagedDoubleClickRaisesTheListsDoubleClick()
        ' Mono's list view reports a double-click through OnDoubleClick, never through WndProc.
        Using form As New Form With {.ShowInTaskbar = False}, list As New VellaZa.Suite.Controls.ListView With {.CheckBoxes = True}
            form.Controls.Add(list)
            form.Show()
            Dim item As ListViewItem = list.Items.Add("Update")
            ' The item starts unchecked and selected, because the double-click is expected to
            ' toggle the check box of the selected item.
            item.Selected = True
            Dim raised As Integer = 0
            AddHandler list.DoubleClick, Sub(sender, e) raised += 1
            ' OnDoubleClick is protected on Control, so it is reached by reflection; invoking it
            ' runs the list's own handling of a double-click and raises DoubleClick exactly once.
            GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
                Invoke(list, {EventArgs.Empty})
            Assert.Equal(1, raised)
            ' Checked turning True shows that the same double-click also toggled the selected
            ' item's box.
            Assert.True(item.Checked)
            form.Close()
        End Using
    End Sub

    <Fact>
    Public Sub AutoSizeLastColumnFillsWidthLessPadding()
        Using form As New Form With {.ShowInTaskbar = False},
              list As New VellaZa.Suite.Controls.ListView With {.View = View.Details, .Size = New Size(300, 200)}
            form.Controls.Add(list)
            ' Widths 100 and 50; only the last column is resized, and the first column's 100 is
            ' what gets subtracted below.
            list.Columns.Add("Name", 100)
            list.Columns.Add("Count", 50)
            form.Show()
            list.AutoSizeLastColumn(20)
            ' Expected width is the client width minus every earlier column minus the padding; for
            ' example, a 296-pixel client area gives 296 - 100 - 20 = 176.
            Dim filled As Integer = list.ClientSize.Width - 100
            Assert.Equal(filled - 20, list.Columns(1).Width)
            ' A fresh list with no items gives Nothing from GetFirstItem rather than throwing.
            Assert.Null(New VellaZa.Suite.Controls.ListView().GetFirstItem())
            form.Close()
        End Using
    End Sub

    <Fact>
    Public Sub GradientPanelFooterButtonsRaiseTheirEvents()
        Using form As New Form With {.ShowInTaskbar = False},
              footer As New GradientPanel With {.Dock = DockStyle.Bottom, .Height = 40, .Button1Text = "Cancel", .Button2Text = "Save"}
            form.Controls.Add(footer)
            form.Show()
            Dim raised As New List(Of String)
            ' Each handler records which event fired and whether the sender is the panel itself
            ' rather than the button.
            AddHandler footer.Button1Clicked, Sub(sender, e) raised.Add("1:" & If(sender Is footer, "panel", "?"))
            AddHandler footer.Button2Clicked, Sub(sender, e) raised.Add("2:" & If(sender Is footer, "panel", "?"))

            ' Clicking 2 before 1 shows that each button raises only its own event, in click
            ' order.
            footer.Button2.PerformClick()
            footer.Button1.PerformClick()

            Assert.Equal({"2:panel", "1:panel"}, raised.ToArray)
            ' Button1 is the rightmost, Button2 left of it.
            Assert.True(footer.Button2.Right < footer.Button1.Left)
            form.Close()
        End Using
    End Sub

    <Fact>
    Public Sub SetupDefaultButtonsWiresCancelAndAccept()
        ' The form is never shown here; SetupDefaultButtons needs only the panel to sit on a form.
        Using form As New Form, footer As New GradientPanel With {.Button1Text = "Cancel", .Button2Text = "Start"}
            form.Controls.Add(footer)
            footer.SetupDefaultButtons()
            ' With two captions, Button1 becomes the form's cancel button and Button2 its accept
            ' button.
            Assert.Same(footer.Button1, form.CancelButton)
            Assert.Same(footer.Button2, form.AcceptButton)
        End Using
        ' A footer with only "Close" (News) sets no accept button.
        Using form As New Form, footer As New GradientPanel With {.Button1Text = "Close"}
            form.Controls.Add(footer)
            footer.SetupDefaultButtons()
            Assert.Same(footer.Button1, form.CancelButton)
            Assert.Null(form.AcceptButton)
        End Using
    End Sub

    <Fact>
    Public Sub GradientPanelDrawsBottomBorderAsTwoLines()
        ' All three gradient colours are white, so any non-white pixel must come from the border.
        Using header As New GradientPanel With {.Size = New Size(120, 40), .StartColor = Color.White, .MiddleColor = Color.White,
                                                .EndColor = Color.White, .Borders = GradientPanel.BordersFlag.Bottom,
                                                .BorderHighlight = Color.Red, .BorderLowlight = Color.Blue}
            Using bmp As Bitmap = Render(header)
                ' On a 40-pixel-high panel the bottom border takes row 38 for the highlight and
                ' row 39, the last row, for the lowlight, while row 0 stays white.
                Assert.Equal(Color.Red.ToArgb, bmp.GetPixel(60, 38).ToArgb)
                Assert.Equal(Color.Blue.ToArgb, bmp.GetPixel(60, 39).ToArgb)
                Assert.Equal(Color.White.ToArgb, bmp.GetPixel(60, 0).ToArgb)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub GradientPanelShowsADoubledAmpersandAsOne()
        ' The title holds "&&" and the expected image is drawn with a single "&" in the same font
        ' at the same offset, so equality means the panel shows the doubled ampersand as one.
        Using header As New GradientPanel With {.Size = New Size(200, 40), .StartColor = Color.White, .MiddleColor = Color.White,
                                                .EndColor = Color.White, .Title = "Backup && Restore", .TitleColor = Color.Black},
              shown As Bitmap = Render(header), expected As Bitmap = SolidImage(200, 40, Color.White)
            Using g As Graphics = Graphics.FromImage(expected)
                g.DrawString("Backup & Restore", header.TitleFont, Brushes.Black, header.TitleBodyOffset.X, header.TitleBodyOffset.Y)
            End Using
            ' Walks all 8000 pixels by one linear index, column i Mod 200 and row i \ 200; for
            ' example, i = 401 is pixel (1, 2).
            Assert.True(Enumerable.Range(0, 200 * 40).All(Function(i) shown.GetPixel(i Mod 200, i \ 200) = expected.GetPixel(i Mod 200, i \ 200)))
        End Using
    End Sub

    <Fact>
    Public Sub SelectItemByTextFallsBackToDefault()
        ' One icon is shared by both items; the bitmap is disposed with the combo at the end.
        Using combo As New ComboBoxEx, icon As Bitmap = SolidImage(16, 16, Color.Green)
            combo.Items.Add("Folder", icon)
            combo.Items.Add("Star", icon)
            Dim lastItem As ComboBoxEx.ComboBoxExItem = Nothing
            AddHandler combo.SelectedItemChanged, Sub(sender, e) lastItem = e.NewItem

            ' Matching ignores case, so "STAR" selects index 1 and SelectedItemChanged reports
            ' that item as the new one.
            combo.SelectItemByText("STAR", "")
            Assert.Equal(1, combo.SelectedIndex)
            Assert.Equal("Star", lastItem.Text)

            ' An unknown text falls back to the default text, here "Folder" at index 0.
            combo.SelectItemByText("missing", "Folder")
            Assert.Equal(0, combo.SelectedIndex)
            Assert.Equal("Folder", lastItem.Text)

            ' With no match and an empty default, nothing is selected: the index is -1 and the
            ' event reports Nothing as the new item.
            combo.SelectItemByText("missing", "")
            Assert.Equal(-1, combo.SelectedIndex)
            Assert.Null(lastItem)
        End Using
    End Sub

    <Fact>
    Public Sub PictureBoxExFitsImageByRatio()
        ' The view is 100 x 50 and the image 20 x 20; fitting by ratio scales by min(100/20,
        ' 50/20) = 2.5 and centres horizontally at (100 - 50) / 2 = 25.
        Using picture As New PictureBoxEx With {.Size = New Size(100, 50), .BackColor = Color.White,
                                               .ImagePosition = PictureBoxEx.ImagePositionFlags.FitToViewRatio},
              image As Bitmap = SolidImage(20, 20, Color.Red)
            picture.Image = image
            Using bmp As Bitmap = Render(picture)
                ' The square image is scaled to 50 x 50 and centred: columns 25 to 74 are red.
                Assert.Equal(Color.Red.ToArgb, bmp.GetPixel(30, 5).ToArgb)
                Assert.Equal(Color.Red.ToArgb, bmp.GetPixel(70, 45).ToArgb)
                ' Columns 10 and 90 lie outside 25 to 74, so they show the white back colour.
                Assert.Equal(Color.White.ToArgb, bmp.GetPixel(10, 25).ToArgb)
                Assert.Equal(Color.White.ToArgb, bmp.GetPixel(90, 25).ToArgb)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Shows the input dialog modally and answers it from a timer: Tick runs on the UI thread while
    ''' ShowDialog pumps messages, finds the form captioned "New Name", types into its txtInput box
    ''' and clicks accept or cancel, and then ShowDialog's result is returned.
    ''' </summary>
    Private Shared Function AnswerInput(text As String, accept As Boolean) As String
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick,
                Sub()
                    For Each open As Form In Application.OpenForms
                        If open.Text = "New Name" Then
                            ' Stopping first keeps later ticks from clicking again while the
                            ' dialog is closing.
                            timer.Stop()
                            ' With searchAllChildren False only the form's direct children are
                            ' searched; indexing 0 throws if the box is not there.
                            open.Controls.Find("txtInput", False)(0).Text = text
                            If accept Then
                                DirectCast(open.AcceptButton, Button).PerformClick()
                            Else
                                DirectCast(open.CancelButton, Button).PerformClick()
                            End If
                            Exit For
                        End If
                    Next
                End Sub
            ' Started before ShowDialog, which blocks until the dialog closes; the first tick
            ' comes after about 100 ms.
            timer.Start()
            Using image As Bitmap = SolidImage(48, 48, Color.Gray)
                ' The default text "Old" is overwritten by the timer before any button is clicked.
                Return Input.ShowDialog("New Name", "Enter the name.", "Old", image, CType(32, Input.InputBoxOptions))
            End Using
        End Using
    End Function

    <Fact>
    Public Sub InputReturnsTextOnOkAndNothingOnCancel()
        ' OK gives back the typed text, while Cancel gives Nothing, not the default and not an
        ' empty string.
        Assert.Equal("Renamed", AnswerInput("Renamed", True))
        Assert.Null(AnswerInput("Ignored", False))
    End Sub

    <Fact>
    Public Sub SystemMenuWithoutUser32AddsNothingAndDoesNotFail()
        Using form As New Form With {.ShowInTaskbar = False}, menu As New SystemMenu
            form.Show()
            ' The only checks are that assigning Form does not throw and that the form's TopMost
            ' stays False.
            menu.Form = form
            Assert.False(form.TopMost)
            form.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Keeps the message loop running for about the given time so that timers inside controls can
    ''' tick; the 10 ms sleep avoids spinning between passes.
    ''' </summary>
    Private Shared Sub Pump(milliseconds As Integer)
        Dim until As Date = Date.Now.AddMilliseconds(milliseconds)
        While Date.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    <Fact>
    Public Sub ScrollLabelScrollsOnlyTextTallerThanItself()
        Using form As New Form With {.ShowInTaskbar = False},
              label As New ScrollLabel With {.Size = New Size(150, 60), .BackColor = Color.White, .ForeColor = Color.Black,
                                             .StartFadeOutColor = Color.White, .EndFadeOutColor = Color.White}
            form.Controls.Add(label)
            form.Show()
            ' Two texts: one line that fits in 60 pixels and 30 lines that cannot; each is
            ' rendered, the loop is pumped for 400 ms, and the label is rendered again.
            For Each text As String In {"Short", String.Join(vbCrLf, Enumerable.Range(1, 30).Select(Function(i) "Line " & i))}
                label.Text = text
                Dim before As Bitmap = Render(label)
                Pump(400)
                Dim after As Bitmap = Render(label)
                Dim moved As Boolean = False
                For y As Integer = 0 To label.Height - 1
                    For x As Integer = 0 To label.Width - 1
                        ' Any pixel that differs between the two captures counts as movement.
                        If before.GetPixel(x, y).ToArgb <> after.GetPixel(x, y).ToArgb Then moved = True
                    Next
                Next
                ' Movement is expected only for the 30-line text; the short text must stay still.
                Assert.Equal(text <> "Short", moved)
            Next
            form.Close()
        End Using
    End Sub

    <Fact>
    Public Sub ComboBoxExShowsCueBannerWhileNothingIsSelected()
        Using form As New Form With {.ShowInTaskbar = False},
              combo As New ComboBoxEx With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 200, .BackColor = Color.White,
                                            .CueBanner = "Select an optional icon for this category..."}
            form.Controls.Add(combo)
            form.Show()
            ' An item exists but none is selected, so the cue banner is expected to be painted.
            combo.Items.Add("Folder", Nothing)
            Using bmp As Bitmap = Render(combo)
                Dim grey As Integer = 0
                ' Scans columns 0 to 150 over the full height for pixels exactly in
                ' SystemColors.GrayText; a single such pixel is enough to pass.
                For x As Integer = 0 To 150
                    For y As Integer = 0 To combo.Height - 1
                        If bmp.GetPixel(x, y).ToArgb = SystemColors.GrayText.ToArgb Then grey += 1
                    Next
                Next
                Assert.True(grey > 0)
            End Using
            form.Close()
        End Using
    End Sub

    <Fact>
    Public Sub GetFullPathJoinsNamedParents()
        Using form As New Form With {.Name = "Main"}
            Dim split As New SplitContainer With {.Name = "split"}
            Dim list As New System.Windows.Forms.ListView With {.Name = "lvwItems"}
            split.Panel2.Controls.Add(list)
            form.Controls.Add(split)
            ' Names are joined with dots from the outermost parent down; split.Panel2 has no Name
            ' and does not appear, so the result has three parts.
            Assert.Equal("Main.split.lvwItems", list.GetFullPath)
        End Using
    End Sub

    <Fact>
    Public Sub EmptinessOfStringsAndCollections()
        ' Nothing and "" both count as empty, and the extension accepts a Nothing string without
        ' throwing.
        Assert.True(CStr(Nothing).IsEmpty)
        Assert.True("".IsEmpty)
        Assert.True("x".IsNotEmpty)
        ' The collection overload goes by item count: empty is True, one item is False.
        Assert.True(New List(Of Integer)().IsEmpty)
        Assert.False(New List(Of Integer)({1}).IsEmpty)
    End Sub

End Class
