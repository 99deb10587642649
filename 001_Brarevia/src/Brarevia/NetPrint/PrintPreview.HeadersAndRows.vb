' Reads layout and styling facts from whichever control is held in _contentControl, so the preview
' can draw it as a printed table, list or tree. Each helper tests the control's runtime type in
' turn and falls back to a fixed default for any type it does not handle. For a DataGrid,
' appearance comes from the table style whose MappingName matches DataMember (FindTableStyle) and
' data comes from the DataSet table with the same name (GetDataTableIndex); when no style matches,
' the grid's own properties are used. A TreeView is flattened into rows: CountNodeRows sizes a
' node together with its expanded descendants, and FindNodeAtRow walks that same order to turn a
' row index into a node, so the two must agree on which nodes occupy rows. The Resolve methods
' fill placeholders in the header, footer and page-number strings.
Option Strict Off
Option Explicit On

Namespace Brarevia.NetPrint
Partial Public Class PrintPreview
    Inherits UserControl

#Region " Column headers "

    ''' <summary>
    ''' A DataGrid ignores columnIndex because its header colour is set per table style, not per
    ''' column. A DataGridView reads the column header cell's InheritedStyle, which already combines
    ''' the column, grid and default header styles. Every other type gets ButtonFace.
    ''' </summary>
    Private Function GetHeaderBackColor(ByVal columnIndex As Integer) As Color
        Dim logBackColor As Color = SystemColors.ButtonFace
        If TypeOf _contentControl Is DataGrid Then
            Dim grid As DataGrid = CType(_contentControl, DataGrid)
            Dim oDataGridTableStyle As DataGridTableStyle = Nothing
            oDataGridTableStyle = Me.FindTableStyle(grid)
            If Not oDataGridTableStyle Is Nothing Then
                logBackColor = oDataGridTableStyle.HeaderBackColor
            Else
                logBackColor = grid.HeaderBackColor
            End If
        ElseIf TypeOf _contentControl Is DataGridView Then
            logBackColor = CType(_contentControl, DataGridView).Columns(columnIndex).HeaderCell.InheritedStyle.BackColor
        End If
        Return logBackColor
    End Function

    ''' <summary>
    ''' Starts from the control's own Font, and the cast to Control means _contentControl must be a
    ''' Control. The DataGrid and DataGridView branches then replace that font in the same way
    ''' GetHeaderBackColor picks colours.
    ''' </summary>
    Private Function GetHeaderFont(ByVal columnIndex As Integer) As Font
        Dim logFont As Font = CType(_contentControl, Control).Font
        If TypeOf _contentControl Is DataGrid Then
            Dim grid As DataGrid = CType(_contentControl, DataGrid)
            Dim ds As DataSet = CType(grid.DataSource, DataSet)
            Dim oDataGridTableStyle As DataGridTableStyle = Nothing
            oDataGridTableStyle = Me.FindTableStyle(grid)
            If Not oDataGridTableStyle Is Nothing Then
                logFont = oDataGridTableStyle.HeaderFont
            Else
                logFont = grid.HeaderFont
            End If
        ElseIf TypeOf _contentControl Is DataGridView Then
            logFont = CType(_contentControl, DataGridView).Columns(columnIndex).HeaderCell.InheritedStyle.Font
        End If
        Return logFont
    End Function

    ''' <summary>
    ''' Resolved the same way as GetHeaderBackColor; types other than the two grids get ControlText.
    ''' </summary>
    Private Function GetHeaderForeColor(ByVal columnIndex As Integer) As Color
        Dim logForeColor As Color = SystemColors.ControlText
        If TypeOf _contentControl Is DataGrid Then
            Dim grid As DataGrid = CType(_contentControl, DataGrid)
            Dim ds As DataSet = CType(grid.DataSource, DataSet)
            Dim oDataGridTableStyle As DataGridTableStyle = Nothing
            oDataGridTableStyle = Me.FindTableStyle(grid)
            If Not oDataGridTableStyle Is Nothing Then
                logForeColor = oDataGridTableStyle.HeaderForeColor
            Else
                logForeColor = grid.HeaderForeColor
            End If
        ElseIf TypeOf _contentControl Is DataGridView Then
            logForeColor = CType(_contentControl, DataGridView).Columns(columnIndex).HeaderCell.InheritedStyle.ForeColor
        End If
        Return logForeColor
    End Function

    ''' <summary>
    ''' Returns flags for a StringFormat, where NoWrap keeps header text on one line and 0 lets it
    ''' wrap. A DataGridView wraps only when the header's inherited WrapMode is True, because NotSet
    ''' counts as no wrap. A ListView follows LabelWrap, and every other type, DataGrid included,
    ''' never wraps.
    ''' </summary>
    Private Function GetTextWrapFlags(ByVal columnIndex As Integer) As StringFormatFlags
        Dim iStringFormatFlags As StringFormatFlags = StringFormatFlags.NoWrap
        If TypeOf _contentControl Is DataGridView Then
            Dim gridView As DataGridView = CType(_contentControl, DataGridView)
            If gridView.Columns(columnIndex).HeaderCell.InheritedStyle.WrapMode = DataGridViewTriState.NotSet OrElse _
                gridView.Columns(columnIndex).HeaderCell.InheritedStyle.WrapMode = DataGridViewTriState.False Then
                iStringFormatFlags = StringFormatFlags.NoWrap
            Else
                iStringFormatFlags = 0
            End If
        ElseIf TypeOf _contentControl Is ListView Then
            Dim list As ListView = CType(_contentControl, ListView)
            If list.LabelWrap = False Then
                iStringFormatFlags = StringFormatFlags.NoWrap
            Else
                iStringFormatFlags = 0
            End If
        End If
        Return iStringFormatFlags
    End Function

    ''' <summary>
    ''' Height in pixels of the header band, or 0 when there is none. A DataGrid or ListView has no
    ''' header height to read, so the height is estimated as 1.2 times the font height and rounded
    ''' by CInt: a 13-pixel font gives 15.6, which rounds to 16. For the DataGrid, the grid's own
    ''' ColumnHeadersVisible and HeaderFont are used, not those of a matching table style. A
    ''' ListView always gets a height.
    ''' </summary>
    Private Function GetHeaderHeight() As Integer
        Dim iHeaderHeight As Integer = 0
        If TypeOf _contentControl Is DataGrid Then
            Dim grid As DataGrid = CType(_contentControl, DataGrid)
            If grid.ColumnHeadersVisible Then
                iHeaderHeight = CInt(grid.HeaderFont.Height * 1.2)
            End If
        ElseIf TypeOf _contentControl Is DataGridView Then
            Dim gridView As DataGridView = CType(_contentControl, DataGridView)
            If gridView.ColumnHeadersVisible Then
                iHeaderHeight = gridView.ColumnHeadersHeight
            End If
        ElseIf TypeOf _contentControl Is ListView Then
            Dim list As ListView = CType(_contentControl, ListView)
            iHeaderHeight = CInt(list.Font.Height * 1.2)
        End If
        Return iHeaderHeight
    End Function

    ''' <summary>
    ''' A matching table style overrides the DataGrid's own setting. A ListView is always reported
    ''' as having headers, while ListBox, CheckedListBox, TreeView and Image give False.
    ''' </summary>
    Private Function IsHeaderVisible() As Boolean
        Dim oColumnHeadersVisible As Boolean = False
        If TypeOf _contentControl Is DataGrid Then
            Dim grid As DataGrid = CType(_contentControl, DataGrid)
            Dim oDataGridTableStyle As DataGridTableStyle = Nothing
            oDataGridTableStyle = Me.FindTableStyle(grid)
            If Not oDataGridTableStyle Is Nothing Then
                oColumnHeadersVisible = oDataGridTableStyle.ColumnHeadersVisible
            Else
                oColumnHeadersVisible = grid.ColumnHeadersVisible
            End If
        ElseIf TypeOf _contentControl Is DataGridView Then
            oColumnHeadersVisible = CType(_contentControl, DataGridView).ColumnHeadersVisible
        ElseIf TypeOf _contentControl Is ListView Then
            oColumnHeadersVisible = True
        End If
        Return oColumnHeadersVisible
    End Function

    ''' <summary>
    ''' For a DataGrid the text comes from the matched table style's column styles when one exists,
    ''' and otherwise from the Caption of the DataSet column at the same position. columnIndex must
    ''' be valid for whichever collection is used. DataGridView and ListView read their own column
    ''' headers, and other types give an empty string.
    ''' </summary>
    Private Function GetColumnHeaderText(ByVal columnIndex As Integer) As String
        Dim oHeaderText As String = ""
        If TypeOf _contentControl Is DataGrid Then
            Dim iSelectedTableIndex As Integer = 0
            Dim grid As DataGrid = CType(_contentControl, DataGrid)
            Dim oDataGridTableStyle As DataGridTableStyle = Nothing
            oDataGridTableStyle = Me.FindTableStyle(grid)
            If Not oDataGridTableStyle Is Nothing Then
                oHeaderText = oDataGridTableStyle.GridColumnStyles(columnIndex).HeaderText
            Else
                ' Reaching this branch requires DataMember to name a table in the DataSet, because
                ' GetDataTableIndex throws when it does not.
                iSelectedTableIndex = GetDataTableIndex(grid)
                If iSelectedTableIndex <> -1 Then
                    Dim ds As DataSet = CType(grid.DataSource, DataSet)
                    oHeaderText = ds.Tables(iSelectedTableIndex).Columns(columnIndex).Caption
                End If
            End If
        ElseIf TypeOf _contentControl Is DataGridView Then
            oHeaderText = CType(_contentControl, DataGridView).Columns(columnIndex).HeaderText
        ElseIf TypeOf _contentControl Is ListView Then
            oHeaderText = CType(_contentControl, ListView).Columns(columnIndex).Text
        End If
        Return oHeaderText
    End Function

    ''' <summary>
    ''' A DataGridView always counts as able to show images. A ListView or TreeView counts only when
    ''' its image list is set, which for the ListView means SmallImageList.
    ''' </summary>
    Private Function HasImageList() As Boolean
        Dim logHasImages As Boolean = False
        If TypeOf _contentControl Is DataGridView Then
            logHasImages = True
        ElseIf TypeOf _contentControl Is ListView Then
            Dim list As ListView = CType(_contentControl, ListView)
            logHasImages = Not (list.SmallImageList Is Nothing)
        ElseIf TypeOf _contentControl Is TreeView Then
            Dim tree As TreeView = CType(_contentControl, TreeView)
            logHasImages = Not (tree.ImageList Is Nothing)
        End If
        Return logHasImages
    End Function

