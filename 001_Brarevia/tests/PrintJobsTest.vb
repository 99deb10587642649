''' <summary>
''' Tests printing through PrintPreview.DocumentPrint and the print button. Output is captured as a
''' PDF with Printer.PrintedPdf, which the tests expect to return Nothing when nothing printed, and
''' the PDF is checked by page count or by the colour code of the first row on a page. ColouredRows
''' and ColouredColumns paint each row or column in a colour from CodeColour, and FirstRowCode reads
''' that colour back as an index. A page range is chosen in the print dialog through Host.OnDialog,
''' which ChoosePages fills in and accepts.
''' </summary>
Public Class PrintJobsTest

    <Fact>
    Public Sub DocumentPrintWithoutDialogPrintsEveryPage()
        Host.Run(
            Sub()
                Dim list As ListBox = Host.ListOf(150)
                Using host As New Host(list)
                    Dim events As New List(Of String)
                    AddHandler host.Preview.BeginPrint, Sub(e) events.Add("begin")
                    AddHandler host.Preview.EndPrint, Sub(e) events.Add("end")
                    Dim printed As Boolean
                    ' Cleared here so that afterwards the list holds only the pages of this print.
                    host.PrintedPages.Clear()
                    Dim pdf As String = Printer.PrintedPdf(Sub() printed = host.Preview.DocumentPrint(list, False))
                    Dim pages As Integer = host.Preview.PrinterSettings.MaximumPage
                    Assert.True(printed)
                    Assert.True(pages > 1)
                    Assert.Equal(pages, Printer.PageCount(pdf))
                    ' Exactly one begin and one end event must be raised, and in that order.
                    Assert.Equal({"begin", "end"}, events)
                    Assert.Equal(pages, host.PrintedPages.Count)
                    Assert.True(host.Preview.PrintStarted AndAlso host.Preview.PrintFinished)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub PagesChosenInTheDialogPrintAsThePreviewShowsThem()
        Host.Run(
            Sub()
                Dim grid As DataGridView = ColouredRows(300)
                Using host As New Host(grid)
                    ' Mono's PageSettings.Bounds leaves out the margins, which the paging takes off
                    ' again; without margins Mono pages as WinForms does.
                    host.Preview.PageMargins = New Margins(0, 0, 0, 0)
                    host.Preview.DocumentPreview(grid)
                    ' Records which row starts preview page 2, so the printed pages 2 to 3 can be
                    ' checked against it.
                    Dim previewPage2 As Integer = FirstRowCode(New Bitmap(host.RenderPages()(1)))
                    ' The preview draws its pages before the dialog opens, as on screen.
                    host.Preview.DocumentPreview(grid)
                    host.ShowPages()
                    ' Answers the print dialog by selecting the page range 2 to 3 and accepting.
                    host.OnDialog = Sub(dialog) ChoosePages(dialog, 2, 3)
                    Dim pdf As String = Printer.PrintedPdf(Sub() host.Preview.DocumentPrint(grid))
                    Assert.Equal(2, Printer.PageCount(pdf))
                    ' The first page of the PDF must start with the same row code that preview
                    ' page 2 showed.
                    Assert.Equal(previewPage2, FirstRowCode(Printer.Page(pdf, 1)))
                End Using
                ' Columns of differing widths: the second page starts on the column the preview
                ' shows first on it.
                Dim columns As DataGridView = ColouredColumns(400, 100, 100, 100, 400, 100, 100, 100)
                Using host As New Host(columns)
                    host.Preview.PageMargins = New Margins(0, 0, 0, 0)
                    host.Preview.DocumentPreview(columns)
                    Assert.Equal(4, FirstRowCode(New Bitmap(host.RenderPages()(1))))
                    host.Preview.DocumentPreview(columns)
                    host.ShowPages()
                    host.OnDialog = Sub(dialog) ChoosePages(dialog, 2, 2)
                    Assert.Equal(4, FirstRowCode(Printer.Page(Printer.PrintedPdf(Sub() host.Preview.DocumentPrint(columns)), 1)))
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub PrintButtonPrintsWhenTheDialogIsAcceptedAndNothingWhenCancelled()
        Host.Run(
            Sub()
                Using host As Host = Host.OfList(20)
                    Dim print As ToolStripItem = host.Tool("btnPrint")
                    host.OnDialog = Sub(dialog) dialog.CancelButton.PerformClick()
                    ' With a cancelled dialog, nothing must be printed within the wait of 5; with
                    ' an accepted dialog, 20 items must print on one page.
                    Assert.Null(Printer.PrintedPdf(Sub() print.PerformClick(), 5))
                    host.OnDialog = Sub(dialog) dialog.AcceptButton.PerformClick()
                    Assert.Equal(1, Printer.PageCount(Printer.PrintedPdf(Sub() print.PerformClick())))
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub AnUnsupportedObjectRaisesItsErrorAndPrintsNothing()
        Host.Run(
            Sub()
                Using host As New Host()
                    Dim failure As Exception = Nothing
                    ' Record.Exception keeps the error from escaping the print action, so the test
                    ' can assert its message and that no PDF appeared.
                    Dim pdf As String = Printer.PrintedPdf(Sub() failure = Record.Exception(Function() host.Preview.DocumentPrint(New Object(), False)), 5)
                    Assert.Equal("2587", failure.Message)
                    Assert.Null(pdf)
                End Using
            End Sub)
    End Sub

    ''' <summary>A one-column grid whose rows each have a background colour that tells their index.</summary>
    Friend Shared Function ColouredRows(ByVal count As Integer) As DataGridView
        ' With no headers and no borders, the first non-white pixel down a page belongs to a row's
        ' own fill; every row is 17 pixels high.
        Dim grid As New DataGridView With {.ColumnHeadersVisible = False, .CellBorderStyle = DataGridViewCellBorderStyle.None}
        grid.Columns.Add("c", "c")
        grid.RowTemplate.Height = 17
        grid.Rows.Add(count)
        For i As Integer = 0 To count - 1
            grid.Rows(i).DefaultCellStyle.BackColor = CodeColour(i)
        Next
        Return grid
    End Function

    ''' <summary>A grid of one row whose columns have the given widths and a background colour that tells their index.</summary>
    Friend Shared Function ColouredColumns(ParamArray ByVal widths As Integer()) As DataGridView
        ' Adding new rows is turned off, so the grid holds exactly the one row added below.
        Dim grid As New DataGridView With {.ColumnHeadersVisible = False, .CellBorderStyle = DataGridViewCellBorderStyle.None, .AllowUserToAddRows = False}
        For i As Integer = 0 To widths.Length - 1
            grid.Columns.Add("c" & i, "c" & i)
            grid.Columns(i).Width = widths(i)
            grid.Columns(i).DefaultCellStyle.BackColor = CodeColour(i)
        Next
        grid.Rows.Add()
        Return grid
    End Function

    ''' <summary>The colour that FirstRowCode reads back as the index modulo 64.</summary>
    Private Shared Function CodeColour(ByVal index As Integer) As Color
        ' Writes the index in base 4, in steps of 64: R holds the lowest digit, G the next and B
        ' the third. For example, 37 gives R 64, G 64 and B 128; codes repeat every 64, and index
        ' 0 is black.
        Return Color.FromArgb((index Mod 4) * 64, (index \ 4 Mod 4) * 64, (index \ 16 Mod 4) * 64)
    End Function

    ''' <summary>The colour code (row index modulo 64) of the first row drawn on a page.</summary>
    Friend Shared Function FirstRowCode(ByVal page As Bitmap) As Integer
        ' Samples the column at a tenth of the page width and skips pixels whose three channels
        ' are all above 230.
        Dim x As Integer = page.Width \ 10
        Dim y As Integer = 0
        While page.GetPixel(x, y).R > 230 AndAlso page.GetPixel(x, y).G > 230 AndAlso page.GetPixel(x, y).B > 230
            y += 1
        End While
        ' Reads two pixels below the first coloured pixel, away from the row's edge. Each channel
        ' is divided by 64 and rounded, so (64, 64, 128) decodes as 1 + 4 + 32 = 37.
        Dim colour As Color = page.GetPixel(x, y + 2)
        Return CInt(colour.R / 64) + 4 * CInt(colour.G / 64) + 16 * CInt(colour.B / 64)
    End Function

    Private Shared Sub ChoosePages(ByVal dialog As Form, ByVal first As Integer, ByVal last As Integer)
        ' Finds the "Print range" group and ticks "Pa&ges". The first and last TextBox in the
        ' group's control order receive the range, and then the dialog is accepted.
        Dim range As Control = dialog.Controls.OfType(Of GroupBox)().First(Function(g) g.Text = "Print range")
        range.Controls.OfType(Of RadioButton)().First(Function(r) r.Text = "Pa&ges").Checked = True
        range.Controls.OfType(Of TextBox)().First().Text = first.ToString()
        range.Controls.OfType(Of TextBox)().Last().Text = last.ToString()
        dialog.AcceptButton.PerformClick()
    End Sub

End Class
