' Supplies the print preview with each cell's text, colors, font, alignment, wrapping, image,
' image layout and the grid's border style, read from whichever list or grid control
' `_contentControl` holds. Every function first sets a fallback result and then branches on the
' control's runtime type: DataGrid, DataGridView, CheckedListBox, ListBox, ListView or TreeView. A
' control of any other type keeps that fallback. DataGrid lookups prefer the table style returned
' by FindTableStyle and fall back to the grid's own properties when there is none. TreeView
' lookups go through FindNodeAtRow, which maps a flat row number to a node and may return Nothing.
' Callers pass row and column indexes that must be valid for the wrapped control, because the
' DataGridView, ListView, list box and DataTable indexers are used directly.
#Region "NameSpace"
#End Region

Namespace Brarevia.NetPrint

    Partial Public Class PrintPreview
        Inherits System.Windows.Forms.UserControl

        ''' <summary>
        ''' Maps a column's alignment to CellAlignment. Only DataGridView reads intRow; DataGrid and
        ''' ListView go by column alone. Any other control type keeps MiddleLeft.
        ''' </summary>
        Private Function GetColumnAlignment(ByVal intRow As Integer, ByVal intColumn As Integer) As CellAlignment

            ' Holds the DataGrid column's horizontal alignment until the Select Case below
            ' converts it to a CellAlignment.
            Dim enmAlignment As HorizontalAlignment
            ' This is the result for any control outside the three handled types. A DataGridView
            ' or ListView value not listed in its Select Case also keeps it.
            GetColumnAlignment = CellAlignment.MiddleLeft
            ' This stays Left when the DataGrid has no table style, so such grids report
            ' TopLeft.
            enmAlignment = HorizontalAlignment.Left

            If TypeOf (Me._contentControl) Is DataGrid Then
                Dim objDataGrid As DataGrid
                Dim objTableStyle As DataGridTableStyle = Nothing
                objDataGrid = CType(Me._contentControl, DataGrid)

                ' The table style must come from the same FindTableStyle lookup used by the color,
                ' border and text functions, so that all cell attributes follow one style.
                objTableStyle = FindTableStyle(objDataGrid)

                If Not objTableStyle Is Nothing Then
                    ' GridColumnStyles is indexed by position, so intColumn must be a valid
                    ' column-style index whenever a table style exists.
                    enmAlignment = objTableStyle.GridColumnStyles(intColumn).Alignment
                End If

                ' DataGrid results use the values the DataGridView Top* alignments map to
                ' (TopLeft, TopCenter, TopRight). ListView below uses the Middle* values
                ' instead.
                Select Case enmAlignment
                    Case HorizontalAlignment.Center
                        GetColumnAlignment = CellAlignment.TopCenter
                    Case HorizontalAlignment.Left
                        GetColumnAlignment = CellAlignment.TopLeft
                    Case HorizontalAlignment.Right
                        GetColumnAlignment = CellAlignment.TopRight
                End Select
            ElseIf TypeOf (Me._contentControl) Is DataGridView Then
                Dim objDataGridView As DataGridView = CType(Me._contentControl, DataGridView)

                ' The DataGridView indexer takes column first and row second; for example, row 3
                ' of column 1 is objDataGridView(1, 3). InheritedStyle merges the cell, row,
                ' column and default styles, so this gives the alignment actually shown on screen.
                Select Case objDataGridView(intColumn, intRow).InheritedStyle.Alignment
                    Case DataGridViewContentAlignment.BottomCenter
                        GetColumnAlignment = CellAlignment.BottomCenter

                    Case DataGridViewContentAlignment.BottomLeft
                        GetColumnAlignment = CellAlignment.BottomLeft

                    Case DataGridViewContentAlignment.BottomRight
                        GetColumnAlignment = CellAlignment.BottomRight

                    Case DataGridViewContentAlignment.MiddleCenter
                        GetColumnAlignment = CellAlignment.MiddleCenter

                    Case DataGridViewContentAlignment.MiddleLeft
                        GetColumnAlignment = CellAlignment.MiddleLeft

                    Case DataGridViewContentAlignment.MiddleRight
                        GetColumnAlignment = CellAlignment.MiddleRight

                    ' NotSet yields None here, but GetCellAlignment turns NotSet into
                    ' MiddleLeft. Callers that rely on either result must not swap the two
                    ' methods.
                    Case DataGridViewContentAlignment.NotSet
                        GetColumnAlignment = CellAlignment.None

                    Case DataGridViewContentAlignment.TopCenter
                        GetColumnAlignment = CellAlignment.TopCenter

                    Case DataGridViewContentAlignment.TopLeft
                        GetColumnAlignment = CellAlignment.TopLeft

                    Case DataGridViewContentAlignment.TopRight
                        GetColumnAlignment = CellAlignment.TopRight
                End Select
            ElseIf TypeOf (Me._contentControl) Is ListView Then
                Dim objListView As ListView = CType(Me._contentControl, ListView)

                ' Only the column header's TextAlign is read, so every row of a ListView column
                ' gets the same alignment. intRow is not used for this control.
                Select Case objListView.Columns(intColumn).TextAlign
                    Case HorizontalAlignment.Center
                        GetColumnAlignment = CellAlignment.MiddleCenter
                    Case HorizontalAlignment.Left
                        GetColumnAlignment = CellAlignment.MiddleLeft
                    Case HorizontalAlignment.Right
                        GetColumnAlignment = CellAlignment.MiddleRight
                End Select
            End If

        End Function

        ''' <summary>
        ''' Falls back to the control's BackColor. That fallback is kept for a ListView row too
        ''' short for the column and for a TreeView row whose node is missing or has no color of its
        ''' own.
        ''' </summary>
        Private Function GetCellBackColor(ByVal intRow As Integer, ByVal intColumn As Integer) As Drawing.Color

            GetCellBackColor = CType(Me._contentControl, System.Windows.Forms.Control).BackColor

            If TypeOf (Me._contentControl) Is DataGrid Then
                Dim objDataGrid As DataGrid = CType(Me._contentControl, DataGrid)
                Dim objTableStyle As DataGridTableStyle = Nothing

                objTableStyle = FindTableStyle(objDataGrid)

                ' The Integer remainder converts implicitly to Boolean, so any odd row is True.
                ' For example, rows 0, 2 and 4 get BackColor while rows 1, 3 and 5 get
                ' AlternatingBackColor, which gives the striped look of the grid.
                If intRow Mod 2 Then
                    ' A table style's colors take precedence over the grid's own colors, matching
                    ' the order used by GetCellForeColor and GetGridBorder.
                    If Not objTableStyle Is Nothing Then
                        GetCellBackColor = objTableStyle.AlternatingBackColor
                    Else
                        GetCellBackColor = objDataGrid.AlternatingBackColor
                    End If
                Else
                    If Not objTableStyle Is Nothing Then
                        GetCellBackColor = objTableStyle.BackColor
                    Else
                        GetCellBackColor = objDataGrid.BackColor
                    End If
                End If
            ElseIf TypeOf (Me._contentControl) Is DataGridView Then
                Dim objDataGridView As DataGridView = CType(Me._contentControl, DataGridView)

                ' Return leaves at once, so the BackColor fallback set above never applies to a
                ' DataGridView cell.
                Return objDataGridView.Item(intColumn, intRow).InheritedStyle.BackColor

            ElseIf TypeOf (Me._contentControl) Is CheckedListBox Then
                ' CheckedListBox derives from ListBox, so its branch must come before the ListBox
                ' test or the ListBox branch would always catch it. Here both branches read the
                ' same property.
                Dim objCheckedListBox As CheckedListBox = CType(Me._contentControl, CheckedListBox)

                Return objCheckedListBox.BackColor
            ElseIf TypeOf (Me._contentControl) Is ListBox Then
                Dim objListBox As ListBox = CType(Me._contentControl, ListBox)

                Return objListBox.BackColor
            ElseIf TypeOf (Me._contentControl) Is ListView Then
                Dim objListView As ListView = CType(Me._contentControl, ListView)

                ' A row with fewer subitems than the requested column keeps the control's
                ' BackColor set above.
                If intColumn < objListView.Items(intRow).SubItems.Count Then
                    Return objListView.Items(intRow).SubItems(intColumn).BackColor
                End If

            ElseIf TypeOf (Me._contentControl) Is TreeView Then
                Dim objTreeView As TreeView = CType(Me._contentControl, TreeView)
                ' FindNodeAtRow can return Nothing, for example when intRow lies past the last
                ' visible node, so the result is checked before use.
                Dim objCurrentNode As TreeNode = FindNodeAtRow(objTreeView.Nodes, intRow)
                If Not objCurrentNode Is Nothing Then
                    ' An empty Color means the node has no color of its own, so the TreeView's
                    ' BackColor from the fallback stays in effect.
                    If Not objCurrentNode.BackColor.IsEmpty Then
                        Return objCurrentNode.BackColor
                    End If
                End If
            End If

        End Function

        ''' <summary>
        ''' Returns None for any control without a gridline setting, including list boxes and
        ''' tree views, which never change it.
        ''' </summary>
        Private Function GetGridBorder() As GridBorder

            ' Only a Solid DataGrid line style, ListView grid lines or a bordered DataGridView
            ' change this result.
            GetGridBorder = GridBorder.None

            If TypeOf (Me._contentControl) Is DataGrid Then
                Dim objDataGrid As DataGrid = CType(Me._contentControl, DataGrid)
                Dim objTableStyle As DataGridTableStyle = Nothing

                objTableStyle = FindTableStyle(objDataGrid)

                ' When a table style exists, only its GridLineStyle is consulted, even if the grid
                ' itself is set differently. DataGridLineStyle.None therefore leaves the result at
                ' None.
                If Not objTableStyle Is Nothing Then
                    If objTableStyle.GridLineStyle = DataGridLineStyle.Solid Then
                        GetGridBorder = GridBorder.All
                    End If
                Else
                    If objDataGrid.GridLineStyle = DataGridLineStyle.Solid Then
                        GetGridBorder = GridBorder.All
                    End If
                End If
            ElseIf TypeOf (Me._contentControl) Is DataGridView Then
                Dim objDataGridView As DataGridView = CType(Me._contentControl, DataGridView)

                ' Single-direction styles map by direction: vertical gives Vertical and
                ' horizontal gives Horizontal. Single, Sunken, Raised and any other value fall to
                ' All.
                Select Case objDataGridView.CellBorderStyle
                    Case DataGridViewCellBorderStyle.None
                        GetGridBorder = GridBorder.None

                    Case DataGridViewCellBorderStyle.SingleVertical, DataGridViewCellBorderStyle.SunkenVertical, DataGridViewCellBorderStyle.RaisedVertical
                        GetGridBorder = GridBorder.Vertical

                    Case DataGridViewCellBorderStyle.SingleHorizontal, DataGridViewCellBorderStyle.SunkenHorizontal, DataGridViewCellBorderStyle.RaisedHorizontal
                        GetGridBorder = GridBorder.Horizontal

                    Case Else
                        GetGridBorder = GridBorder.All
                End Select
            ElseIf TypeOf (Me._contentControl) Is ListView Then
                Dim objListView As ListView = CType(Me._contentControl, ListView)

                ' ListView grid lines have a single on or off switch, so they map to All or stay
                ' None; there is no partial direction.
                If objListView.GridLines Then
                    GetGridBorder = GridBorder.All
                End If
            End If

        End Function

        ''' <summary>
        ''' Falls back to the control's Font. That fallback is kept for a ListView row shorter than
        ''' the column and for a tree node without a NodeFont.
        ''' </summary>
        Private Function GetCellFont(ByVal intRow As Integer, ByVal intColumn As Integer) As Drawing.Font

            GetCellFont = CType(Me._contentControl, System.Windows.Forms.Control).Font

            If TypeOf (Me._contentControl) Is DataGrid Then
                Dim objDataGrid As DataGrid = CType(Me._contentControl, DataGrid)

                ' A DataGrid uses its own Font for every cell; table styles are not checked for
                ' fonts here.
                Return objDataGrid.Font
            ElseIf TypeOf (Me._contentControl) Is DataGridView Then
                Dim objDataGridView As DataGridView = CType(Me._contentControl, DataGridView)

                ' The InheritedStyle font already reflects any per-cell, row or column style font,
                ' with the grid's DefaultCellStyle used last.
                Return objDataGridView.Item(intColumn, intRow).InheritedStyle.Font

            ElseIf TypeOf (Me._contentControl) Is CheckedListBox Then
                Dim objCheckedListBox As CheckedListBox = CType(Me._contentControl, CheckedListBox)

                Return objCheckedListBox.Font
            ElseIf TypeOf (Me._contentControl) Is ListBox Then
                Dim objListBox As ListBox = CType(Me._contentControl, ListBox)

                Return objListBox.Font
            ElseIf TypeOf (Me._contentControl) Is ListView Then
                Dim objListView As ListView = CType(Me._contentControl, ListView)

                ' The same short-row guard as GetCellBackColor: a missing subitem keeps the
                ' ListView's own font.
                If intColumn < objListView.Items(intRow).SubItems.Count Then
                    Return objListView.Items(intRow).SubItems(intColumn).Font
                End If

            ElseIf TypeOf (Me._contentControl) Is TreeView Then
                Dim objTreeView As TreeView = CType(Me._contentControl, TreeView)
                Dim objCurrentNode As TreeNode = FindNodeAtRow(objTreeView.Nodes, intRow)
                If Not objCurrentNode Is Nothing Then
                    ' A Nothing NodeFont means the node uses the TreeView's font, which is already
                    ' the fallback.
                    If Not objCurrentNode.NodeFont Is Nothing Then
                        Return objCurrentNode.NodeFont
                    End If
                End If
            End If

        End Function

        ''' <summary>
        ''' Falls back to the control's ForeColor, with the same fallback cases as GetCellBackColor.
        ''' </summary>
        Private Function GetCellForeColor(ByVal intRow As Integer, ByVal intColumn As Integer) As Drawing.Color

            GetCellForeColor = CType(Me._contentControl, System.Windows.Forms.Control).ForeColor

            If TypeOf (Me._contentControl) Is DataGrid Then
                Dim objDataGrid As DataGrid = CType(Me._contentControl, DataGrid)
                Dim objTableStyle As DataGridTableStyle = Nothing

                objTableStyle = FindTableStyle(objDataGrid)

                ' DataGrid text uses a single ForeColor for all rows; only back colors alternate
                ' between even and odd rows.
                If Not objTableStyle Is Nothing Then
                    GetCellForeColor = objTableStyle.ForeColor
                Else
                    GetCellForeColor = objDataGrid.ForeColor
                End If
            ElseIf TypeOf (Me._contentControl) Is DataGridView Then
                Dim objDataGridView As DataGridView = CType(Me._contentControl, DataGridView)

                Return objDataGridView.Item(intColumn, intRow).InheritedStyle.ForeColor

            ElseIf TypeOf (Me._contentControl) Is CheckedListBox Then
                Dim objCheckedListBox As CheckedListBox = CType(Me._contentControl, CheckedListBox)

                Return objCheckedListBox.ForeColor
            ElseIf TypeOf (Me._contentControl) Is ListBox Then
                Dim objListBox As ListBox = CType(Me._contentControl, ListBox)

                Return objListBox.ForeColor
            ElseIf TypeOf (Me._contentControl) Is ListView Then
                Dim objListView As ListView = CType(Me._contentControl, ListView)

                If intColumn < objListView.Items(intRow).SubItems.Count Then
                    Return objListView.Items(intRow).SubItems(intColumn).ForeColor
                End If

            ElseIf TypeOf (Me._contentControl) Is TreeView Then
                Dim objTreeView As TreeView = CType(Me._contentControl, TreeView)
                Dim objCurrentNode As TreeNode = FindNodeAtRow(objTreeView.Nodes, intRow)
                If Not objCurrentNode Is Nothing Then
                    ' An empty node ForeColor means the node inherits the TreeView's color, so the
                    ' fallback stays.
                    If Not objCurrentNode.ForeColor.IsEmpty Then
                        Return objCurrentNode.ForeColor
                    End If
                End If
            End If

        End Function

        ''' <summary>
        ''' Returns flags for a StringFormat. NoWrap keeps text on one line, while 0 sets no flags
        ''' and lets text wrap inside the cell rectangle. Controls other than DataGridView and
        ''' ListView always return NoWrap.
        ''' </summary>
        Private Function GetCellWrapFlags(ByVal intRow As Integer, ByVal intColumn As Integer) As System.Drawing.StringFormatFlags

            GetCellWrapFlags = Drawing.StringFormatFlags.NoWrap

            If TypeOf (Me._contentControl) Is DataGridView Then
                Dim objDataGridView As DataGridView = CType(Me._contentControl, DataGridView)

                ' Only an explicit True wrap mode allows wrapping; NotSet is treated the same as
                ' False.
                If objDataGridView.Item(intColumn, intRow).InheritedStyle.WrapMode = DataGridViewTriState.NotSet OrElse _
                   objDataGridView.Item(intColumn, intRow).InheritedStyle.WrapMode = dataGridViewTriState.False Then
                    GetCellWrapFlags = Drawing.StringFormatFlags.NoWrap
                Else
                    GetCellWrapFlags = 0
                End If
            ElseIf TypeOf (Me._contentControl) Is ListView Then
                Dim objListView As ListView = CType(Me._contentControl, ListView)

                ' LabelWrap is a control-wide setting, so every ListView cell shares the same
                ' wrapping.
                If Not objListView.LabelWrap Then
                    GetCellWrapFlags = Drawing.StringFormatFlags.NoWrap
                Else
                    GetCellWrapFlags = 0
                End If
            End If

        End Function

        Private Function GetCellText(ByVal intRow As Integer, ByVal intColumn As Integer) As String

            ' An empty string is returned for unhandled controls, out-of-data cases and null
            ' values that have no replacement text.
            GetCellText = ""

            If TypeOf (Me._contentControl) Is DataGrid Then
                Dim objDataGrid As DataGrid = CType(Me._contentControl, DataGrid)
                Dim objTableStyle As DataGridTableStyle = Nothing
                Dim intTable As Integer = 0
                ' GetDataTableIndex reports -1 when no table applies, in which case the cell
                ' prints empty.
                intTable = GetDataTableIndex(objDataGrid)

                If Not intTable = -1 Then
                    ' The DataGrid's DataSource must be a DataSet here. Rows and columns are
                    ' indexed by position in the DataTable, so intColumn follows the table's
                    ' column order, not the order of the table style's columns.
                    If Not IsDBNull(CType(objDataGrid.DataSource, DataSet).Tables(intTable).Rows(intRow)(intColumn)) Then
                        GetCellText = CType(objDataGrid.DataSource, DataSet).Tables(intTable).Rows(intRow)(intColumn).ToString()
                    Else
                        ' A DBNull value prints as the column style's NullText. Without a table
                        ' style it stays the empty string.
                        objTableStyle = FindTableStyle(objDataGrid)

                        If Not objTableStyle Is Nothing Then
                            GetCellText = objTableStyle.GridColumnStyles(intColumn).NullText
                        End If
                    End If
                End If
            ElseIf TypeOf (Me._contentControl) Is DataGridView Then
                Dim objDataGridView As DataGridView = CType(Me._contentControl, DataGridView)

                ' FormattedValue is the text after the cell's formatting has been applied. Both
                ' Nothing and DBNull leave the empty string.
                If Not objDataGridView.Item(intColumn, intRow).FormattedValue Is Nothing Then
                    If Not IsDBNull(objDataGridView.Item(intColumn, intRow).FormattedValue) Then
                        GetCellText = objDataGridView.Item(intColumn, intRow).FormattedValue.ToString()
                    End If

                End If

            ElseIf TypeOf (Me._contentControl) Is CheckedListBox Then
                Dim objCheckedListBox As CheckedListBox = CType(Me._contentControl, CheckedListBox)

                ' A list box item prints through its ToString. A Nothing item prints as the empty
                ' string instead of failing.
                If Not objCheckedListBox.Items.Item(intRow) Is Nothing Then
                    GetCellText = objCheckedListBox.Items.Item(intRow).ToString()
                End If
            ElseIf TypeOf (Me._contentControl) Is ListBox Then
                Dim objListBox As ListBox = CType(Me._contentControl, ListBox)

                If Not objListBox.Items.Item(intRow) Is Nothing Then
                    GetCellText = objListBox.Items.Item(intRow).ToString()
                End If
            ElseIf TypeOf (Me._contentControl) Is ListView Then
                Dim objListView As ListView = CType(Me._contentControl, ListView)

                ' A row with fewer subitems than the requested column prints as "".
                If intColumn < objListView.Items(intRow).SubItems.Count AndAlso Not objListView.Items(intRow).SubItems(intColumn).Text Is Nothing Then
                    GetCellText = objListView.Items(intRow).SubItems(intColumn).Text
                End If
            ElseIf TypeOf (Me._contentControl) Is TreeView Then
                Dim objTreeView As TreeView = CType(Me._contentControl, TreeView)
                Dim objCurrentNode As TreeNode = Nothing
                objCurrentNode = FindNodeAtRow(objTreeView.Nodes, intRow)
                If Not objCurrentNode Is Nothing Then
                    ' A tree has a single printable column, so the node's text is returned for any
                    ' intColumn.
                    GetCellText = objCurrentNode.Text
                End If
            End If

        End Function

        Private Function GetCellImage(ByVal intRow As Integer, ByVal intColumn As Integer) As Drawing.Image

            Dim intImageWidth As Integer
            Dim objImage As Drawing.Image = Nothing
            intImageWidth = 0

            If TypeOf (Me._contentControl) Is DataGridView Then
                ' The cell value goes through GetCellValue and is cast to Image outside the Try
                ' below. A DataGridView cell passed here must therefore hold an Image or Nothing.
                objImage = CType(GetCellValue(intRow, intColumn), Drawing.Image)

            ElseIf TypeOf (Me._contentControl) Is ListView Then
                Dim objListView As ListView = CType(Me._contentControl, ListView)

                ' A ListView image is shown beside the first column only, so other columns return
                ' Nothing.
                If intColumn = 0 Then
                    If Not objListView.SmallImageList Is Nothing Then
                        ' A non-negative ImageIndex takes precedence; ImageKey is used only when
                        ' no index is set. For example, index 2 with key "x" picks image 2.
                        If objListView.Items(intRow).ImageIndex > -1 Then
                            objImage = objListView.SmallImageList.Images(objListView.Items(intRow).ImageIndex)
                        ElseIf objListView.Items(intRow).ImageKey.Length > 0 Then
                            objImage = objListView.SmallImageList.Images(objListView.Items(intRow).ImageKey)
                        End If
                    End If
                End If

            ElseIf TypeOf (Me._contentControl) Is TreeView Then
                Dim objTreeView As TreeView = CType(Me._contentControl, TreeView)
                Dim objTreeNode As TreeNode = Nothing

                ' Without an ImageList a tree node cannot have an image, so no node lookup
                ' happens.
                If Not objTreeView.ImageList Is Nothing Then
                    objTreeNode = FindNodeAtRow(objTreeView.Nodes, intRow)
                    If Not objTreeNode Is Nothing Then
                        If objTreeNode.ImageIndex > -1 Then
                            objImage = objTreeView.ImageList.Images(objTreeNode.ImageIndex)
                        ElseIf objTreeNode.ImageKey.Length > 0 Then
                            objImage = objTreeView.ImageList.Images(objTreeNode.ImageKey)
                        End If
                    End If
                End If
            End If

            ' Reading Width checks that the image is usable. If reading it throws, for example on
            ' an image that has already been disposed, the cell is treated as having no image.
            Try
                If Not objImage Is Nothing Then
                    intImageWidth = objImage.Width
                End If
            Catch ex As Exception
                objImage = Nothing
            End Try

            Return objImage

        End Function

        ''' <summary>
        ''' Unlike GetColumnAlignment, NotSet and unlisted values become MiddleLeft here. Every
        ''' control other than DataGridView also returns MiddleLeft.
        ''' </summary>
        Private Function GetCellAlignment(ByVal intRow As Integer, ByVal intColumn As Integer) As CellAlignment

            GetCellAlignment = CellAlignment.MiddleLeft

            If TypeOf (Me._contentControl) Is DataGridView Then
                Dim objDataGridView As DataGridView = CType(Me._contentControl, DataGridView)

                Select Case objDataGridView.Item(intColumn, intRow).InheritedStyle.Alignment
                    Case DataGridViewContentAlignment.BottomLeft
                        GetCellAlignment = CellAlignment.BottomLeft

                    Case DataGridViewContentAlignment.BottomCenter
                        GetCellAlignment = CellAlignment.BottomCenter

                    Case DataGridViewContentAlignment.BottomRight
                        GetCellAlignment = CellAlignment.BottomRight

                    Case DataGridViewContentAlignment.MiddleLeft
                        GetCellAlignment = CellAlignment.MiddleLeft

                    Case DataGridViewContentAlignment.MiddleCenter
                        GetCellAlignment = CellAlignment.MiddleCenter

                    Case DataGridViewContentAlignment.MiddleRight
                        GetCellAlignment = CellAlignment.MiddleRight

                    Case DataGridViewContentAlignment.TopLeft
                        GetCellAlignment = CellAlignment.TopLeft

                    Case DataGridViewContentAlignment.TopCenter
                        GetCellAlignment = CellAlignment.TopCenter

                    Case DataGridViewContentAlignment.TopRight
                        GetCellAlignment = CellAlignment.TopRight

                    Case DataGridViewContentAlignment.NotSet
                        GetCellAlignment = CellAlignment.MiddleLeft

                    Case Else
                        GetCellAlignment = CellAlignment.MiddleLeft
                End Select
            End If

        End Function

        ''' <summary>
        ''' Maps a DataGridView image cell's layout to DisplayMode. Other controls always get
        ''' Normal.
        ''' </summary>
        Private Function GetImageLayout(ByVal intRow As Integer, ByVal intColumn As Integer) As DisplayMode

            GetImageLayout = DisplayMode.Normal

            If TypeOf (Me._contentControl) Is DataGridView Then
                Dim objDataGridView As DataGridView = CType(Me._contentControl, DataGridView)

                ' A value not listed keeps Normal.
                Select Case CType(objDataGridView.Item(intColumn, intRow), DataGridViewImageCell).ImageLayout
                    Case DataGridViewImageCellLayout.Normal
                        GetImageLayout = DisplayMode.Normal

                    Case DataGridViewImageCellLayout.NotSet
                        ' NotSet is passed through as DisplayMode.NotSet rather than being turned
                        ' into Normal, so the caller decides how an unset layout is drawn.
                        GetImageLayout = DisplayMode.NotSet

                    Case DataGridViewImageCellLayout.Stretch
                        GetImageLayout = DisplayMode.Stretch

                    Case DataGridViewImageCellLayout.Zoom
                        GetImageLayout = DisplayMode.Zoom
                End Select
            End If

        End Function

    End Class

End Namespace