#End Region

#Region " Tree nodes "

    ''' <summary>
    ''' Pixels that each tree level is shifted right, taken from TreeView.Indent; 0 for every other
    ''' type.
    ''' </summary>
    Private Function GetTreeIndent() As Integer
        Dim iHorizontalShift As Integer = 0
        If TypeOf _contentControl Is TreeView Then
            Dim tree As TreeView = CType(_contentControl, TreeView)
            iHorizontalShift = tree.Indent
        End If
        Return iHorizontalShift
    End Function

    ''' <summary>
    ''' Returns the 1-based flat row number of the last root node, found by subtracting the rows
    ''' that node and its expanded descendants take from the total. Example: root A collapsed and
    ''' root B expanded with two children give 4 rows; B takes 3, so 4 - 3 + 1 = 2, and B is indeed
    ''' the second row. The tree must have at least one root node.
    ''' </summary>
    Private Function GetLastNodeOffset() As Integer
        Dim iLastNodeOffset As Integer = 0
        If TypeOf _contentControl Is TreeView Then
            Dim tree As TreeView = CType(_contentControl, TreeView)
            Dim totalRows As Integer = Me.GetRowCount()
            iLastNodeOffset = totalRows - CountNodeRows(tree.Nodes(tree.Nodes.Count - 1)) + 1
        End If
        Return iLastNodeOffset
    End Function

    ''' <summary>
    ''' Depth of the node shown at rowIndex. Gives 0 for root nodes, for rows that map to no node,
    ''' and for controls that are not trees.
    ''' </summary>
    Private Function GetNodeLevel(ByVal rowIndex As Integer) As Integer
        Dim iNodeLevel As Integer = 0
        If TypeOf _contentControl Is TreeView Then
            Dim tree As TreeView = CType(_contentControl, TreeView)
            Dim node As TreeNode = FindNodeAtRow(tree.Nodes, rowIndex)
            If Not node Is Nothing Then
                iNodeLevel = node.Level
            End If
        End If
        Return iNodeLevel
    End Function

