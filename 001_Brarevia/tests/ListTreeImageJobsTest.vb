''' <summary>
''' Previews a CheckedListBox, a ListView, TreeViews and a multi-frame image through Host, then
''' probes the rendered page bitmaps at fixed pixel offsets. Rows are located from a top of 55, the
''' first-row top that PageTextsTest asserts as 45 + 10 with default margins, and from a left edge
''' near x 47. Areas are tested for ink with WindowAndTextJobsTest.Inked, and tree pages are
''' compared whole through Host.PagePixels.
''' </summary>
Public Class ListTreeImageJobsTest

    <Fact>
    Public Sub ACheckedListBoxPrintsEachItemWithItsCheckState()
        Host.Run(
            Sub()
                Dim list As New CheckedListBox()
                For i As Integer = 0 To 99
                    list.Items.Add("Item " & i, i Mod 2 = 0)
                Next
                Using host As New Host(list)
                    host.Preview.DocumentPreview(list)
                    Dim pages As Image() = host.RenderPages()
                    Assert.True(pages.Length > 1)
                    Assert.Equal(host.Preview.PrinterSettings.MaximumPage, pages.Length)
                    Dim first As New Bitmap(pages(0))
                    For row As Integer = 0 To 3
                        ' Each box is 7 by 6 pixels at x 51, centred vertically on one of the
                        ' first four rows; for example, with an ItemHeight of 13, row 1 gives a
                        ' top of 55 + 13 + 6 - 3 = 71. Items with an even index were added
                        ' checked, so rows 0 and 2 must show ink and rows 1 and 3 must not.
                        Dim box As New Rectangle(51, 55 + row * list.ItemHeight + list.ItemHeight \ 2 - 3, 7, 6)
                        Assert.Equal(row Mod 2 = 0, WindowAndTextJobsTest.Inked(first, box))
                    Next
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub AListViewIsSwitchedToDetailsAndPrintedUnderItsColumnHeaders()
        Host.Run(
            Sub()
                Dim view As New ListView With {.View = System.Windows.Forms.View.List}
                view.Columns.Add("Name", 120)
                view.Columns.Add("Value", 80)
                For i As Integer = 0 To 99
                    Dim item As ListViewItem = view.Items.Add("Row " & i)
                    If i <> 3 Then item.SubItems.Add("v" & i)
                Next
                Using host As New Host(view)
                    host.Preview.DocumentPreview(view)
                    ' DocumentPreview itself has switched the view from List to Details, as this
                    ' assertion records.
                    Assert.Equal(System.Windows.Forms.View.Details, view.View)
                    Dim pages As Image() = host.RenderPages()
                    Assert.True(pages.Length > 1)
                    Assert.Equal(host.Preview.PrinterSettings.MaximumPage, pages.Length)
                    Dim first As New Bitmap(pages(0))
                    Assert.True(WindowAndTextJobsTest.Inked(first, New Rectangle(47, 57, 40, 10)), "column header")
                    ' Each text prints in its own cell; row 3 has no subitem, so its Value cell prints blank.
                    Assert.False(WindowAndTextJobsTest.Inked(first, New Rectangle(0, 0, first.Width, 55)), "text above the header")
                    ' The header band is taken as 1.2 times the font height, truncated by CInt,
                    ' and every row as tall as item 0's rectangle, so row i starts at 55 + header
                    ' + i * row.
                    Dim header As Integer = CInt(view.Font.Height * 1.2)
                    Dim row As Integer = view.GetItemRect(0).Height
                    For i As Integer = 0 To 19
                        Dim top As Integer = 55 + header + i * row
                        ' The two boxes are inset at least a pixel inside the 120- and 80-pixel
                        ' columns beginning at x 47, so lines between cells are not counted as
                        ' ink.
                        Assert.True(WindowAndTextJobsTest.Inked(first, New Rectangle(47, top + 1, 116, row - 2)), "Row " & i)
                        Assert.Equal(i <> 3, WindowAndTextJobsTest.Inked(first, New Rectangle(167, top + 1, 76, row - 2)))
                    Next
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub ATreeNodePrintsItsOwnBackAndForeColourWithOrWithoutAFontOfItsOwn()
        Host.Run(
            Sub()
                Dim tree As New TreeView With {.BackColor = Color.Yellow, .ShowLines = False, .ShowRootLines = False}
                tree.Nodes.Add(New TreeNode("Back") With {.BackColor = Color.Lime})
                tree.Nodes.Add(New TreeNode("Fore") With {.ForeColor = Color.Red})
                ' This node carries a bold font of its own. Its band must still show the tree's
                ' yellow background and no white, and the two nodes above it must show their own
                ' lime back colour and red fore colour.
                tree.Nodes.Add(New TreeNode("Font") With {.ForeColor = Color.Blue, .NodeFont = New Font(tree.Font, FontStyle.Bold)})
                Dim colours As New List(Of HashSet(Of Integer))
                Using host As New Host(tree)
                    host.Preview.DocumentPreview(tree)
                    Dim page As New Bitmap(host.RenderPages()(0))
                    For Each node As TreeNode In tree.Nodes
                        Dim seen As New HashSet(Of Integer)
                        ' Collects the distinct ARGB values across each node's Bounds, shifted
                        ' down by 55 and spanning x 47 to 400, one pixel inside the top and bottom
                        ' edges so the neighbouring rows stay out.
                        For y As Integer = 55 + node.Bounds.Top + 1 To 55 + node.Bounds.Bottom - 2
                            For x As Integer = 47 To 400
                                seen.Add(page.GetPixel(x, y).ToArgb())
                            Next
                        Next
                        colours.Add(seen)
                    Next
                End Using
                Assert.Contains(Color.Lime.ToArgb(), colours(0))
                Assert.Contains(Color.Red.ToArgb(), colours(1))
                Assert.Contains(Color.Yellow.ToArgb(), colours(2))
                Assert.DoesNotContain(Color.White.ToArgb(), colours(2))
            End Sub)
    End Sub

    <Fact>
    Public Sub ATreeViewPrintsOnlyTheRowsUnderExpandedNodes()
        Host.Run(
            Sub()
                Dim withHidden As TreeView = Tree(True)
                ' The setup expands node 1 before paging. The tree whose other nodes hold
                ' collapsed children must fit on one page and match the tree without them pixel
                ' for pixel, so collapsed children take no rows.
                Dim pages As Integer()() = Host.PagePixels(withHidden, setup:=Sub(preview) withHidden.Nodes(1).Expand())
                Assert.Single(pages)
                Dim withoutHidden As TreeView = Tree(False)
                Assert.Equal(Host.PagePixels(withoutHidden, setup:=Sub(preview) withoutHidden.Nodes(1).Expand()), pages)
            End Sub)
    End Sub

    <Fact>
    Public Sub AnImageGivesOnePagePerFrameTurnedToItsShape()
        Host.Run(
            Sub()
                Using host As New Host(), image As Image = Image.FromFile("frames.tif")
                    host.Preview.DocumentPreview(image)
                    Assert.Equal(3, host.Preview.PrinterSettings.MaximumPage)
                    Dim pages As Image() = host.RenderPages()
                    ' The test expects three pages, one per frame of frames.tif, and expects pixel
                    ' (145, 155) to read red, lime and blue in turn; because of the frame's shape,
                    ' the page settings must end up landscape.
                    Assert.Equal({Color.Red.ToArgb(), Color.Lime.ToArgb(), Color.Blue.ToArgb()}, pages.Select(Function(page) New Bitmap(page).GetPixel(145, 155).ToArgb()))
                    Assert.True(host.PreviewControl.Document.DefaultPageSettings.Landscape)
                End Using
            End Sub)
    End Sub

    ''' <summary>Ten root nodes, the second expanded over three children; the others have hidden children or none.</summary>
    Private Shared Function Tree(ByVal hiddenChildren As Boolean) As TreeView
        Dim result As New TreeView()
        For i As Integer = 0 To 9
            Dim node As TreeNode = result.Nodes.Add("Node " & i)
            ' Node 1 always gets children, so once it is expanded both variants show the same
            ' visible rows.
            If hiddenChildren OrElse i = 1 Then
                For j As Integer = 0 To 2
                    node.Nodes.Add("Child " & j)
                Next
            End If
        Next
        Return result
    End Function

End Class
