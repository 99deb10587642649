''' <summary>
''' Previews a Form and a RichTextBox through Host and prints a RichTextBox to a PDF, checking the
''' page count, the page orientation and where ink appears on the rendered pages. Inked, the area
''' test, is shared with the list and tree tests.
''' </summary>
Public Class WindowAndTextJobsTest

    <Fact>
    Public Sub APreviewOfAFormShowsTheWindowOnOnePageTurnedToItsShape()
        Host.Run(
            Sub()
                Using host As New Host(), wide As New Form With {.BackColor = Color.Magenta, .Size = New Size(600, 300), .StartPosition = FormStartPosition.Manual, .Location = New Point(300, 300)}
                    wide.Show()
                    ' Lets the shown form handle its pending messages before it is previewed.
                    Application.DoEvents()
                    Assert.True(host.Preview.DocumentPreview(wide))
                    Assert.Equal(1, host.Preview.PrinterSettings.MaximumPage)
                    Assert.True(host.PreviewControl.Document.DefaultPageSettings.Landscape)
                    Dim page As New Bitmap(host.RenderPages().Single())
                    ' Mono keeps the page image upright; the area drawn on turns.
                    Assert.True(host.PrintedPages.Last().MarginBounds.Width > host.PrintedPages.Last().MarginBounds.Height)
                    ' This pixel lies half the form's width and height past the page offsets (45,
                    ' 45 + 10), inside the magenta window image.
                    Assert.Equal(Color.Magenta.ToArgb(), page.GetPixel(45 + 300, 45 + 10 + 150).ToArgb())
                    ' After resizing, the form is taller than it is wide, so a new preview must
                    ' turn the page to portrait.
                    wide.Size = New Size(300, 600)
                    Application.DoEvents()
                    host.Preview.DocumentPreview(wide)
                    Assert.False(host.PreviewControl.Document.DefaultPageSettings.Landscape)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub APreviewOfARichTextBoxIsOnePageWithHeaderAndPageNumber()
        Host.Run(
            Sub()
                Dim text As New RichTextBox With {.Text = "Rich text" & vbLf & "second line"}
                Using host As New Host(text)
                    host.Preview.PageHeaderText = "Header"
                    Assert.True(host.Preview.DocumentPreview(text))
                    Assert.Equal(1, host.Preview.PrinterSettings.MaximumPage)
                    Dim page As New Bitmap(host.RenderPages().Single())
                    ' The header is looked for in a 20-pixel band at the top margin of 45; the
                    ' page number is looked for in the right half of the page, 65 pixels above the
                    ' bottom.
                    Assert.True(Inked(page, New Rectangle(45, 45, page.Width - 90, 20)), "header")
                    Assert.True(Inked(page, New Rectangle(page.Width \ 2, page.Height - 65, page.Width \ 2 - 45, 20)), "page number")
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub PrintOfARichTextBoxGivesOnePage()
        Host.Run(
            Sub()
                Dim text As New RichTextBox With {.Text = "Rich text"}
                Using host As New Host(text)
                    Assert.Equal(1, Printer.PageCount(Printer.PrintedPdf(Sub() host.Preview.DocumentPrint(text, False))))
                End Using
            End Sub)
    End Sub

    ''' <summary>Whether anything but white was drawn in the area.</summary>
    Friend Shared Function Inked(ByVal page As Bitmap, ByVal area As Rectangle) As Boolean
        For y As Integer = area.Top To area.Bottom - 1
            For x As Integer = area.Left To area.Right - 1
                ' Any pixel with brightness below 0.7 counts as ink and ends the scan, so pale
                ' pixels do not count. An empty area returns False.
                If page.GetPixel(x, y).GetBrightness() < 0.7 Then Return True
            Next
        Next
        Return False
    End Function

End Class