#End Region

#Region " Page texts, grid lines and rows "

    ''' <summary>
    ''' Colour of cell borders: the matched table style's colour, then the DataGrid's own setting,
    ''' the DataGridView's GridColor, or ControlText for other types.
    ''' </summary>
    Private Function GetGridLineColor() As Color
        Dim logGridLineColor As Color = SystemColors.ControlText
        If TypeOf _contentControl Is DataGrid Then
            Dim grid As DataGrid = CType(_contentControl, DataGrid)
            Dim oDataGridTableStyle As DataGridTableStyle = Nothing
            oDataGridTableStyle = Me.FindTableStyle(grid)
            If Not oDataGridTableStyle Is Nothing Then
                logGridLineColor = oDataGridTableStyle.GridLineColor
            Else
                logGridLineColor = grid.GridLineColor
            End If
        ElseIf TypeOf _contentControl Is DataGridView Then
            logGridLineColor = CType(_contentControl, DataGridView).GridColor
        End If
        Return logGridLineColor
    End Function

    ''' <summary>
    ''' Replaces %date% and %time%, case-sensitively, with the current short date and time in the
    ''' current culture. _footerText must not be Nothing.
    ''' </summary>
    Private Function ResolveFooterText() As String
        Dim sDateText As String = _footerText
        sDateText = sDateText.Replace("%date%", FormatDateTime(Now, DateFormat.ShortDate))
        sDateText = sDateText.Replace("%time%", FormatDateTime(Now, DateFormat.ShortTime))
        Return sDateText
    End Function

    ''' <summary>
    ''' Same placeholders as ResolveFooterText, applied to _headerText, which must not be Nothing.
    ''' </summary>
    Private Function ResolveHeaderText() As String
        Dim sDateText As String = _headerText
        sDateText = sDateText.Replace("%date%", FormatDateTime(Now, DateFormat.ShortDate))
        sDateText = sDateText.Replace("%time%", FormatDateTime(Now, DateFormat.ShortTime))
        Return sDateText
    End Function

    ''' <summary>
    ''' For example, "Page %page% of %total%" with 3 and 10 gives "Page 3 of 10". _pageNumberText
    ''' must not be Nothing.
    ''' </summary>
    Private Function ResolvePageText(ByVal pageNumber As Integer, ByVal totalPages As Integer) As String
        Dim sPageText As String = _pageNumberText
        ' Replace is case-sensitive and replaces every occurrence, so a placeholder written as
        ' "%Page%" is left as it is.
        sPageText = sPageText.Replace("%page%", pageNumber.ToString())
        sPageText = sPageText.Replace("%total%", totalPages.ToString())
        Return sPageText
    End Function

    ''' <summary>
    ''' Decides whether separating lines are drawn. A DataGrid counts only the Solid line style, and
    ''' a DataGridView counts any CellBorderStyle other than None. A TreeView uses ShowLines, which
    ''' are its connecting lines between nodes rather than a cell grid.
    ''' </summary>
    Private Function HasGridLines() As Boolean
        Dim logGridLines As Boolean = False
        If TypeOf _contentControl Is DataGrid Then
            Dim grid As DataGrid = CType(_contentControl, DataGrid)
            logGridLines = grid.GridLineStyle = DataGridLineStyle.Solid
        ElseIf TypeOf _contentControl Is DataGridView Then
            Dim gridView As DataGridView = CType(_contentControl, DataGridView)
            If gridView.CellBorderStyle <> DataGridViewCellBorderStyle.None Then
                logGridLines = True
            End If
        ElseIf TypeOf _contentControl Is ListView Then
            Dim list As ListView = CType(_contentControl, ListView)
            logGridLines = list.GridLines
        ElseIf TypeOf _contentControl Is TreeView Then
            Dim tree As TreeView = CType(_contentControl, TreeView)
            logGridLines = tree.ShowLines
        End If
        Return logGridLines
    End Function

    ''' <summary>
    ''' Whether lines join the root nodes, taken from TreeView.ShowRootLines; False for every other
    ''' type.
    ''' </summary>
    Private Function HasRootLines() As Boolean
        Dim logShowRoot As Boolean = False
        If TypeOf _contentControl Is TreeView Then
            Dim tree As TreeView = CType(_contentControl, TreeView)
            logShowRoot = tree.ShowRootLines
        End If
        Return logShowRoot
    End Function

    ''' <summary>
    ''' Row height in pixels as the control currently lays it out, or 0 when it cannot be found. A
    ''' DataGrid reads the bounds of the row's first cell, a ListView asks for the item rectangle,
    ''' ListBox types use their single ItemHeight, and a TreeView uses the node's Bounds. IsRowShown
    ''' treats a height of 0 as hidden.
    ''' </summary>
    Private Function GetRowHeight(ByVal rowIndex As Integer) As Integer
        Dim iRowHeight As Integer = 0
        If TypeOf _contentControl Is DataGrid Then
            iRowHeight = CType(_contentControl, DataGrid).GetCellBounds(rowIndex, 0).Height
        ElseIf TypeOf _contentControl Is DataGridView Then
            iRowHeight = CType(_contentControl, DataGridView).Rows(rowIndex).Height
        ElseIf TypeOf _contentControl Is CheckedListBox Then
            iRowHeight = CType(_contentControl, CheckedListBox).ItemHeight
        ElseIf TypeOf _contentControl Is ListBox Then
            iRowHeight = CType(_contentControl, ListBox).ItemHeight
        ElseIf TypeOf _contentControl Is ListView Then
            iRowHeight = CType(_contentControl, ListView).GetItemRect(rowIndex).Height
        ElseIf TypeOf _contentControl Is TreeView Then
            Dim tree As TreeView = CType(_contentControl, TreeView)
            Dim node As TreeNode = FindNodeAtRow(tree.Nodes, rowIndex)
            If Not node Is Nothing Then
                iRowHeight = node.Bounds.Height
            End If
        End If
        Return iRowHeight
    End Function

    ''' <summary>
    ''' Number of rows to print. The count starts at 1, so an unrecognised type, a DataGrid without
    ''' a DataSet, or a DataGridView with no rows at all reports one row. A DataGrid counts every
    ''' row of the matched table, deleted rows included; IsRowShown and IsRowPrintable filter those
    ''' out.
    ''' </summary>
    Private Function GetRowCount() As Integer
        Dim oItemCount As Integer = 1
        If TypeOf _contentControl Is DataGrid Then
            Dim iSelectedTableIndex As Integer = 0
            Dim grid As DataGrid = CType(_contentControl, DataGrid)
            iSelectedTableIndex = GetDataTableIndex(grid)
            If iSelectedTableIndex <> -1 Then
                Dim ds As DataSet = CType(grid.DataSource, DataSet)
                If Not ds Is Nothing Then
                    oItemCount = ds.Tables(iSelectedTableIndex).Rows.Count
                End If
            End If
        ElseIf TypeOf _contentControl Is DataGridView Then
            Dim gridView As DataGridView = CType(_contentControl, DataGridView)
            If gridView.Rows.Count > 0 Then
                ' When users may add rows, the last row is the editing placeholder and is left
                ' out, so 6 rows ending in a new row count as 5.
                If gridView.Rows(gridView.Rows.Count - 1).IsNewRow = True Then
                    oItemCount = gridView.Rows.Count - 1
                Else
                    oItemCount = gridView.Rows.Count
                End If
            End If
        ElseIf TypeOf _contentControl Is CheckedListBox Then
            oItemCount = CType(_contentControl, CheckedListBox).Items.Count
        ElseIf TypeOf _contentControl Is ListBox Then
            oItemCount = CType(_contentControl, ListBox).Items.Count
        ElseIf TypeOf _contentControl Is ListView Then
            oItemCount = CType(_contentControl, ListView).Items.Count
        ElseIf TypeOf _contentControl Is TreeView Then
            ' Trees start from 0 and add each root's visible rows, so a collapsed branch
            ' contributes only its top node.
            oItemCount = 0
            Dim tree As TreeView = CType(_contentControl, TreeView)
            For Each node As TreeNode In tree.Nodes
                oItemCount = oItemCount + CountNodeRows(node)
            Next
        ElseIf TypeOf _contentControl Is Image Then
            Dim img As Image = CType(_contentControl, Image)
            ' For an Image, each frame along its first frame dimension is one row, for example
            ' each page of a multi-page TIFF.
            oItemCount = img.GetFrameCount(New System.Drawing.Imaging.FrameDimension(img.FrameDimensionsList(0)))
        End If
        Return oItemCount
    End Function

    ''' <summary>
    ''' A row is shown only when it has a positive height. Beyond that, a DataGrid row must not be
    ''' Deleted, a DataGridView row must be Visible, and a tree node's direct parent, if it has one,
    ''' must be expanded. Other types count as shown once they have a height. An Image never passes,
    ''' because GetRowHeight returns 0 for it.
    ''' </summary>
    Private Function IsRowShown(ByVal rowIndex As Integer) As Boolean
        Dim logVisible As Boolean = False
        If GetRowHeight(rowIndex) > 0 Then
            If TypeOf _contentControl Is DataGrid Then
                Dim iSelectedTableIndex As Integer = 0
                Dim grid As DataGrid = CType(_contentControl, DataGrid)
                iSelectedTableIndex = GetDataTableIndex(grid)
                If iSelectedTableIndex <> -1 Then
                    Dim ds As DataSet = CType(grid.DataSource, DataSet)
                    If Not ds Is Nothing Then
                        logVisible = ds.Tables(iSelectedTableIndex).Rows(rowIndex).RowState <> DataRowState.Deleted
                    End If
                End If
            ElseIf TypeOf _contentControl Is DataGridView Then
                logVisible = CType(_contentControl, DataGridView).Rows(rowIndex).Visible
            ElseIf TypeOf _contentControl Is TreeView Then
                Dim tree As TreeView = CType(_contentControl, TreeView)
                Dim node As TreeNode = FindNodeAtRow(tree.Nodes, rowIndex)
                If Not node Is Nothing Then
                    ' IIf evaluates both branches, which does no harm here because both are
                    ' constants.
                    logVisible = IIf(Not node.Parent Is Nothing AndAlso Not node.Parent.IsExpanded, False, True)
                End If
            Else
                logVisible = True
            End If
        End If
        Return logVisible
    End Function

    ''' <summary>
    ''' Finds the position in the DataSet of the table whose TableName equals DataMember, ignoring
    ''' case through ToUpper; the first match wins. It never returns -1: an empty DataMember or no
    ''' matching table throws an Exception carrying lang.flc_SourcTabl, so callers see that
    ''' exception instead of -1.
    ''' </summary>
    Private Function GetDataTableIndex(ByVal sourceGrid As DataGrid) As Integer
        Dim iSelectedTableIndex As Integer = -1
        Dim ds As DataSet = Nothing
        Dim table As DataTable = Nothing

        Try
            Dim iItemCount As Integer = -1
            Dim grid As DataGrid = sourceGrid
            If grid.DataMember.Length > 0 Then
                Dim i As Integer = 0
                ' DataSource must be a DataSet here, and DataMember selects one of its tables.
                ds = CType(sourceGrid.DataSource, DataSet)

                For i = 0 To ds.Tables.Count - 1
                    table = ds.Tables(i)
                    If table.TableName.ToUpper() = grid.DataMember.ToUpper() Then
                        iSelectedTableIndex = i
                        Exit For
                    End If
                Next
            End If

            grid = Nothing
            If iSelectedTableIndex = -1 Then
                Throw New Exception(lang.flc_SourcTabl)
            Else
                iItemCount = iSelectedTableIndex
            End If

            Return iItemCount
        Finally
            If Not table Is Nothing Then
                table = Nothing
            End If
            If Not ds Is Nothing Then
                ds = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns the table style whose MappingName equals DataMember, ignoring case, or Nothing when
    ''' DataMember is empty or no style matches. The loop does not stop at a match, so when several
    ''' styles match, the last one is returned. Callers fall back to the grid's own properties when
    ''' the result is Nothing.
    ''' </summary>
    Private Function FindTableStyle(ByVal sourceGrid As DataGrid) As DataGridTableStyle
        Dim tableStyle As DataGridTableStyle = Nothing
        Dim foundStyle As DataGridTableStyle = Nothing

        Try
            Dim dataGridTableStyleFind As DataGridTableStyle = Nothing
            Dim grid As DataGrid = sourceGrid

            If grid.DataMember.Length > 0 Then
                For Each styleItem As Object In grid.TableStyles
                    tableStyle = CType(styleItem, DataGridTableStyle)
                    If tableStyle.MappingName.ToUpper() = grid.DataMember.ToUpper() Then
                        dataGridTableStyleFind = tableStyle
                    End If
                Next
            End If
            grid = Nothing
            foundStyle = dataGridTableStyleFind
            Return foundStyle
        Finally
            If Not tableStyle Is Nothing Then
                tableStyle = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Turns an on-screen column position into a DataGridView Columns index, so columns print in
    ''' the order the user sees after reordering them. Example: if the column with Index 2 was
    ''' dragged to the front, displayIndex 0 returns 2. When no column has that DisplayIndex, and
    ''' for other controls, the input is returned unchanged.
    ''' </summary>
    Private Function GetColumnIndexByDisplay(ByVal displayIndex As Integer) As Integer
        If TypeOf _contentControl Is DataGridView Then
            Dim gridView As DataGridView = CType(_contentControl, DataGridView)
            Dim i As Integer = 0
            For i = 0 To gridView.Columns.Count - 1
                If gridView.Columns(i).DisplayIndex = displayIndex Then
                    Return gridView.Columns(i).Index
                End If
            Next
            Return displayIndex
        Else
            Return displayIndex
        End If
    End Function

    ''' <summary>
    ''' Works like IsRowShown but has no height test. ListBox, CheckedListBox and ListView rows
    ''' always print, while unlisted types, Image included, never do.
    ''' </summary>
    Private Function IsRowPrintable(ByVal rowIndex As Integer) As Boolean
        Dim logVisible As Boolean = False
        If TypeOf _contentControl Is DataGrid Then
            Dim iSelectedTableIndex As Integer = 0
            Dim grid As DataGrid = CType(_contentControl, DataGrid)
            iSelectedTableIndex = GetDataTableIndex(grid)
            If iSelectedTableIndex <> -1 Then
                Dim ds As DataSet = CType(grid.DataSource, DataSet)
                If Not ds Is Nothing Then
                    logVisible = ds.Tables(iSelectedTableIndex).Rows(rowIndex).RowState <> DataRowState.Deleted
                End If
            End If
        ElseIf TypeOf _contentControl Is DataGridView Then
            logVisible = CType(_contentControl, DataGridView).Rows(rowIndex).Visible
        ElseIf TypeOf _contentControl Is CheckedListBox Then
            logVisible = True
        ElseIf TypeOf _contentControl Is ListBox Then
            logVisible = True
        ElseIf TypeOf _contentControl Is ListView Then
            logVisible = True
        ElseIf TypeOf _contentControl Is TreeView Then
            Dim tree As TreeView = CType(_contentControl, TreeView)
            Dim node As TreeNode = FindNodeAtRow(tree.Nodes, rowIndex)
            If Not node Is Nothing Then
                logVisible = IIf(Not node.Parent Is Nothing AndAlso Not node.Parent.IsExpanded, False, True)
            End If
        End If
        Return logVisible
    End Function

    ''' <summary>
    ''' Looks up a user-supplied override for a preview text by the enum's integer value, so
    ''' _localizedTexts needs an entry for every PreviewTextEnum value. Nothing and an empty string
    ''' both mean no override, and either one returns defaultText.
    ''' </summary>
    Private Function GetTextOverride(ByVal textKind As PreviewTextEnum, ByVal defaultText As String) As String
        Dim index As Integer = CInt(textKind)
        If _localizedTexts(index) Is Nothing Then
            Return defaultText
        Else
            If _localizedTexts(index).Length > 0 Then
                Return _localizedTexts(index)
            Else
                Return defaultText
            End If
        End If
    End Function

    ''' <summary>
    ''' Maps a flat row index to a node by walking nodes in display order, skipping whole siblings
    ''' by their CountNodeRows size and descending into the one that holds the row. Example: with A
    ''' expanded over A1 and A2, then B, row 2 falls inside A's 3 rows. It recurses with 1 into A's
    ''' children, skips A1 (1 row) and returns A2. A row past the end gives Nothing.
    ''' </summary>
    Private Function FindNodeAtRow(ByVal nodes As TreeNodeCollection, ByVal row As Integer) As TreeNode
        Dim fTreeNode As TreeNode = Nothing
        For Each node As TreeNode In nodes
            If row = 0 Then
                fTreeNode = node
                Exit For
            Else
                ' row is at least 1 here, so a node that counts as 1 row never contains it, and
                ' only expanded nodes with children are descended into. The minus one steps past
                ' the node's own row.
                If row < CountNodeRows(node) Then
                    fTreeNode = FindNodeAtRow(node.Nodes, row - 1)
                    Exit For
                Else
                    ' row is a ByVal copy, so reducing it here does not change the caller's value.
                    row = row - CountNodeRows(node)
                End If
            End If
        Next
        Return fTreeNode
    End Function

    ''' <summary>
    ''' A node always takes 1 row, plus the rows of its children only when it is expanded, so a
    ''' collapsed node counts 1 whatever lies below it. The recursion goes as deep as the tree.
    ''' </summary>
    Private Function CountNodeRows(ByVal parentNode As TreeNode) As Integer
        Dim iNodeCount As Integer = 1
        If parentNode.IsExpanded Then
            For Each node As TreeNode In parentNode.Nodes
                iNodeCount = iNodeCount + CountNodeRows(node)
            Next
        End If
        Return iNodeCount
    End Function

#End Region

End Class
End Namespace
