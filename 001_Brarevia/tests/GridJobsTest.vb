Public Class GridJobsTest

    <Fact>
    Public Sub ADataGridIsPagedAcrossItsColumnsThenDownItsRows()
        Host.Run(
            Sub()
                Dim pages As Integer()() = Host.PagePixels(BoundGrid(Table(12, 120)))
                Assert.Equal(6, pages.Length)
                Dim lastColumns As DataTable = Table(12, 120)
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
                Dim plain As Integer()() = Host.PagePixels(New DataGridView With {.DataSource = Table(3, 60), .AllowUserToAddRows = False})
                Dim data As DataTable = Table(4, 60)
                data.Columns("Col3").SetOrdinal(0)
                data.Rows.InsertAt(data.NewRow(), 7)
                Dim grid As New DataGridView With {.DataSource = data}
                Assert.Equal(plain, Host.PagePixels(grid, setup:=
                    Sub(preview)
                        grid.Columns("Col3").Visible = False
                        grid.Rows(7).Visible = False
                    End Sub))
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
                Assert.Equal(Host.PagePixels(BoundGrid(withText, "(none)")), Host.PagePixels(BoundGrid(withNull, "(none)")))
            End Sub)
    End Sub

    <Fact>
    Public Sub CheckBoxCellsPrintCheckedForTrueNonZeroAndNumericTextsOnly()
        Host.Run(
            Sub()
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
                    Dim failure As Exception = Record.Exception(Function() host.Preview.DocumentPreview(grid))
                    Assert.Equal("The DataMember of the DataGrid names no table of its DataSet.", failure.Message)
                End Using
            End Sub)
    End Sub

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

    Private Shared Function BoundGrid(ByVal table As DataTable, Optional ByVal nullText As String = Nothing) As DataGrid
        Dim data As New DataSet()
        data.Tables.Add(table)
        Dim grid As New DataGrid()
        If nullText IsNot Nothing Then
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
            grid.Rows(grid.Rows.Add()).Cells(0).Value = value
        Next
        Return grid
    End Function

End Class
