''' <summary>
''' Tests how PrintPreview pages and draws DataGrid and DataGridView sources. Each test runs its
''' body through Host.Run, and most build two sources that should print alike and compare the page
''' pixel arrays from Host.PagePixels, so a check proves two layouts match rather than fixing exact
''' images. Table makes the data, BoundGrid binds it to a DataGrid through a DataSet, and
''' CheckBoxGrid and InkedLines build small DataGridViews for the checkbox and wrapping cases.
''' </summary>
Public Class GridJobsTest

    <Fact>
    Public Sub ADataGridIsPagedAcrossItsColumnsThenDownItsRows()
        Host.Run(
            Sub()
                ' Twelve columns by 120 rows must give six pages.
                Dim pages As Integer()() = Host.PagePixels(BoundGrid(Table(12, 120)))
                Assert.Equal(6, pages.Length)
                ' A fresh table is built because a DataTable already added to one DataSet cannot
                ' be added to another, and BoundGrid adds it to a new one.
                Dim lastColumns As DataTable = Table(12, 120)
                ' Removing index 0 nine times drops Col0 to Col8 and leaves Col9 to Col11. Page 1
                ' of the full grid must equal page 0 of that grid, so the second page holds the
                ' last columns of the first rows.
                For column As Integer = 0 To 8
                    lastColumns.Columns.RemoveAt(0)
                Next
                Assert.Equal(Host.PagePixels(BoundGrid(lastColumns))(0), pages(1))
            End Sub)
    End Sub

    <Fact>
    Public Sub ADataGridViewWithColumnsWiderThanHalfThePageHasAPageForEachColumn()
        Host.Run(
            Sub()
                Dim grid As New DataGridView With {.DataSource = Table(3, 5)}
                Using host As New Host(grid)
                    For Each column As DataGridViewColumn In grid.Columns
                        ' Every column is set 400 wide, and three pages are expected, one for each
                        ' column.
                        column.Width = 400
                    Next
                    host.Preview.DocumentPreview(grid)
                    Assert.Equal(3, host.Preview.PrinterSettings.MaximumPage)
                    Assert.Equal(3, host.RenderPages().Length)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub HiddenColumnsAndRowsAndTheNewEntryRowTakeNoRoom()
        Host.Run(
            Sub()
                ' This is the reference: three visible columns and 60 rows, with no new-entry row.
                Dim plain As Integer()() = Host.PagePixels(New DataGridView With {.DataSource = Table(3, 60), .AllowUserToAddRows = False})
                Dim data As DataTable = Table(4, 60)
                ' SetOrdinal moves the column that will be hidden to the front, and InsertAt puts
                ' an empty row at index 7. The other rows then line up with the reference once
                ' both are hidden.
                data.Columns("Col3").SetOrdinal(0)
                data.Rows.InsertAt(data.NewRow(), 7)
                Dim grid As New DataGridView With {.DataSource = data}
                Assert.Equal(plain, Host.PagePixels(grid, setup:=
                    Sub(preview)
                        ' The hiding is done in setup, after the host form has shown and bound the
                        ' grid, so the generated columns and rows exist.
                        grid.Columns("Col3").Visible = False
                        grid.Rows(7).Visible = False
                    End Sub))
                ' A hidden last column ends each page on the row the shown columns end on.
                Dim tallAndShort As Action(Of DataGridView) =
                    Sub(view)
                        For row As Integer = 0 To view.Rows.Count - 1
                            ' Even rows are 10 high and odd rows 200, so pages break between rows
                            ' of uneven height.
                            view.Rows(row).Height = If(row Mod 2 = 0, 10, 200)
                        Next
                    End Sub
                Dim shown As New DataGridView With {.DataSource = Table(1, 60), .AllowUserToAddRows = False}
                Dim withHidden As New DataGridView With {.DataSource = Table(2, 60), .AllowUserToAddRows = False}
                Assert.Equal(Host.PagePixels(shown, setup:=Sub(preview) tallAndShort(shown)), Host.PagePixels(withHidden, setup:=
                    Sub(preview)
                        tallAndShort(withHidden)
                        withHidden.Columns(1).Visible = False
                    End Sub))
            End Sub)
    End Sub

    <Fact>
    Public Sub ARowTallerOrAColumnWiderThanThePageGetsAPageOfItsOwn()
        Host.Run(
            Sub()
                Dim grid As DataGridView = PrintJobsTest.ColouredRows(3)
                Using host As New Host(grid)
                    ' At 2000 pixels, row 1 is taller than a page. Reading each page's first row
                    ' must give 0, 1, 2, one row per page.
                    grid.Rows(1).Height = 2000
                    host.Preview.DocumentPreview(grid)
                    Assert.Equal(3, host.Preview.PrinterSettings.MaximumPage)
                    Assert.Equal({0, 1, 2}, host.RenderPages().Select(Function(page) PrintJobsTest.FirstRowCode(New Bitmap(page))))
                End Using
                Dim wide As DataGridView = PrintJobsTest.ColouredColumns(900, 100)
                Using host As New Host(wide)
                    host.Preview.DocumentPreview(wide)
                    Assert.Equal(2, host.Preview.PrinterSettings.MaximumPage)
                    Assert.Equal({0, 1}, host.RenderPages().Select(Function(page) PrintJobsTest.FirstRowCode(New Bitmap(page))))
                    ' With headers switched on, every page must carry ink in the two-pixel strip
                    ' at x 45, y 55, so the header repeats on each page.
                    wide.ColumnHeadersVisible = True
                    host.Preview.DocumentPreview(wide)
                    Assert.All(host.RenderPages(), Sub(page) Assert.True(WindowAndTextJobsTest.Inked(New Bitmap(page), New Rectangle(45, 55, 90, 2)), "header"))
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub HeaderAndCellTextsWrapWhenTheGridStyleSaysSo()
        Host.Run(
            Sub()
                Dim wrapped As Integer() = InkedLines(DataGridViewTriState.True)
                Dim unwrapped As Integer() = InkedLines(DataGridViewTriState.False)
                ' A wrapped header or cell must ink more than twice as many pixel lines as the
                ' same text left on one line.
                Assert.True(wrapped(0) > 2 * unwrapped(0), "header")
                Assert.True(wrapped(1) > 2 * unwrapped(1), "cell")
            End Sub)
    End Sub

    <Fact>
    Public Sub ADBNullCellPrintsTheColumnStylesNullText()
        Host.Run(
            Sub()
                Dim withNull As DataTable = Table(2, 3)
                withNull.Rows(1)(1) = DBNull.Value
                Dim withText As DataTable = Table(2, 3)
                withText.Rows(1)(1) = "(none)"
                ' A DBNull cell must print exactly like a cell holding the column style's
                ' NullText.
                Assert.Equal(Host.PagePixels(BoundGrid(withText, "(none)")), Host.PagePixels(BoundGrid(withNull, "(none)")))
            End Sub)
    End Sub

    <Fact>
    Public Sub CheckBoxCellsPrintCheckedForTrueNonZeroAndNumericTextsOnly()
        Host.Run(
            Sub()
                ' The values pair up in order: "5" and "TRUE" match True, "abc", "0" and DBNull
                ' match False, and "2 pcs" matches True. Passing False keeps both grids off the
                ' host form.
                Assert.Equal(Host.PagePixels(CheckBoxGrid(True, False, True, False, False, True), False),
                             Host.PagePixels(CheckBoxGrid("5", "abc", "TRUE", "0", DBNull.Value, "2 pcs"), False))
            End Sub)
    End Sub

    <Fact>
    Public Sub ADataGridWhoseDataMemberNamesNoTableRaisesTheMessage()
        Host.Run(
            Sub()
                Dim data As New DataSet()
                data.Tables.Add(Table(2, 3))
                Dim grid As New DataGrid With {.DataSource = data}
                Using host As New Host(grid)
                    ' The DataSet is set as DataSource with no DataMember, so DocumentPreview must
                    ' raise this exact message.
                    Dim failure As Exception = Record.Exception(Function() host.Preview.DocumentPreview(grid))
                    Assert.Equal("The DataMember of the DataGrid names no table of its DataSet.", failure.Message)
                End Using
            End Sub)
    End Sub

    ''' <summary>
    ''' The pixel lines with ink in the header and in the first cell of a one-column grid whose
    ''' long texts have the given wrap mode.
    ''' </summary>
    Private Shared Function InkedLines(ByVal wrap As DataGridViewTriState) As Integer()
        ' The header and the single row are each 60 high and the column is 80 wide, so the
        ' 30-letter text cannot fit on one line.
        Dim grid As New DataGridView With {.AllowUserToAddRows = False, .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.EnableResizing, .ColumnHeadersHeight = 60}
        grid.Columns.Add("c", "alpha beta gamma delta epsilon")
        grid.Columns(0).Width = 80
        grid.ColumnHeadersDefaultCellStyle.WrapMode = wrap
        grid.DefaultCellStyle.WrapMode = wrap
        grid.RowTemplate.Height = 60
        grid.Rows.Add("alpha beta gamma delta epsilon")
        Dim page As Integer() = Host.PagePixels(grid)(0)
        Dim lines As Integer() = {0, 0}
        ' The scan runs y from 57 to 173, inside the 120 pixels of header plus row that start at
        ' page y 55. Lines with y below 115 count for the header and the rest for the cell.
        For y As Integer = 55 + 2 To 55 + 120 - 2
            ' Pixels are ARGB values stored row by row, 827 to a row. A line counts as inked when
            ' any of the 76 pixels from x 47 has brightness under 0.5.
            If Enumerable.Range(45 + 2, 76).Any(Function(x) Color.FromArgb(page(y * 827 + x)).GetBrightness() < 0.5) Then
                lines(If(y < 55 + 60, 0, 1)) += 1
            End If
        Next
        Return lines
    End Function

    ''' <summary>
    ''' Columns are named Col0, Col1 and so on, with no type given, and the table is named Data.
    ''' Each cell holds text such as "r2c1" for row 2, column 1.
    ''' </summary>
    Friend Shared Function Table(ByVal columns As Integer, ByVal rows As Integer) As DataTable
        Dim result As New DataTable("Data")
        For column As Integer = 0 To columns - 1
            result.Columns.Add("Col" & column)
        Next
        For row As Integer = 0 To rows - 1
            result.Rows.Add(Enumerable.Range(0, columns).Select(Function(column) CObj("r" & row & "c" & column)).ToArray())
        Next
        Return result
    End Function

    ''' <summary>
    ''' SetDataBinding uses the table name as data member, so the grid shows that table directly.
    ''' </summary>
    Private Shared Function BoundGrid(ByVal table As DataTable, Optional ByVal nullText As String = Nothing) As DataGrid
        Dim data As New DataSet()
        data.Tables.Add(table)
        Dim grid As New DataGrid()
        If nullText IsNot Nothing Then
            ' Only when null text is given does the grid get a style, with one 100-wide text
            ' column per data column and NullText set. Otherwise DataGrid builds its default
            ' columns.
            Dim style As New DataGridTableStyle With {.MappingName = table.TableName}
            For Each column As DataColumn In table.Columns
                style.GridColumnStyles.Add(New DataGridTextBoxColumn With {.MappingName = column.ColumnName, .HeaderText = column.ColumnName, .NullText = nullText, .Width = 100})
            Next
            grid.TableStyles.Add(style)
        End If
        grid.SetDataBinding(data, table.TableName)
        Return grid
    End Function

    Private Shared Function CheckBoxGrid(ParamArray ByVal values As Object()) As DataGridView
        Dim grid As New DataGridView With {.AllowUserToAddRows = False}
        grid.Columns.Add(New DataGridViewCheckBoxColumn())
        For Each value As Object In values
            ' Rows.Add returns the new row's index. The value is stored unconverted, so the print
            ' code decides how to read it.
            grid.Rows(grid.Rows.Add()).Cells(0).Value = value
        Next
        Return grid
    End Function

End Class
