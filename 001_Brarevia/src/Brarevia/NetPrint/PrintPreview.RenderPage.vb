' Draws one printed page of the grid and reports through HasMorePages whether another PrintPage
' call is needed. It first lays the optional page-number, header and footer bands into the margin
' rectangle. It then draws one row of column headers and fills the body column by column, so that
' a column's rows are finished before the next column begins. The print position lives in
' _currentColumn and _currentRow between calls, and the method moves both forward by as much as
' fits on this page. How each body cell is drawn depends on its column kind. The brushes, pen,
' string format and saved clip are all created during the call, and the Finally block disposes of
' them whether drawing succeeds or throws.
Option Strict On

Namespace Brarevia.NetPrint

Partial Public Class PrintPreview
    Inherits System.Windows.Forms.UserControl

#Region "Event Methods"

    ''' <summary>
    ''' Renders one page per PrintPage call and sets HasMorePages. Position is kept between calls in
    ''' _currentColumn (the next display column) and _currentRow (the next row). Pages therefore
    ''' go by column band: every column for one block of rows, then the next rows from column zero.
    ''' Each column is filled top to bottom before the next column to its right.
    ''' </summary>
    Private Sub RenderPage(ByVal ev As System.Drawing.Printing.PrintPageEventArgs)

        ' Only the body column loop sets this flag. If that loop never runs, for example because
        ' _currentColumn already equals _columnCount, it stays False, and together with
        ' blnMoreRows it decides HasMorePages at the end.
        Dim blnMoreColumns As Boolean = False
        Dim blnMoreRows As Boolean = False
        ' The row loops compare against this value, measured down from PrintUnitY. The value they
        ' use is the one assigned after the bands have been drawn and gdiCellRect has been shrunk
        ' to what remains.
        Dim PagHeight As Integer = 0
        Dim colIndex As Integer = 0
        Dim nodeLevel As Integer = 0
        ' fltWidth and fltHeight are reused in turn for the check box size, the clipped image size
        ' and the zoomed image size, so each branch sets them again before reading them.
        Dim fltHeight As Single = 0
        ' This is height divided by width. The Zoom layout compares it with the same ratio taken
        ' from the cell to decide whether width or height sets the scale.
        Dim fltImageRatio As Single = 0
        Dim fltWidth As Single = 0
        Dim treeIndent As Integer = 0
        ' These hold the page's first display column and first row. The header pass moves
        ' _currentColumn and each body column moves _currentRow, and both are reset to these
        ' values.
        Dim firstColumn As Integer = _currentColumn
        Dim firstRow As Integer = _currentRow
        Dim lineEndX As Integer = 0
        ' Flat draws an empty box. The state becomes Checked only when the cell value is present,
        ' is not DBNull and converts to True.
        Dim gdiCheckBoxState As System.Windows.Forms.ButtonState = ButtonState.Flat
        Dim PagWidth As Integer = 0
        ' This offset from GetLastNodeOffset is compared with the row index when root lines are
        ' drawn, to pick which part of the vertical line belongs to a row.
        Dim lastNode As Integer = 0
        Dim gdiRect As System.Drawing.Rectangle = New Rectangle
        ' A single brush is recoloured for every band, fill and text draw instead of creating a
        ' new brush for each. It is disposed in Finally.
        Dim gdiCellBrush As System.Drawing.SolidBrush = New SolidBrush(Color.Black)
        Dim gdiHeaderBrush As System.Drawing.SolidBrush = New SolidBrush(Color.Black)
        Dim strFormat As StringFormat = Nothing
        Dim imagCell As Image = Nothing
        Dim gdiGridPen As Pen = Nothing
        Dim gdiCellRect As System.Drawing.Rectangle = New Rectangle
        ' This holds the copy of the page clip taken before an image is drawn with the cell clip.
        ' Each new copy replaces and disposes of the previous one, and Finally disposes of the
        ' last.
        Dim gdiOldClip As Region = Nothing
        Dim cellCheckVal As Object = Nothing
        Dim fltCellImageRatio As Single = 0
        Dim textWidth As Integer = 0
        Dim PrintUnitX As Integer = 0
        Dim TempX As Integer = 0
        Dim textStartX As Integer = 0
        Dim rootLineX As Integer = 0
        Dim PrintUnitY As Integer = 0
        Dim TempY As Integer = 0
        Dim lineEndY As Integer = 0
        ' This is the Y where body rows of the current column begin. The row loops compare against
        ' it so the first shown row of every column is always taken.
        Dim rowsTop As Integer = 0

        ' The Try has no Catch, so an exception from any getter or draw call passes to the caller
        ' after Finally has released the GDI objects.
        Try
            Dim blnFirstColumn As Boolean
            Dim blnFirstRow As Boolean
            Dim colType As ColumnKind

            ' MarginBounds is the printable area inside the page margins. All later X and Y
            ' positions are absolute page coordinates within it, not offsets.
            PrintUnitX = ev.MarginBounds.Left        ' X starting printing position for this page
            PrintUnitY = ev.MarginBounds.Top        ' Y starting printing position for this page
            PagWidth = ev.MarginBounds.Width    ' width of useble area
            PagHeight = ev.MarginBounds.Height  ' height of useble area

            ' The pen is one unit wide and takes the configured grid colour. It draws the outlines
            ' of both header and body cells.
            gdiGridPen = New Pen(GetGridLineColor(), 1)
            ' This rectangle starts as the whole margin area. The bands narrow it from the top and
            ' bottom, and afterwards it is reused as the rectangle of each header and body cell.
            gdiCellRect = New Rectangle(PrintUnitX, PrintUnitY, PagWidth, PagHeight)
            ' GenericTypographic is used as the base because it adds no extra padding around text.
            ' Only Alignment, LineAlignment and FormatFlags are changed later.
            strFormat = New StringFormat(StringFormat.GenericTypographic)
            With strFormat
                .Alignment = StringAlignment.Near
                .LineAlignment = StringAlignment.Center
                ' Later code replaces FormatFlags for every header and cell. Trimming is never set
                ' again, so every draw on the page trims overlong text with an ellipsis.
                .FormatFlags = StringFormatFlags.NoWrap
                .Trimming = StringTrimming.EllipsisCharacter
            End With

            ' Any header we should print ?
            If _headerText IsNot "" Then
                PagHeight -= _headerHeight
            End If
            If _footerText IsNot "" Then
                PagHeight -= _footerHeight
            End If
            If _showPageNumbers Then
                PagHeight -= _pageNumberHeight
            End If
            PagHeight = PagHeight - _columnHeaderHeight - 20

            ' The page number is printed only when _showPageNumbers is set; this block handles the
            ' three top positions.
            If _showPageNumbers AndAlso (_pageNumberPosition = PageNumberPositionEnum.pnpTopLeft OrElse _
                _pageNumberPosition = PageNumberPositionEnum.pnpTopCenter OrElse _pageNumberPosition = PageNumberPositionEnum.pnpTopRight) Then
                ' Alignment places the page number left, centre or right within the full width.
                ' LineAlignment Near keeps it against the top edge of gdiCellRect.
                Select Case _pageNumberPosition
                    Case PageNumberPositionEnum.pnpTopLeft
                        strFormat.Alignment = StringAlignment.Near
                        strFormat.LineAlignment = StringAlignment.Near
                    Case PageNumberPositionEnum.pnpTopCenter
                        strFormat.Alignment = StringAlignment.Center
                        strFormat.LineAlignment = StringAlignment.Near
                    Case PageNumberPositionEnum.pnpTopRight
                        strFormat.Alignment = StringAlignment.Far
                        strFormat.LineAlignment = StringAlignment.Near
                End Select
                gdiCellBrush.Color = _pageNumberColor
                ' The page text is built from _currentPageNumber and _pageCount. Nothing in this
                ' method changes either field.
                ev.Graphics.DrawString(ResolvePageText(_currentPageNumber, _pageCount), _
                    _pageNumberFont, gdiCellBrush, gdiCellRect, strFormat)
                ' A top band moves the remaining area down. The bottom bands below only shrink its
                ' height, because they are drawn against the bottom edge with LineAlignment Far.
                ' The bottom page number is drawn first, so the footer text sits above it.
                gdiCellRect.Y += (_pageNumberHeight)
                gdiCellRect.Height -= (_pageNumberHeight)
            End If
            ' The header is drawn after any top page number, so it lands below it, because
            ' gdiCellRect.Y has already been moved past that band.
            If _headerText IsNot "" Then
                Select Case _headerPosition
                    Case HeaderFooterPositionEnum.hfpLeft
                        strFormat.Alignment = StringAlignment.Near
                        strFormat.LineAlignment = StringAlignment.Near
                    Case HeaderFooterPositionEnum.hfpCenter
                        strFormat.Alignment = StringAlignment.Center
                        strFormat.LineAlignment = StringAlignment.Near
                    Case HeaderFooterPositionEnum.hfpRight
                        strFormat.Alignment = StringAlignment.Far
                        strFormat.LineAlignment = StringAlignment.Near
                End Select
                gdiCellBrush.Color = _headerColor
                ev.Graphics.DrawString(ResolveHeaderText(), _headerFont, _
                    gdiCellBrush, gdiCellRect, strFormat)
                ' This moves the remaining area below the header text so the column headers do not
                ' overlap it.
                gdiCellRect.Y += (_headerHeight)
                gdiCellRect.Height -= (_headerHeight)
            End If
            ' The bottom-placed page number uses LineAlignment Far, so it is drawn against the
            ' current bottom of gdiCellRect, which is still the bottom margin at this point.
            If _showPageNumbers AndAlso (_pageNumberPosition = PageNumberPositionEnum.pnpBottomLeft OrElse _
                _pageNumberPosition = PageNumberPositionEnum.pnpBottomCenter OrElse _
                _pageNumberPosition = PageNumberPositionEnum.pnpBottomRight) Then
                Select Case _pageNumberPosition
                    Case PageNumberPositionEnum.pnpBottomLeft
                        strFormat.Alignment = StringAlignment.Near
                        strFormat.LineAlignment = StringAlignment.Far
                    Case PageNumberPositionEnum.pnpBottomCenter
                        strFormat.Alignment = StringAlignment.Center
                        strFormat.LineAlignment = StringAlignment.Far
                    Case PageNumberPositionEnum.pnpBottomRight
                        strFormat.Alignment = StringAlignment.Far
                        strFormat.LineAlignment = StringAlignment.Far
                End Select
                gdiCellBrush.Color = _pageNumberColor
                ev.Graphics.DrawString(ResolvePageText(_currentPageNumber, _pageCount), _
                    _pageNumberFont, gdiCellBrush, _
                    gdiCellRect, strFormat)
                ' Only the height is reduced here. Because the footer is also drawn with
                ' LineAlignment Far, it ends at this new bottom and sits directly above the page
                ' number.
                gdiCellRect.Height -= (_pageNumberHeight)
            End If
            If _footerText IsNot "" Then
                Select Case _footerPosition
                    Case HeaderFooterPositionEnum.hfpLeft
                        strFormat.Alignment = StringAlignment.Near
                        strFormat.LineAlignment = StringAlignment.Far
                    Case HeaderFooterPositionEnum.hfpCenter
                        strFormat.Alignment = StringAlignment.Center
                        strFormat.LineAlignment = StringAlignment.Far
                    Case HeaderFooterPositionEnum.hfpRight
                        strFormat.Alignment = StringAlignment.Far
                        strFormat.LineAlignment = StringAlignment.Far
                End Select
                gdiCellBrush.Color = _footerColor
                ev.Graphics.DrawString(ResolveFooterText(), _footerFont, _
                   gdiCellBrush, gdiCellRect, strFormat)
                ' After this line gdiCellRect covers only the space between the top bands and the
                ' bottom bands, and the grid is laid out within that space.
                gdiCellRect.Height -= (_footerHeight)
            End If

            ' Leave a 10-unit gap below the top bands. PagHeight becomes the height the bands
            ' left, less 20 units at the bottom. Header cells are drawn with height
            ' _columnHeaderHeight.
            gdiCellRect.Y += (10)
            ' PrintUnitY now marks the top of the grid. Every fit test for rows measures from
            ' here, not from the top margin.
            PrintUnitY = gdiCellRect.Top
            PagHeight = gdiCellRect.Height - 20
            ' The header row height is fixed here. The width is set for each column before that
            ' column is drawn or tested.
            gdiCellRect.Height = _columnHeaderHeight

            ' column headers
            If IsHeaderVisible() Then
                ' This guard keeps GetColumnIndexByDisplay from being called with a display
                ' position past the last column once all columns have been printed.
                If _currentColumn < _columnCount Then
                    ' _currentColumn counts display positions, and colIndex is the column index
                    ' that the per-column getters expect. The two are converted with
                    ' GetColumnIndexByDisplay every time.
                    colIndex = GetColumnIndexByDisplay(_currentColumn)
                    If IsColumnVisible(colIndex) Then
                        gdiCellRect.Width = GetColumnWidth(colIndex)
                    Else
                        gdiCellRect.Width = 0
                    End If
                End If
                ' A column is taken while its right edge stays within the margin width. Example:
                ' left margin 100, width 600, columns 250, 250 and 200. After two columns X is
                ' 600, and 600 + 200 - 100 = 700 > 600, so the third column waits for the next
                ' page. Hidden columns have width 0 and never end the loop. The first shown column
                ' of a page is taken even when it is wider than the page.
                While (gdiCellRect.X + gdiCellRect.Width - PrintUnitX <= PagWidth OrElse gdiCellRect.X = PrintUnitX) AndAlso _currentColumn < _columnCount
                    ' Y is set again for each header cell because the body code further down moves
                    ' the same rectangle, and the header row must stay on one line.
                    gdiCellRect.Y = PrintUnitY
                    colIndex = GetColumnIndexByDisplay(_currentColumn)
                    If IsColumnVisible(colIndex) Then
                        ' strFormat is shared by every draw, so each header cell sets its own wrap
                        ' flags and alignment instead of keeping those of the previous cell or
                        ' band.
                        strFormat.FormatFlags = GetTextWrapFlags(colIndex)
                        ApplyAlignment(GetColumnAlignment(colIndex), strFormat)
                        gdiHeaderBrush.Color = GetHeaderBackColor(colIndex)
                        ' The cell is filled before its outline is drawn, so the fill does not
                        ' cover the grid line.
                        ev.Graphics.FillRectangle(gdiHeaderBrush, gdiCellRect)
                        ev.Graphics.DrawRectangle(gdiGridPen, gdiCellRect.X, gdiCellRect.Top, gdiCellRect.Width, gdiCellRect.Height)
                        gdiHeaderBrush.Color = GetHeaderForeColor(colIndex)
                        ' The text box is moved in by 2 units on each side and then restored, so
                        ' that the X advance below still starts from the column's true left edge.
                        gdiCellRect.X += 2
                        gdiCellRect.Width -= 4
                        ev.Graphics.DrawString(GetColumnHeaderText(colIndex), GetHeaderFont(colIndex), gdiHeaderBrush, gdiCellRect, strFormat)
                        gdiCellRect.X -= 2
                        gdiCellRect.Width += 4
                        gdiCellRect.X += GetColumnWidth(colIndex)
                    End If
                    ' Hidden columns still move _currentColumn forward but leave X in place,
                    ' because X advances only inside the visible branch.
                    _currentColumn += 1
                    ' The next column's width is loaded in advance so the While condition tests
                    ' that column's right edge before deciding to draw it. A hidden column counts
                    ' with width 0.
                    If _currentColumn < _columnCount Then
                        colIndex = GetColumnIndexByDisplay(_currentColumn)
                        If IsColumnVisible(colIndex) Then
                            gdiCellRect.Width = GetColumnWidth(colIndex)
                        Else
                            gdiCellRect.Width = 0
                        End If
                    End If
                End While
            End If

            ' The body starts again at the left margin, under the first header cell.
            gdiCellRect.X = PrintUnitX   ' reset x to the left margin
            blnFirstColumn = True
            ' The header pass moved _currentColumn past the columns it drew. The body starts again
            ' from the same first column so body cells line up under their headers.
            _currentColumn = firstColumn
            ' This loads the same width in advance as for the header pass, so the body loop sees
            ' the same first column.
            If _currentColumn < _columnCount Then
                colIndex = GetColumnIndexByDisplay(_currentColumn)
                If IsColumnVisible(colIndex) Then
                    gdiCellRect.Width = GetColumnWidth(colIndex)
                Else
                    gdiCellRect.Width = 0
                End If
            End If

            ' The fit test is the same as the header pass, which makes the body take exactly the
            ' columns whose headers were drawn on this page.
            While (gdiCellRect.X + gdiCellRect.Width - PrintUnitX <= PagWidth OrElse gdiCellRect.X = PrintUnitX) AndAlso _currentColumn < _columnCount
                If IsHeaderVisible() Then
                    ' Body rows start below the header row when headers are shown, and directly at
                    ' PrintUnitY otherwise.
                    gdiCellRect.Y = PrintUnitY + GetHeaderHeight()
                Else
                    gdiCellRect.Y = PrintUnitY
                End If
                rowsTop = gdiCellRect.Y
                colIndex = GetColumnIndexByDisplay(_currentColumn)
                If IsColumnVisible(colIndex) Then
                    ' blnFirstRow lets the Vertical border draw a top edge only once per column,
                    ' on its first shown row.
                    blnFirstRow = True
                    ' A row is printed while its bottom, measured from PrintUnitY, stays within
                    ' PagHeight, and the first shown row of the column however tall it is. Rows
                    ' with IsRowShown false are consumed without moving Y.
                    While _currentRow < GetRowCount() AndAlso (gdiCellRect.Y + GetRowHeight(_currentRow) - PrintUnitY <= PagHeight OrElse gdiCellRect.Y = rowsTop)
                        ' A row that is not shown is skipped. It still uses up its index at
                        ' _currentRow += 1 below, but no drawing happens and Y does not move.
                        If IsRowShown(_currentRow) Then
                            colIndex = GetColumnIndexByDisplay(_currentColumn)
                            ' The cell takes this row's own height, so rows of different heights
                            ' stack exactly.
                            gdiCellRect.Height = GetRowHeight(_currentRow)

                            ' Draw the background of the cell
                            gdiCellBrush.Color = GetCellBackColor(_currentRow, colIndex)
                            ev.Graphics.FillRectangle(gdiCellBrush, gdiCellRect)

                            ' All draws each cell's full rectangle. Vertical draws the
                            ' vertical edges of each cell, the top edge only on a column's first
                            ' row, and a bottom line after the column's last row. Horizontal draws
                            ' the horizontal edges, the left edge only in the page's first column,
                            ' and the right edge after the cell is filled.
                            Select Case GetGridBorder()
                                Case GridBorder.All
                                    ' With All, every cell is outlined on all four sides, and
                                    ' neighbouring cells share their common edges.
                                    ev.Graphics.DrawRectangle(gdiGridPen, gdiCellRect)
                                Case GridBorder.Vertical
                                    ev.Graphics.DrawLine(gdiGridPen, gdiCellRect.X, gdiCellRect.Y, gdiCellRect.X, gdiCellRect.Y + gdiCellRect.Height)
                                    ev.Graphics.DrawLine(gdiGridPen, gdiCellRect.X + gdiCellRect.Width, gdiCellRect.Y, gdiCellRect.X + gdiCellRect.Width, gdiCellRect.Y + gdiCellRect.Height)
                                    If blnFirstRow Then
                                        ev.Graphics.DrawLine(gdiGridPen, gdiCellRect.X, gdiCellRect.Y, gdiCellRect.X + gdiCellRect.Width, gdiCellRect.Y)
                                        blnFirstRow = False
                                    End If
                                Case GridBorder.Horizontal
                                    ev.Graphics.DrawLine(gdiGridPen, gdiCellRect.X, gdiCellRect.Y, gdiCellRect.X + gdiCellRect.Width, gdiCellRect.Y)
                                    ev.Graphics.DrawLine(gdiGridPen, gdiCellRect.X, gdiCellRect.Y + gdiCellRect.Height, gdiCellRect.X + gdiCellRect.Width, gdiCellRect.Y + gdiCellRect.Height)
                                    ' blnFirstColumn is True only during the page's first pass
                                    ' through the column loop and is cleared at the end of that
                                    ' pass, so the left edge of the grid is drawn once per row.
                                    If blnFirstColumn Then
                                        ev.Graphics.DrawLine(gdiGridPen, gdiCellRect.X, gdiCellRect.Y, gdiCellRect.X, gdiCellRect.Y + gdiCellRect.Height)
                                    End If
                            End Select

                            ' Wrap flags, alignment and text colour can differ per cell, so they
                            ' are read again for each cell and replace the values used for the
                            ' headers and the previous cell.
                            strFormat.FormatFlags = GetCellWrapFlags(_currentRow, colIndex)
                            ApplyAlignment(GetColumnAlignment(_currentRow, colIndex), strFormat)
                            gdiCellBrush.Color = GetCellForeColor(_currentRow, colIndex)
                            ' The column kind selects one of five drawing branches. Any kind not
                            ' listed below is drawn as plain text.
                            colType = GetColumnType(colIndex)

                            Select Case colType
                                Case ColumnKind.TreeNode
                                    ' tree column
                                    nodeLevel = GetNodeLevel(_currentRow)
                                    treeIndent = GetTreeIndent()
                                    lastNode = GetLastNodeOffset()
                                    ' textWidth estimates the width of all the node's content,
                                    ' meaning the measured text plus 1, the check box and the
                                    ' image. It is used only to decide whether the indented
                                    ' content still fits inside the cell.
                                    textWidth = CInt(ev.Graphics.MeasureString(GetCellText(_currentRow, colIndex), GetCellFont(_currentRow, colIndex)).Width) + 1
                                    If IsCheckBoxColumn(colIndex) Then
                                        textWidth += SystemInformation.MenuCheckSize.Width
                                    End If
                                    imagCell = GetCellImage(_currentRow, colIndex)
                                    If imagCell IsNot Nothing Then
                                        textWidth += imagCell.Width
                                    End If
                                    ' The content starts one indent per level from the left, plus
                                    ' one more indent when root lines are shown. Example: indent
                                    ' 16, level 2, root lines and no image list give TempX = X +
                                    ' 48 and rootLineX = X + 8.
                                    TempX = gdiCellRect.X
                                    TempX += treeIndent * nodeLevel
                                    If HasRootLines() Then
                                        rootLineX = gdiCellRect.X
                                        If Not HasImageList() Then
                                            rootLineX += CInt(treeIndent / 2)
                                        End If
                                        TempX += treeIndent
                                    End If
                                    textStartX = TempX
                                    ' _treeShiftLevel persists across rows and pages and holds the
                                    ' level at which deep nodes were shifted left. If the content
                                    ' would pass the cell's right edge and such a shift is active,
                                    ' indent relative to that level: level 5 with _treeShiftLevel 3
                                    ' gives two steps. Otherwise the shift is dropped.
                                    If textStartX + textWidth > gdiCellRect.Right And _treeShiftLevel > 0 Then
                                        TempX = gdiCellRect.X
                                        TempX += treeIndent * (nodeLevel - _treeShiftLevel)
                                        If HasRootLines() Then
                                            rootLineX = gdiCellRect.X
                                            If Not HasImageList() Then
                                                rootLineX += CInt(treeIndent / 2)
                                            End If
                                            TempX += treeIndent
                                        End If
                                        textStartX = TempX
                                    Else
                                        _treeShiftLevel = 0
                                    End If
                                    ' If it is still too wide, start at the cell's left edge and
                                    ' record this level in _treeShiftLevel, so the following rows
                                    ' are shifted by the same amount.
                                    If textStartX + textWidth > gdiCellRect.Right Then
                                        _treeShiftLevel = nodeLevel
                                        TempX = gdiCellRect.X
                                        If HasRootLines() Then
                                            rootLineX = gdiCellRect.X
                                            If Not HasImageList() Then
                                                rootLineX += CInt(treeIndent / 2)
                                            End If
                                            TempX += treeIndent
                                        End If
                                        textStartX = TempX
                                    End If
                                    ' TempX steps back to where the connector lines sit: half an
                                    ' indent without an image list, a full indent with one. With
                                    ' the example above, X + 48 becomes X + 40.
                                    If nodeLevel > 0 Or HasRootLines() Then
                                        If Not HasImageList() Then
                                            TempX -= CInt(treeIndent / 2)
                                        Else
                                            TempX -= treeIndent
                                        End If
                                        ' The root line is drawn only when no left shift is
                                        ' active. Row 0 draws from the middle of the row down, row
                                        ' lastNode - 1 draws from the top to the middle, and rows
                                        ' before it draw the full height. Case 0 is tested first,
                                        ' so row 0 always takes the lower half, and rows at or
                                        ' after lastNode get no root line.
                                        If HasRootLines() And _treeShiftLevel = 0 Then
                                            Select Case _currentRow
                                                Case 0
                                                    TempY = CInt(gdiCellRect.Y + gdiCellRect.Height / 2)
                                                    lineEndY = gdiCellRect.Y + gdiCellRect.Height
                                                    If rootLineX <= gdiCellRect.Right Then
                                                        If TempY <= gdiCellRect.Bottom Then
                                                            If lineEndY <= gdiCellRect.Bottom Then
                                                                ev.Graphics.DrawLine(Pens.DarkGray, rootLineX, TempY, rootLineX, lineEndY)
                                                            End If
                                                        End If
                                                    End If
                                                Case lastNode - 1
                                                    TempY = gdiCellRect.Y
                                                    lineEndY = CInt(gdiCellRect.Y + gdiCellRect.Height / 2)
                                                    If rootLineX <= gdiCellRect.Right Then
                                                        If TempY <= gdiCellRect.Bottom Then
                                                            If lineEndY <= gdiCellRect.Bottom Then
                                                                ev.Graphics.DrawLine(Pens.DarkGray, rootLineX, TempY, rootLineX, lineEndY)
                                                            End If
                                                        End If
                                                    End If
                                                Case Is < lastNode - 1
                                                    TempY = gdiCellRect.Y
                                                    lineEndY = gdiCellRect.Y + gdiCellRect.Height
                                                    If rootLineX <= gdiCellRect.Right Then
                                                        If TempY <= gdiCellRect.Bottom Then
                                                            If lineEndY <= gdiCellRect.Bottom Then
                                                                ev.Graphics.DrawLine(Pens.DarkGray, rootLineX, TempY, rootLineX, lineEndY)
                                                            End If
                                                        End If
                                                    End If
                                            End Select
                                        End If
                                        ' The vertical stub from the row's top to its middle is
                                        ' drawn only for nodes deeper than the current shift
                                        ' level. Nodes moved flat to the left edge get none.
                                        If nodeLevel - _treeShiftLevel > 0 Then
                                            If HasGridLines() Then
                                                TempY = gdiCellRect.Y
                                                lineEndY = CInt(gdiCellRect.Y + gdiCellRect.Height / 2)
                                                If TempX <= gdiCellRect.Right AndAlso TempY <= gdiCellRect.Bottom AndAlso lineEndY <= gdiCellRect.Bottom Then
                                                    ev.Graphics.DrawLine(Pens.DarkGray, TempX, TempY, TempX, lineEndY)
                                                End If
                                            End If
                                        End If
                                        ' The horizontal connector runs at mid-height from TempX
                                        ' to the content start. With an image list it is shortened
                                        ' by half the check box or image width, because that glyph
                                        ' is centred on textStartX.
                                        If HasGridLines() Then
                                            TempY = CInt(gdiCellRect.Y + gdiCellRect.Height / 2)
                                            lineEndY = TempY
                                            lineEndX = textStartX
                                            If HasImageList() Then
                                                If IsCheckBoxColumn(colIndex) Then
                                                    lineEndX -= CInt(SystemInformation.MenuCheckSize.Width / 2)
                                                Else
                                                    imagCell = GetCellImage(_currentRow, colIndex)
                                                    If imagCell IsNot Nothing Then
                                                        lineEndX -= CInt(imagCell.Width / 2)
                                                    End If
                                                End If
                                            End If
                                            If lineEndX <= gdiCellRect.Right AndAlso TempY <= gdiCellRect.Bottom Then
                                                If lineEndY <= gdiCellRect.Bottom Then
                                                    ev.Graphics.DrawLine(Pens.DarkGray, TempX, TempY, lineEndX, lineEndY)
                                                End If
                                            End If
                                        End If
                                        ' From here on TempX is the left edge of the check box,
                                        ' image and text.
                                        TempX = textStartX
                                    End If

                                    If IsCheckBoxColumn(colIndex) Then
                                        ' Nothing and DBNull leave the box unchecked. Any other
                                        ' value goes through CBool, so a value that cannot convert
                                        ' to Boolean throws, and that exception leaves the method
                                        ' through the Finally block.
                                        cellCheckVal = GetCellValue(_currentRow, colIndex)
                                        gdiCheckBoxState = ButtonState.Flat
                                        If cellCheckVal IsNot Nothing Then
                                            If Not IsDBNull(cellCheckVal) Then
                                                If CBool(GetCellValue(_currentRow, colIndex)) Then
                                                    gdiCheckBoxState = ButtonState.Checked
                                                End If
                                            End If
                                        End If
                                        fltWidth = SystemInformation.MenuCheckSize.Width
                                        fltHeight = SystemInformation.MenuCheckSize.Height
                                        ' When half the box would pass the cell's right or bottom
                                        ' edge, its size is cut to twice the remaining room. A box
                                        ' with no room left is skipped. The box is centred on the
                                        ' row's middle.
                                        TempY = CInt(gdiCellRect.Y + gdiCellRect.Height / 2)
                                        ' Example: with a 16-unit box and TempX 5 units short of
                                        ' Right, 8 > 5 holds, so the width becomes 10. When TempX
                                        ' is at or past Right, the width becomes 0 or less and the
                                        ' box is skipped.
                                        If TempX + fltWidth / 2 > gdiCellRect.Right Then
                                            fltWidth = (gdiCellRect.Right - TempX) * 2
                                        End If
                                        If TempY + fltHeight / 2 > gdiCellRect.Bottom Then
                                            fltHeight = (gdiCellRect.Bottom - TempY) * 2
                                        End If
                                        If fltWidth > 0 And fltHeight > 0 Then
                                            ' With an image list, the box is centred on TempX,
                                            ' which matches the connector end above. Otherwise its
                                            ' left edge starts at TempX.
                                            If HasImageList() Then
                                                TempX -= CInt(fltWidth / 2)
                                            End If
                                            TempY = gdiCellRect.Y + CInt(gdiCellRect.Height / 2 - fltHeight / 2)
                                            ControlPaint.DrawCheckBox(ev.Graphics, TempX, TempY, CInt(fltWidth), _
                                                CInt(fltHeight), gdiCheckBoxState)
                                            ' The advance uses the full box width plus a gap of 3
                                            ' even when the box was drawn cut, so the image and
                                            ' text start at the same offset on every row.
                                            TempX += SystemInformation.MenuCheckSize.Width + 3
                                        End If
                                    End If

                                    ' image of the node
                                    imagCell = GetCellImage(_currentRow, colIndex)
                                    ' The image is cut to the room left in the cell. Because TempY
                                    ' is still the row top at this point, the height cut is
                                    ' measured from the top before the image is centred
                                    ' vertically.
                                    If imagCell IsNot Nothing Then
                                        TempY = gdiCellRect.Y
                                        fltWidth = imagCell.Width
                                        If TempX + fltWidth > gdiCellRect.Right Then
                                            fltWidth = gdiCellRect.Right - TempX
                                        End If
                                        fltHeight = imagCell.Height
                                        If TempY + fltHeight > gdiCellRect.Bottom Then
                                            fltHeight = gdiCellRect.Bottom - TempY
                                        End If
                                        If fltWidth > 0 And fltHeight > 0 Then
                                            ' With an image list, a node image is centred on TempX
                                            ' the same way as the check box. In a check box column
                                            ' it follows the box without that shift.
                                            If HasImageList() Then
                                                If Not IsCheckBoxColumn(colIndex) Then
                                                    TempX -= CInt(fltWidth / 2)
                                                End If
                                            End If
                                            TempY = gdiCellRect.Y + CInt(gdiCellRect.Height / 2 - fltHeight / 2)
                                            ev.Graphics.DrawImage(imagCell, CSng(TempX), CSng(TempY), fltWidth, fltHeight)
                                            TempX += CInt(fltWidth) + 3
                                        End If
                                    End If
                                    TempY = gdiCellRect.Y
                                    ' The text box runs from the current TempX to the cell's right
                                    ' edge over the full row height, so LineAlignment from the
                                    ' cell's alignment decides the vertical placement.
                                    gdiRect = New Rectangle(TempX, TempY, gdiCellRect.Right - TempX, gdiCellRect.Bottom - TempY)
                                    ev.Graphics.DrawString(GetCellText(_currentRow, colIndex), GetCellFont(_currentRow, colIndex), gdiCellBrush, gdiRect, strFormat)

                                ' CheckBox centres the check box in the cell and draws nothing
                                ' else. ListItem places the check box 3 units in from the left,
                                ' followed by the image and the text.
                                Case ColumnKind.CheckBox, ColumnKind.ListItem
                                    TempX = gdiCellRect.X
                                    TempY = gdiCellRect.Y
                                    If IsCheckBoxColumn(colIndex) Then
                                        cellCheckVal = GetCellValue(_currentRow, colIndex)
                                        gdiCheckBoxState = ButtonState.Flat
                                        If cellCheckVal IsNot Nothing AndAlso Not IsDBNull(cellCheckVal) Then
                                            If CBool(cellCheckVal) Then
                                                gdiCheckBoxState = ButtonState.Checked
                                            End If
                                        End If
                                        fltWidth = SystemInformation.MenuCheckSize.Width
                                        fltHeight = SystemInformation.MenuCheckSize.Height
                                        ' A CheckBox column centres the box in the cell. Example:
                                        ' a cell 100 wide with a 14-unit box gives TempX = X + 43.
                                        ' A ListItem column places it 3 units in from the left.
                                        If colType = ColumnKind.CheckBox Then
                                            TempX = gdiCellRect.X + CInt(gdiCellRect.Width / 2 - fltWidth / 2)
                                            TempY = gdiCellRect.Y + CInt(gdiCellRect.Height / 2 - fltHeight / 2)
                                        Else
                                            TempX += 3
                                            TempY = gdiCellRect.Y + CInt(gdiCellRect.Height / 2 - fltHeight / 2)
                                        End If
                                        ControlPaint.DrawCheckBox(ev.Graphics, TempX, TempY, CInt(fltWidth), CInt(fltHeight), gdiCheckBoxState)
                                        ' TempX moves past the box plus a gap of 3, so the image
                                        ' or text of a ListItem starts after it.
                                        TempX = TempX + CInt(fltWidth) + 3
                                    End If
                                    ' Only ListItem draws an image and text here. A CheckBox
                                    ' column shows nothing but the box.
                                    If colType = ColumnKind.ListItem Then
                                        imagCell = GetCellImage(_currentRow, colIndex)
                                        If imagCell IsNot Nothing Then
                                            fltWidth = imagCell.Width
                                            ' The image width is cut to the room to the right of
                                            ' TempX. The height is cut only after the image is
                                            ' centred vertically, against the cell's bottom.
                                            If TempX + fltWidth > gdiCellRect.Right Then
                                                fltWidth = gdiCellRect.Right - TempX
                                            End If
                                            fltHeight = imagCell.Height
                                            TempY = gdiCellRect.Y + CInt(gdiCellRect.Height / 2 - fltHeight / 2)
                                            If TempY + fltHeight > gdiCellRect.Bottom Then
                                                fltHeight = gdiCellRect.Bottom - TempY
                                            End If
                                            If fltWidth > 0 And fltHeight > 0 Then
                                                ev.Graphics.DrawImage(imagCell, CSng(TempX), CSng(TempY), fltWidth, fltHeight)
                                                TempX = TempX + CInt(fltWidth) + 3
                                            End If
                                        End If
                                        ' The text box starts at the last TempY. That is the cell
                                        ' top when neither a box nor an image changed it, and
                                        ' otherwise the top of whichever was drawn last.
                                        gdiRect = New Rectangle(TempX, TempY, gdiCellRect.Right - TempX, gdiCellRect.Bottom - TempY)
                                        ev.Graphics.DrawString(GetCellText(_currentRow, colIndex), GetCellFont(_currentRow, colIndex), gdiCellBrush, gdiRect, strFormat)
                                    End If

                                Case ColumnKind.Image
                                    ' image column
                                    imagCell = GetCellImage(_currentRow, colIndex)
                                    If imagCell IsNot Nothing Then
                                        ' These starting values are what any alignment not matched
                                        ' by the Select below uses.
                                        TempX = gdiCellRect.X
                                        TempY = gdiCellRect.Y
                                        ' The clip is saved because the Normal and NotSet layouts
                                        ' draw at natural size with the clip set to the cell,
                                        ' which cuts off any overhang. The saved clip is restored
                                        ' right after drawing.
                                        ' Clip returns a copy; the copy kept for the previous cell is
                                        ' released first.
                                        If gdiOldClip IsNot Nothing Then gdiOldClip.Dispose()
                                        gdiOldClip = ev.Graphics.Clip
                                        ' Normal and NotSet draw the image at its natural size.
                                        ' Example: a 60 x 60 image with MiddleCenter in a 100 x 40
                                        ' cell at (0,0) gets TempX = 20 and TempY = -10, and the
                                        ' cell clip cuts off the 10 units above and below.
                                        If GetImageLayout(_currentRow, colIndex) = DisplayMode.Normal OrElse GetImageLayout(_currentRow, colIndex) = DisplayMode.NotSet Then
                                            Select Case GetColumnAlignment(_currentRow, colIndex)
                                                Case CellAlignment.None
                                                    TempX = gdiCellRect.X
                                                    TempY = CInt(gdiCellRect.Y + gdiCellRect.Height / 2 - imagCell.Height / 2)
                                                Case CellAlignment.TopLeft
                                                    TempX = gdiCellRect.X
                                                    TempY = gdiCellRect.Y
                                                Case CellAlignment.TopCenter
                                                    TempX = CInt(gdiCellRect.X + gdiCellRect.Width / 2 - imagCell.Width / 2)
                                                    TempY = gdiCellRect.Y
                                                Case CellAlignment.TopRight
                                                    TempX = gdiCellRect.X + gdiCellRect.Width - imagCell.Width
                                                    TempY = gdiCellRect.Y
                                                Case CellAlignment.MiddleLeft
                                                    TempX = gdiCellRect.X
                                                    TempY = CInt(gdiCellRect.Y + gdiCellRect.Height / 2 - imagCell.Height / 2)
                                                Case CellAlignment.MiddleCenter
                                                    TempX = CInt(gdiCellRect.X + gdiCellRect.Width / 2 - imagCell.Width / 2)
                                                    TempY = CInt(gdiCellRect.Y + gdiCellRect.Height / 2 - imagCell.Height / 2)
                                                Case CellAlignment.BottomCenter
                                                    TempX = CInt(gdiCellRect.X + gdiCellRect.Width / 2 - imagCell.Width / 2)
                                                    TempY = gdiCellRect.Y + gdiCellRect.Height - imagCell.Height
                                                Case CellAlignment.BottomRight
                                                    TempX = gdiCellRect.X + gdiCellRect.Width - imagCell.Width
                                                    TempY = gdiCellRect.Y + gdiCellRect.Height - imagCell.Height
                                                Case CellAlignment.MiddleRight
                                                    TempX = gdiCellRect.X + gdiCellRect.Width - imagCell.Width
                                                    TempY = CInt(gdiCellRect.Y + gdiCellRect.Height / 2 - imagCell.Height / 2)
                                                Case CellAlignment.BottomLeft
                                                    TempX = gdiCellRect.X
                                                    TempY = gdiCellRect.Y + gdiCellRect.Height - imagCell.Height
                                            End Select
                                            ev.Graphics.SetClip(gdiCellRect)
                                            ev.Graphics.DrawImage(imagCell, TempX, TempY, imagCell.Width, imagCell.Height)
                                            ev.Graphics.Clip = gdiOldClip
                                        ElseIf GetImageLayout(_currentRow, colIndex) = DisplayMode.Stretch Then
                                            ' Stretch fills the cell and does not keep the
                                            ' image's aspect ratio.
                                            ev.Graphics.DrawImage(imagCell, gdiCellRect.Left, gdiCellRect.Top, gdiCellRect.Width, gdiCellRect.Height)
                                        ElseIf GetImageLayout(_currentRow, colIndex) = DisplayMode.Zoom Then
                                            fltWidth = 0
                                            fltHeight = 0
                                            ' Zoom keeps the aspect ratio. Example: an image
                                            ' 200 x 100 (ratio 0.5) in a 100 x 80 cell (ratio
                                            ' 0.8). Since 0.5 < 0.8, it is drawn 100 wide and 50
                                            ' high, then placed by the alignment.
                                            fltImageRatio = CSng(imagCell.Height) / CSng(imagCell.Width)
                                            fltCellImageRatio = CSng(gdiCellRect.Height) / CSng(gdiCellRect.Width)
                                            ' The other branch handles relatively tall images.
                                            ' Example: a 100 x 200 image (ratio 2) in a 100 x 80
                                            ' cell is drawn 80 high and 40 wide.
                                            If fltImageRatio < fltCellImageRatio Then
                                                fltWidth = gdiCellRect.Width
                                                fltHeight = fltWidth * fltImageRatio
                                            Else
                                                fltHeight = gdiCellRect.Height
                                                fltWidth = fltHeight / fltImageRatio
                                            End If
                                            ' Placement uses the scaled size, so a centred zoomed
                                            ' image leaves equal margins on both sides of the axis
                                            ' that was not filled.
                                            Select Case GetColumnAlignment(_currentRow, colIndex)
                                                Case CellAlignment.None
                                                    TempX = gdiCellRect.X
                                                    TempY = CInt(gdiCellRect.Y + gdiCellRect.Height / 2 - fltHeight / 2)
                                                Case CellAlignment.TopLeft
                                                    TempX = gdiCellRect.X
                                                    TempY = gdiCellRect.Y
                                                Case CellAlignment.TopCenter
                                                    TempX = CInt(gdiCellRect.X + gdiCellRect.Width / 2 - fltWidth / 2)
                                                    TempY = gdiCellRect.Y
                                                Case CellAlignment.TopRight
                                                    TempX = CInt(gdiCellRect.X + gdiCellRect.Width - fltWidth)
                                                    TempY = gdiCellRect.Y
                                                Case CellAlignment.MiddleLeft
                                                    TempX = gdiCellRect.X
                                                    TempY = CInt(gdiCellRect.Y + gdiCellRect.Height / 2 - fltHeight / 2)
                                                Case CellAlignment.MiddleCenter
                                                    TempX = CInt(gdiCellRect.X + gdiCellRect.Width / 2 - fltWidth / 2)
                                                    TempY = CInt(gdiCellRect.Y + gdiCellRect.Height / 2 - fltHeight / 2)
                                                Case CellAlignment.BottomCenter
                                                    TempX = CInt(gdiCellRect.X + gdiCellRect.Width / 2 - fltWidth / 2)
                                                    TempY = CInt(gdiCellRect.Y + gdiCellRect.Height - fltHeight)
                                                Case CellAlignment.BottomRight
                                                    TempX = CInt(gdiCellRect.X + gdiCellRect.Width - fltWidth)
                                                    TempY = CInt(gdiCellRect.Y + gdiCellRect.Height - fltHeight)
                                                Case CellAlignment.MiddleRight
                                                    TempX = CInt(gdiCellRect.X + gdiCellRect.Width - fltWidth)
                                                    TempY = CInt(gdiCellRect.Y + gdiCellRect.Height / 2 - fltHeight / 2)
                                                Case CellAlignment.BottomLeft
                                                    TempX = gdiCellRect.X
                                                    TempY = CInt(gdiCellRect.Y + gdiCellRect.Height - fltHeight)
                                            End Select
                                            ev.Graphics.DrawImage(imagCell, CSng(TempX), CSng(TempY), fltWidth, fltHeight)
                                        End If
                                    End If

                                Case ColumnKind.Link
                                    ' underlined text
                                    gdiCellRect.X += 2
                                    gdiCellRect.Width -= 4
                                    ' An underlined copy of the cell font is created for each link
                                    ' cell, and the Using block disposes of it once the text has
                                    ' been drawn.
                                    Using underlineFont As Font = New Font(GetCellFont(_currentRow, colIndex), FontStyle.Underline)
                                        ev.Graphics.DrawString(GetCellText(_currentRow, colIndex), underlineFont, gdiCellBrush, gdiCellRect, strFormat)
                                    End Using
                                    gdiCellRect.X -= 2
                                    gdiCellRect.Width += 4

                                Case Else
                                    ' text column
                                    gdiCellRect.X += 2
                                    gdiCellRect.Width -= 4
                                    ev.Graphics.DrawString(GetCellText(_currentRow, colIndex), GetCellFont(_currentRow, colIndex), gdiCellBrush, gdiCellRect, strFormat)
                                    gdiCellRect.X -= 2
                                    gdiCellRect.Width += 4
                            End Select

                            ' print right edge line if this is the last column on the page
                            If GetGridBorder() = GridBorder.Horizontal Then
                                If _currentColumn + 1 >= _columnCount Then
                                    ev.Graphics.DrawLine(gdiGridPen, gdiCellRect.X + gdiCellRect.Width, gdiCellRect.Y, gdiCellRect.X + gdiCellRect.Width, gdiCellRect.Y + gdiCellRect.Height)
                                Else
                                    If gdiCellRect.X + GetColumnWidth(colIndex) + GetColumnWidth(GetColumnIndexByDisplay(_currentColumn + 1)) - PrintUnitX > PagWidth Then
                                        ev.Graphics.DrawLine(gdiGridPen, gdiCellRect.X + gdiCellRect.Width, gdiCellRect.Y, gdiCellRect.X + gdiCellRect.Width, gdiCellRect.Y + gdiCellRect.Height)
                                    End If
                                End If
                            End If
                            ' Y moves only for shown rows, which keeps hidden rows from leaving
                            ' gaps.
                            gdiCellRect.Y += GetRowHeight(_currentRow)
                        End If
                        ' Every row index is used up here, shown or not, so _currentRow is left
                        ' where this column stopped.
                        _currentRow += 1
                        If GetGridBorder() = GridBorder.Vertical Then
                            ' With Vertical borders, a closing bottom line is drawn at the new Y
                            ' when another row of the last drawn height would pass PagHeight, or
                            ' when there are no rows left.
                            If gdiCellRect.Y + gdiCellRect.Height - PrintUnitY > PagHeight OrElse _currentRow >= GetRowCount() Then
                                ev.Graphics.DrawLine(gdiGridPen, gdiCellRect.X, gdiCellRect.Y, gdiCellRect.X + gdiCellRect.Width, gdiCellRect.Y)
                            End If
                        End If
                    End While
                    colIndex = GetColumnIndexByDisplay(_currentColumn)
                    ' X moves right by the full column width only for a shown column. A hidden
                    ' column leaves X unchanged.
                    gdiCellRect.X += GetColumnWidth(colIndex)
                Else
                    ' hidden column: only count the rows that fit, with the same test as a shown
                    ' column
                    While _currentRow < GetRowCount() AndAlso (gdiCellRect.Y + GetRowHeight(_currentRow) - PrintUnitY <= PagHeight OrElse gdiCellRect.Y = rowsTop)
                        If IsRowShown(_currentRow) Then
                            gdiCellRect.Height = GetRowHeight(_currentRow)
                            gdiCellRect.Y += GetRowHeight(_currentRow)
                        End If
                        _currentRow += 1
                    End While
                End If

                _currentColumn += 1
                If _currentColumn < _columnCount Then
                    colIndex = GetColumnIndexByDisplay(_currentColumn)
                    If IsColumnVisible(colIndex) Then
                        gdiCellRect.Width = GetColumnWidth(colIndex)
                    Else
                        gdiCellRect.Width = 0
                    End If
                End If
                ' Only the first column of the page draws the left edge for Horizontal borders.
                blnFirstColumn = False
                ' Each further column on this page restarts at the page's first row. After the
                ' last column nothing is set back, so _currentRow keeps the row where that
                ' column stopped and becomes the next page's starting row.
                If _currentColumn < _columnCount Then
                    _currentRow = firstRow
                    blnMoreColumns = True
                Else
                    blnMoreColumns = False
                End If
            End While

            ' check if we need to continue printing (more columns left, more rows left)
            If _currentRow >= GetRowCount() Then
                blnMoreRows = False
            Else
                blnMoreRows = True
                If Not blnMoreColumns Then
                    _currentColumn = 0
                End If
            End If

            ' Printing ends only when both all columns and all rows are done. Any other outcome
            ' asks the print system for another page.
            If Not blnMoreColumns AndAlso Not blnMoreRows Then
                ev.HasMorePages = False
                Return
            End If
            ev.HasMorePages = True
        Finally
            ' Only the local reference is cleared here. The image is not disposed by this method.
            If imagCell IsNot Nothing Then
                imagCell = Nothing
            End If
            ' The clip copy exists only if an image cell was drawn on this page. Otherwise it is
            ' still Nothing and is skipped.
            If gdiOldClip IsNot Nothing Then
                gdiOldClip.Dispose()
                gdiOldClip = Nothing
            End If
            ' The pen, both brushes and the string format were all created in this call, so each
            ' is disposed here, also when drawing threw.
            If gdiGridPen IsNot Nothing Then
                gdiGridPen.Dispose()
                gdiGridPen = Nothing
            End If
            If gdiCellBrush IsNot Nothing Then
                gdiCellBrush.Dispose()
                gdiCellBrush = Nothing
            End If
            If gdiHeaderBrush IsNot Nothing Then
                gdiHeaderBrush.Dispose()
                gdiHeaderBrush = Nothing
            End If
            If strFormat IsNot Nothing Then
                strFormat.Dispose()
                strFormat = Nothing
            End If
        End Try
    End Sub

#End Region

End Class

End Namespace
