' Reads printable data and column layout from whichever Windows Forms control is held in
' _contentControl, so the print preview can draw it as rows and columns. Every method branches on
' the runtime type of _contentControl. CheckedListBox is always tested before ListBox because it
' derives from ListBox and would otherwise take the plain list branch. DataGrid lookups go through
' GetDataTableIndex and FindTableStyle, and TreeView rows go through FindNodeAtRow, whose Nothing
' result is treated as an empty row. GetColumnType decides whether GetCellValue converts a value
' to Boolean, GetColumnWidth decides IsColumnVisible, and _printableWidth supplies the width for
' controls without columns.
Namespace Brarevia.NetPrint
Partial Public Class PrintPreview
    Inherits System.Windows.Forms.UserControl

#Region "Variables"
#End Region


#Region "Private methods"

    ''' <summary>
    ''' Returns the printable text of a cell. Row and column indexes go straight to the control's
    ''' collections, which throw when out of range. The result is an empty string for null values, a
    ''' DataGrid DBNull without a table style, a missing tree node or an unsupported control.
    ''' </summary>
    Private Function GetCellValueText(ByVal iRow As Integer, ByVal iColumn As Integer) As String
        Dim strBuffer As String = ""

        If TypeOf _contentControl Is DataGrid Then
            Dim i As Integer = 0, dgGrid As DataGrid, dgtsCurrent As DataGridTableStyle = Nothing, dsData As DataSet

            i = 0

            dgGrid = _contentControl
            ' GetDataTableIndex picks which table of the bound DataSet the grid shows. On -1 the
            ' whole branch is skipped and the text stays empty, and DataSource is then read as a
            ' DataSet.
            i = GetDataTableIndex(dgGrid)

            If i <> -1 Then
                dsData = dgGrid.DataSource

                If dsData.Tables(i).Rows(iRow)(iColumn) IsNot Nothing Then
                    If Not IsDBNull(dsData.Tables(i).Rows(iRow)(iColumn)) Then
                        strBuffer = dsData.Tables(i).Rows(iRow)(iColumn).ToString
                    Else
                        ' The NullText comes from the column style at the same index as the data
                        ' column, so table styles are expected to list their columns in the
                        ' table's order.
                        dgtsCurrent = FindTableStyle(dgGrid)
                        If dgtsCurrent IsNot Nothing Then
                            strBuffer = dgtsCurrent.GridColumnStyles.Item(iColumn).NullText
                        End If
                    End If
                End If
            End If

        ElseIf TypeOf _contentControl Is DataGridView Then
            Dim dgvData As DataGridView = _contentControl

            ' The raw Value is printed through ToString, not FormattedValue, so format strings set
            ' on cell styles do not reach the printout.
            If dgvData.Rows(iRow).Cells(iColumn).Value IsNot Nothing Then
                If Not IsDBNull(dgvData.Rows(iRow).Cells(iColumn).Value) Then
                    strBuffer = dgvData.Rows(iRow).Cells(iColumn).Value.ToString
                End If
            End If

        ElseIf TypeOf _contentControl Is CheckedListBox Then
            Dim cclData As CheckedListBox = _contentControl

            ' The text is the item object's own ToString, so a DisplayMember setting on the list
            ' is not consulted. iColumn is ignored because the list has one column.
            If cclData.Items(iRow) IsNot Nothing Then
                strBuffer = cclData.Items(iRow).ToString
            End If

        ElseIf TypeOf _contentControl Is ListBox Then
            Dim lbData As ListBox = _contentControl

            If lbData.Items(iRow) IsNot Nothing Then
                strBuffer = lbData.Items(iRow).ToString
            End If

        ElseIf TypeOf _contentControl Is ListView Then
            Dim lvwList As ListView = _contentControl

            ' A row with fewer subitems than the requested column keeps the empty text.
            If iColumn < lvwList.Items(iRow).SubItems.Count AndAlso lvwList.Items(iRow).SubItems(iColumn).Text IsNot Nothing Then
                strBuffer = lvwList.Items(iRow).SubItems(iColumn).Text
            End If

        ElseIf TypeOf _contentControl Is TreeView Then
            Dim tvwData As TreeView = _contentControl, tnData As TreeNode = Nothing

            ' iColumn is ignored for trees: each printed row is one node, found by its row index.
            tnData = FindNodeAtRow(tvwData.Nodes, iRow)
            If tnData IsNot Nothing Then
                strBuffer = tnData.Text
            End If
        End If

        Return strBuffer
    End Function


    ''' <summary>
    ''' Returns the raw object for a cell, where GetCellValueText returns its text. Check-box
    ''' sources give Booleans instead of text: a DataGridView column of kind CheckBox, a
    ''' CheckedListBox item, column 0 of a ListView with CheckBoxes, and every TreeView node.
    ''' Nothing is returned when no value is found.
    ''' </summary>
    Private Function GetCellValue(ByVal iRow As Integer, ByVal iColumn As Integer) As Object
        Dim objResult As Object = Nothing

        If TypeOf _contentControl Is DataGrid Then
            Dim i As Integer = 0, dgGrid As DataGrid, dgtsCurrent As DataGridTableStyle = Nothing, dsData As DataSet

            i = 0


            dgGrid = _contentControl
            i = GetDataTableIndex(dgGrid)

            If i <> -1 Then
                dsData = dgGrid.DataSource

                If dsData.Tables(i).Rows(iRow)(iColumn) IsNot Nothing Then
                    ' DBNull passes through unchanged here; only GetCellValueText swaps it for the
                    ' column's NullText.
                    objResult = (dsData.Tables(i).Rows(iRow)(iColumn))
                End If
            End If

        ElseIf TypeOf _contentControl Is DataGridView Then

            ' getthe value
            objResult = CType(_contentControl, DataGridView).Item(iColumn, iRow).Value

            ' now turnit into a boolean value
            If GetColumnType(iColumn) = ColumnKind.CheckBox Then

                ' Column kind CheckBox marks a check-box column, so the raw value is turned into a
                ' Boolean. Nothing or DBNull gives False. A number is True when it is nonzero
                ' after conversion to Integer, so "0" gives False and "5" gives True. The text
                ' "true" in any letter case gives True. Any other text goes through Val, so "2
                ' pcs" gives True and "abc" gives False.
                If objResult Is Nothing Or IsDBNull(objResult) Then
                    objResult = False
                Else
                    ' Numeric text is converted with CType to Integer, which rounds first, so
                    ' "0.4" gives 0 and False while "0.6" gives 1 and True.
                    If objResult.ToString.Length > 0 AndAlso IsNumeric(objResult) Then

                        'number type
                        If CType(objResult, Integer) Then
                            objResult = True
                        Else
                            objResult = False
                        End If

                    Else
                        If objResult.ToString.ToUpper = Boolean.TrueString.ToUpper Then

                            'TRUE string
                            Return True
                        Else
                            'some value string
                            If Val(objResult.ToString) Then
                                Return True
                            Else
                                Return False
                            End If
                        End If
                    End If
                End If

            End If

        ElseIf TypeOf _contentControl Is CheckedListBox Then
            ' The item's check state is returned for any iColumn. GetItemChecked also reports an
            ' Indeterminate item as True, while GetCheckState keeps the three states apart.
            objResult = CType(_contentControl, CheckedListBox).GetItemChecked(iRow)

        ElseIf TypeOf _contentControl Is ListBox Then
            Dim lbData As ListBox = _contentControl

            If lbData.Items(iRow) IsNot Nothing Then
                objResult = lbData.Items(iRow)
            End If

        ElseIf TypeOf _contentControl Is ListView Then
            Dim lvwList As ListView = _contentControl

            ' With CheckBoxes on, column 0 yields the item's Checked flag rather than its text.
            ' Every other column, and column 0 without check boxes, yields subitem text.
            If iColumn = 0 Then
                If CType(_contentControl, ListView).CheckBoxes Then
                    objResult = lvwList.Items(iRow).Checked
                Else
                    objResult = lvwList.Items(iRow).SubItems(iColumn).Text
                End If
            Else
                objResult = lvwList.Items(iRow).SubItems(iColumn).Text
            End If


        ElseIf TypeOf _contentControl Is TreeView Then
            Dim tvwData As TreeView, tnData As TreeNode = Nothing

            tvwData = _contentControl
            tnData = Nothing

            tnData = FindNodeAtRow(tvwData.Nodes, iRow)
            If tnData IsNot Nothing Then
                ' The node's Checked flag is returned even when the tree shows no check boxes, so
                ' it is False unless the node was checked.
                objResult = tnData.Checked
            End If

        End If

        Return objResult
    End Function


    ''' <summary>
    ''' Tells whether a column holds check boxes. For DataGrid and DataGridView the column type must
    ''' match exactly, so a derived column or cell type counts as no check box. CheckedListBox,
    ''' ListView and TreeView ignore iColumn, so with CheckBoxes on every ListView column reports
    ''' True. ListBox and unknown controls give False.
    ''' </summary>
    Private Function IsCheckBoxColumn(ByVal iColumn As Integer) As Boolean
        Dim blnResult As Boolean = False
        If TypeOf _contentControl Is DataGrid Then
            Dim dgtsCurrent As DataGridTableStyle = Nothing

            dgtsCurrent = FindTableStyle(CType(_contentControl, DataGrid))
            If dgtsCurrent IsNot Nothing Then
                blnResult = (dgtsCurrent.GridColumnStyles(iColumn).GetType() Is GetType(DataGridBoolColumn))
            End If
        ElseIf TypeOf _contentControl Is DataGridView Then
            Dim dgvData As DataGridView = _contentControl

            blnResult = (dgvData.Columns(iColumn).CellType Is GetType(DataGridViewCheckBoxCell))

        ElseIf TypeOf _contentControl Is CheckedListBox Then
            blnResult = True
        ElseIf TypeOf _contentControl Is ListView Then
            blnResult = CType(_contentControl, ListView).CheckBoxes
        ElseIf TypeOf _contentControl Is TreeView Then
            blnResult = CType(_contentControl, TreeView).CheckBoxes
        End If

        Return blnResult
    End Function

    Private Function GetCheckState(ByVal iRow As Integer, ByVal iColumn As Integer) As CheckState
        ' Indeterminate is the fallback meaning "no check box here". It remains for DataGrid,
        ' ListBox, ListView columns other than 0, DataGridView cells that are empty or are not
        ' check-box cells, and rows with no tree node.
        Dim csState As CheckState = CheckState.Indeterminate

        If TypeOf _contentControl Is DataGrid Then
            ' grids can't accept check boxes
            csState = CheckState.Indeterminate

        ElseIf TypeOf _contentControl Is DataGridView Then

            Dim dgvData As DataGridView = _contentControl
            Dim objCell As DataGridViewCell

            objCell = dgvData.Rows(iRow).Cells(iColumn)

            If objCell.Value IsNot Nothing AndAlso Not IsDBNull(objCell.Value) Then
                If TypeOf objCell Is DataGridViewCheckBoxCell Then

                    ' CBool accepts both Boolean values and text such as "True". The assigned 1
                    ' and 0 are the numeric values of CheckState.Checked and CheckState.Unchecked.
                    If CBool(objCell.Value) Then
                        csState = 1
                    Else
                        csState = 0
                    End If

                End If
            End If


        ElseIf TypeOf _contentControl Is CheckedListBox Then
            ' Unlike GetCellValue, the CheckedListBox state keeps Indeterminate distinct from
            ' Checked.
            csState = CType(_contentControl, CheckedListBox).GetItemCheckState(iRow)

        ElseIf TypeOf _contentControl Is ListView Then
            Dim lvwList As ListView = _contentControl

            If iColumn = 0 Then
                If lvwList.Items(iRow).Checked Then
                    csState = CheckState.Checked
                Else
                    csState = CheckState.Unchecked
                End If
            End If

        ElseIf TypeOf _contentControl Is TreeView Then
            Dim tvwData As TreeView = _contentControl, tnData As TreeNode = Nothing

            tnData = FindNodeAtRow(tvwData.Nodes, iRow)
            If tnData IsNot Nothing Then
                If tnData.Checked Then
                    csState = CheckState.Checked
                Else
                    csState = CheckState.Unchecked
                End If
            End If
        End If

        Return csState
    End Function

    Private Function GetColumnCount() As Integer
        ' The count starts at 1, so CheckedListBox, ListBox and TreeView always print as a single
        ' column. A ListView with no columns defined returns 0.
        Dim iColumnCount As Integer = 1

        If TypeOf _contentControl Is DataGrid Then

            Dim i As Integer = 0, dgGrid As DataGrid, dsData As DataSet


            dgGrid = _contentControl
            i = GetDataTableIndex(dgGrid)

            dsData = dgGrid.DataSource
            If Not dsData Is Nothing Then
                ' Counts the columns of the bound DataTable, not the table style's columns, so a
                ' style showing fewer columns still yields the full table width.
                iColumnCount = dsData.Tables(i).Columns.Count
            End If

        ElseIf TypeOf _contentControl Is DataGridView Then
            iColumnCount = CType(_contentControl, DataGridView).Columns.Count
        ElseIf TypeOf _contentControl Is ListView Then
            iColumnCount = CType(_contentControl, ListView).Columns.Count
        End If

        Return iColumnCount
    End Function

    ''' <summary>
    ''' Maps each control's column alignment onto CellAlignment for drawing. Controls other than
    ''' DataGrid, DataGridView and ListView return None.
    ''' </summary>
    Private Function GetColumnAlignment(ByVal iColumn As Integer) As CellAlignment
        Dim chaAlign As CellAlignment = CellAlignment.None
        Dim catHeader As HorizontalAlignment = HorizontalAlignment.Left

        If TypeOf _contentControl Is DataGrid Then
            Dim dgGrid As DataGrid, dgtsCurrent As DataGridTableStyle = Nothing

            dgGrid = _contentControl

            dgtsCurrent = FindTableStyle(dgGrid)
            If Not dgtsCurrent Is Nothing Then
                catHeader = dgtsCurrent.GridColumnStyles(iColumn).Alignment
            End If

            ' Horizontal-only alignments map to the same members as the DataGridView Middle cases;
            ' for example, Center and MiddleCenter both give MiddleCenter. A DataGrid with no
            ' table style stays Left and so gets MiddleLeft.
            Select Case catHeader
                Case HorizontalAlignment.Center
                    chaAlign = CellAlignment.MiddleCenter
                Case HorizontalAlignment.Right
                    chaAlign = CellAlignment.MiddleRight
                Case HorizontalAlignment.Left
                    chaAlign = CellAlignment.MiddleLeft
            End Select

        ElseIf TypeOf _contentControl Is DataGridView Then
            ' The header cell's inherited style is read, so printed cells follow the column
            ' header's alignment, which can differ from the data cells' own DefaultCellStyle.
            Select Case CType(_contentControl, DataGridView).Columns(iColumn).HeaderCell.InheritedStyle.Alignment
                Case DataGridViewContentAlignment.BottomCenter
                    chaAlign = CellAlignment.BottomCenter
                Case DataGridViewContentAlignment.BottomLeft
                    chaAlign = CellAlignment.BottomLeft
                Case DataGridViewContentAlignment.BottomRight
                    chaAlign = CellAlignment.BottomRight
                Case DataGridViewContentAlignment.MiddleCenter
                    chaAlign = CellAlignment.MiddleCenter
                Case DataGridViewContentAlignment.MiddleLeft
                    chaAlign = CellAlignment.MiddleLeft
                Case DataGridViewContentAlignment.MiddleRight
                    chaAlign = CellAlignment.MiddleRight
                Case DataGridViewContentAlignment.NotSet
                    chaAlign = CellAlignment.None
                Case DataGridViewContentAlignment.TopCenter
                    chaAlign = CellAlignment.TopCenter
                Case DataGridViewContentAlignment.TopLeft
                    chaAlign = CellAlignment.TopLeft
                Case DataGridViewContentAlignment.TopRight
                    chaAlign = CellAlignment.TopRight
            End Select

        ElseIf TypeOf _contentControl Is ListView Then
            Dim lvwList As ListView = _contentControl

            catHeader = lvwList.Columns(iColumn).TextAlign

            ' ListView only has horizontal alignment, so each value is placed on the middle row;
            ' Right text alignment, for example, gives MiddleRight.
            Select Case catHeader
                Case HorizontalAlignment.Center
                    chaAlign = CellAlignment.MiddleCenter
                Case HorizontalAlignment.Left
                    chaAlign = CellAlignment.MiddleLeft
                Case HorizontalAlignment.Right
                    chaAlign = CellAlignment.MiddleRight

            End Select
        End If

        Return chaAlign
    End Function

    Private Function GetColumnType(ByVal iColumn As Integer) As ColumnKind
        ' TextBox is the default kind, kept by ListBox rows and by any type not matched below.
        ' CheckBox marks check-box columns, and GetCellValue converts those to Boolean.
        Dim ctType As ColumnKind = ColumnKind.TextBox
        Dim typeColumn As Type = Nothing

        If TypeOf _contentControl Is DataGrid Then
            Dim dgGrid As DataGrid, dgtsCurrent As DataGridTableStyle = Nothing

            dgGrid = _contentControl

            dgtsCurrent = FindTableStyle(dgGrid)

            If Not dgtsCurrent Is Nothing Then

                typeColumn = dgtsCurrent.GridColumnStyles(iColumn).GetType

            Else
                Dim index As Integer = 0
                index = GetDataTableIndex(dgGrid)
                If index > -1 Then
                    typeColumn = CType(dgGrid.DataSource, DataSet).Tables(index).Columns(0).GetType
                End If

            End If

            ' Without a table style, the type tested is that of a DataColumn, which matches
            ' neither grid column style, so the kind stays TextBox.
            If typeColumn Is GetType(DataGridTextBoxColumn) Then
                ctType = ColumnKind.TextBox
            ElseIf typeColumn Is GetType(DataGridBoolColumn) Then
                ctType = ColumnKind.CheckBox
            End If

        ElseIf TypeOf _contentControl Is DataGridView Then
            Dim dgvData As DataGridView = _contentControl

            ' Each CellType is compared for exact type identity. A custom cell type derived from
            ' one of these matches none of them and keeps the TextBox kind.
            If dgvData.Columns(iColumn).CellType Is GetType(DataGridViewTextBoxCell) Then
                ctType = ColumnKind.TextBox

            ElseIf dgvData.Columns(iColumn).CellType Is GetType(DataGridViewButtonCell) Then
                ctType = ColumnKind.Button

            ElseIf dgvData.Columns(iColumn).CellType Is GetType(DataGridViewComboBoxCell) Then
                ctType = ColumnKind.ComboBox

            ElseIf dgvData.Columns(iColumn).CellType Is GetType(DataGridViewCheckBoxCell) Then
                ctType = ColumnKind.CheckBox

            ElseIf dgvData.Columns(iColumn).CellType Is GetType(DataGridViewImageCell) Then
                ctType = ColumnKind.Image

            ElseIf dgvData.Columns(iColumn).CellType Is GetType(DataGridViewLinkCell) Then
                ctType = ColumnKind.Link

            End If

        ElseIf TypeOf _contentControl Is ListView Then

            Dim lvwList As ListView = _contentControl

            ' In a ListView only column 0 holds the item itself; subitem columns stay TextBox.
            If iColumn = 0 Then
                ctType = ColumnKind.ListItem
            End If

        ElseIf TypeOf _contentControl Is CheckedListBox Then
            ctType = ColumnKind.ListItem

        ElseIf TypeOf _contentControl Is TreeView Then
            ' Every column of a TreeView is a TreeNode, and CheckedListBox rows are ListItem,
            ' regardless of iColumn.
            ctType = ColumnKind.TreeNode

        End If

        Return ctType
    End Function

    ''' <summary>
    ''' A column is printed only when its width is positive; a DataGridView column must also be
    ''' Visible. For example, a DataGrid column style with Width 0 is left out. The list and tree
    ''' controls take their width from _printableWidth, so they count as hidden while that value is
    ''' 0 or less.
    ''' </summary>
    Private Function IsColumnVisible(ByVal iColumn As Integer) As Boolean
        Dim blnVisible As Boolean = False

        ' are we getting a first column with width greater then zero
        If GetColumnWidth(iColumn) > 0 Then

            If TypeOf _contentControl Is DataGridView Then
                blnVisible = CType(_contentControl, DataGridView).Columns(iColumn).Visible

            Else
                blnVisible = True

            End If

        End If

        Return blnVisible

    End Function

    Private Function GetColumnWidth(ByVal iColumn As Integer) As Integer
        Dim iWidth As Integer = 0

        If TypeOf _contentControl Is DataGrid Then

            Dim dgGrid As DataGrid = _contentControl
            Dim dgtsCurrent As DataGridTableStyle = Nothing

            dgtsCurrent = FindTableStyle(dgGrid)

            If Not dgtsCurrent Is Nothing Then
                ' With a table style, the style's configured width is used even when the grid's
                ' cells are laid out differently on screen.
                iWidth = dgtsCurrent.GridColumnStyles(iColumn).Width

            Else
                ' Without a table style, the width is measured from the on-screen bounds of the
                ' cell in row 0 of that column.
                iWidth = dgGrid.GetCellBounds(0, iColumn).Width

            End If

        ElseIf TypeOf _contentControl Is DataGridView Then
            iWidth = CType(_contentControl, DataGridView).Columns(iColumn).Width

        ElseIf TypeOf _contentControl Is ListView Then
            iWidth = CType(_contentControl, ListView).Columns(iColumn).Width

        ElseIf TypeOf _contentControl Is CheckedListBox Then
            ' List-style controls have no column widths, so their single printed column uses
            ' _printableWidth.
            iWidth = _printableWidth

        ElseIf TypeOf _contentControl Is ListBox Then
            iWidth = _printableWidth

        ElseIf TypeOf _contentControl Is TreeView Then
            iWidth = _printableWidth

        End If

        Return iWidth
    End Function

    ''' <summary>
    ''' Maps an object to a ControlTypeEnum value by its runtime type. Nothing and any type not
    ''' listed give ctUnsupported. A ListView that reaches its branch is switched to Details view as
    ''' a side effect.
    ''' </summary>
    Private Function GetControlType(ByVal objControl As Object) As ControlTypeEnum
        Dim ctType As ControlTypeEnum = ControlTypeEnum.ctUnsupported

        If objControl Is Nothing Then
            ' no special treatment

        ElseIf TypeOf objControl Is Form Then
            ctType = ControlTypeEnum.ctForm

        ElseIf TypeOf objControl Is Image Then
            ctType = ControlTypeEnum.ctImage

        ElseIf TypeOf objControl Is DataGrid Then
            ctType = ControlTypeEnum.ctDataGrid

        ElseIf TypeOf objControl Is DataGridView Then
            ctType = ControlTypeEnum.ctDataGridView

        ElseIf TypeOf objControl Is CheckedListBox Then
            ctType = ControlTypeEnum.ctCheckedListBox

        ElseIf TypeOf objControl Is ListBox Then
            ctType = ControlTypeEnum.ctListBox

        ElseIf TypeOf objControl Is ListView Then
            ' Columns and subitems only exist in Details view, so the caller's ListView is
            ' switched to it. This changes how the control looks on screen as well.
            If CType(objControl, ListView).View <> System.Windows.Forms.View.Details Then
                CType(objControl, ListView).View = System.Windows.Forms.View.Details
            End If

            ctType = ControlTypeEnum.ctListView

        ElseIf TypeOf objControl Is TreeView Then
            ctType = ControlTypeEnum.ctTreeView

        ElseIf TypeOf objControl Is RichTextBox Then
            ctType = ControlTypeEnum.ctRichTextBox

        ElseIf TypeOf objControl Is Image Then
            ctType = ControlTypeEnum.ctImage
        End If

        Return ctType
    End Function


    Private Function GetControlFont() As System.Drawing.Font
        ' The control's own Font is the starting point, so any type not matched below keeps it.
        Dim fnFont As System.Drawing.Font = CType(_contentControl, System.Windows.Forms.Control).Font

        ' get the appropriate font respecting default cell style inheritance
        ' the same order as in DataGridView Paint function is preserved

        If TypeOf _contentControl Is DataGrid Then
            fnFont = CType(_contentControl, DataGrid).Font

        ElseIf TypeOf _contentControl Is DataGridView Then
            Dim dgvView As DataGridView

            dgvView = _contentControl
            ' Fonts are tried in this order: RowsDefaultCellStyle, then DefaultCellStyle, then the
            ' grid's own font. The first one that is set wins.
            fnFont = dgvView.RowsDefaultCellStyle.Font

            If fnFont Is Nothing Then fnFont = dgvView.DefaultCellStyle.Font
            If fnFont Is Nothing Then fnFont = dgvView.Font


        ElseIf TypeOf _contentControl Is CheckedListBox Then
            fnFont = CType(_contentControl, CheckedListBox).Font

        ElseIf TypeOf _contentControl Is ListBox Then
            fnFont = CType(_contentControl, ListBox).Font

        ElseIf TypeOf _contentControl Is ListView Then
            fnFont = CType(_contentControl, ListView).Font

        ElseIf TypeOf _contentControl Is TreeView Then
            Dim tvwView As TreeView

            tvwView = _contentControl
            ' are we getting a root node that would be granma of focus node font
            With tvwView
                If .Nodes.Count > 0 Then
                    ' The first root node's NodeFont is used. A node without a font of its own has
                    ' no NodeFont, so Nothing can be returned here while the tree's font is used
                    ' only for an empty tree.
                    fnFont = .Nodes(0).NodeFont
                Else
                    fnFont = tvwView.Font
                End If
            End With
        End If

        Return fnFont

    End Function

#End Region

End Class
End Namespace
