' Works out how many printed pages the preview's content needs, draws RichTextBox pages through
' window messages, and keeps the preview sized below the toolbar. ComputePages measures the usable
' page area from the document's default page settings and from the header, footer and page-number
' text. It then either steps through the rich text with PrintRichTextPage or counts grid-like
' content into pages across and down, and stores the total in _pageCount and the printer page
' range. PrintRichTextPage shares _currentCharPosition and _characterCount with ComputePages,
' which feeds each returned position back in as the start of the next page.
Option Explicit On 
Option Strict On 

Imports System
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace Brarevia.NetPrint
    Partial Public Class PrintPreview
        Inherits System.Windows.Forms.UserControl

#Region "Main member variables"

#End Region

#Region "Form Designer Code"
#End Region

        ''' <summary>
        ''' Runs on every resize: the preview fills the client area below MainToolStrip, so its top
        ''' moves down and its height shrinks by the toolbar height; any exception raised here is
        ''' discarded.
        ''' </summary>
        Private Sub ResizePreviewControl(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
#Region "ResizePreviewControl"
            Try
                With PreviewControl
                    .Left = Me.ClientRectangle.Left
                    .Top = Me.ClientRectangle.Top + MainToolStrip.Height
                    .Width = Me.ClientRectangle.Width
                    .Height = Me.ClientRectangle.Height - MainToolStrip.Height
                End With
            Catch
            End Try
#End Region
        End Sub

        Private Sub ComputePages()
#Region "ComputePages"
            ' (re)-calculates the number of pages for all possible situations (based on rtb, grd, etc.)

            Dim pagesAcross As Integer = 1
            Dim pagesDown As Integer = 1
            Dim columnsWidth As Integer = 0
            Dim rowsHeight As Integer = 0
            Dim r As Integer = 0
            Dim c As Integer = 0
            Dim measureGraphics As Graphics = Nothing
            Dim pageArgs As PrintPageEventArgs = Nothing
            Dim area As Rectangle = Nothing
            Try
                ' The rich-text branch adds one per formatted page instead of assigning a total,
                ' so the count must start at zero.
                _pageCount = 0

                ' First of all determine the visible content size according to the Margins and headings
                measureGraphics = CreateGraphics()
                ' Page bounds and margins are in hundredths of an inch, so both values start as
                ' the inner margin box in those units.
                With Document.DefaultPageSettings
                    _printableWidth = .Bounds.Width - .Margins.Left - .Margins.Right
                    _rowAreaHeight = .Bounds.Height - .Margins.Top - .Margins.Bottom
                End With
                ' Text heights are measured with the control's own Graphics created above and
                ' rounded by CInt.
                _headerHeight = CInt(measureGraphics.MeasureString(_headerText, _headerFont).Height)
                _footerHeight = CInt(measureGraphics.MeasureString(_footerText, _footerFont).Height)
                _pageNumberHeight = CInt(measureGraphics.MeasureString(_pageNumberText, _pageNumberFont).Height)

                _columnHeaderHeight = GetHeaderHeight()
                _columnCount = GetColumnCount()
                _rowCount = GetRowCount()

                ' Shrink the height by the page header and footer lines
                _rowAreaHeight -= _headerHeight
                _rowAreaHeight -= _footerHeight

                ' The page number line only takes space when _showPageNumbers is set.
                If _showPageNumbers Then
                    _rowAreaHeight -= _pageNumberHeight
                End If

                ' Example: 900 minus page header 20, footer 15, column header 30 and the fixed 20
                ' leaves 815 for rows.
                _rowAreaHeight = _rowAreaHeight - _columnHeaderHeight - 20

                If TypeOf _contentControl Is RichTextBox Then

                    ' The rich-text area is the margin box moved down by the header height and
                    ' shortened by both header and footer, so formatted text stays between those
                    ' lines.
                    area = New Rectangle
                    With Document.DefaultPageSettings
                        area.X = (.Bounds.X) + .Margins.Left
                        area.Y = (.Bounds.Y) + .Margins.Top
                        area.Y += _headerHeight
                        area.Width = (.Bounds.Width) - (.Margins.Left + .Margins.Right)
                        area.Height = (.Bounds.Height) - (.Margins.Top + .Margins.Bottom)
                        area.Height -= _footerHeight + _headerHeight
                    End With

                    pageArgs = New PrintPageEventArgs(measureGraphics, area, Document.DefaultPageSettings.Bounds, Document.DefaultPageSettings)

                    ' Let's recalculate the number of pages
                    r = 0
                    ' Do...Loop While runs at least once, so empty text still counts as one page.
                    ' Each pass formats without drawing from _currentCharPosition, and writing r
                    ' back there makes the next pass start where this page ended; the loop stops
                    ' once r reaches _characterCount, which PrintRichTextPage refreshes from the
                    ' text length.
                    Do
                        PrintRichTextPage(pageArgs, False, r)
                        _pageCount += 1
                        _currentCharPosition = r
                    Loop While r < _characterCount

                Else
                    ' Content that is none of these controls and not an Image keeps pagesAcross
                    ' and pagesDown at 1, and so counts as a single page.
                    If TypeOf _contentControl Is DataGrid Or TypeOf _contentControl Is DataGridView Or TypeOf _contentControl Is ListView _
                                 Or TypeOf _contentControl Is ListBox Or TypeOf _contentControl Is CheckedListBox Or TypeOf _contentControl Is TreeView Then

                        ' 1. Get count of columns per page
                        columnsWidth = 0
                        ' Only visible columns count. Example: printable width 800 and three
                        ' columns of 300: the third brings the total to 900, so pagesAcross
                        ' becomes 2 and the new page starts at 300. A lone 1000-wide column does
                        ' not open a page by itself, because the total is not greater than its own
                        ' width.
                        For r = 0 To _columnCount - 1
                            If IsColumnVisible(r) Then
                                ' Get width of each column, accumulate total width
                                columnsWidth += GetColumnWidth(r)
                                ' If overflow, increase pagesAcross; the overflowing column starts the next page
                                ' unless it is alone on its page, which it then fills by itself
                                If columnsWidth > _printableWidth AndAlso columnsWidth > GetColumnWidth(r) Then
                                    pagesAcross += 1
                                    columnsWidth = GetColumnWidth(r)
                                End If
                            End If
                        Next

                        ' 2. Get count of rows per page
                        rowsHeight = 0
                        ' Rows reset to 0 and step r back, so the overflowing row is added again
                        ' as the first row of the new page. Example: 815 available and rows of
                        ' 300: the third row gives 900, so pagesDown becomes 2 and that row is
                        ' counted again as 300. The second condition also stops a row taller than
                        ' the area from being re-checked forever.
                        For r = 0 To _rowCount - 1
                            If IsRowShown(r) Then
                                rowsHeight += GetRowHeight(r)
                                ' If overflow, increase pagesDown; a row alone on its page fills
                                ' it by itself, however tall
                                If rowsHeight > _rowAreaHeight AndAlso rowsHeight > GetRowHeight(r) Then
                                    pagesDown += 1
                                    rowsHeight = 0
                                    r -= 1
                                End If
                            End If
                        Next

                    ElseIf TypeOf _contentControl Is Image Then
                        ' For an Image the column and row counts are used directly as the page
                        ' grid.
                        pagesAcross = _columnCount
                        pagesDown = _rowCount
                    End If

                    ' The total number of pages is columns * rows
                    _pageCount = pagesAcross * pagesDown
                End If

                ' The printer range is set to 1 through _pageCount so page-range selection matches
                ' the computed total.
                With Document.PrinterSettings
                    .MinimumPage = 1
                    .MaximumPage = _pageCount
                    .FromPage = 1
                    .ToPage = _pageCount
                End With

            Finally
                If Not (pageArgs Is Nothing) Then
                    pageArgs = Nothing
                End If
                ' CreateGraphics returns a Graphics this method owns, so it is disposed here even
                ' when measuring throws.
                If Not (measureGraphics Is Nothing) Then
                    measureGraphics.Dispose()
                    measureGraphics = Nothing
                End If
            End Try
#End Region
        End Sub

        Private Sub ReleaseResources()
            ' Clears the content object and the fonts

#Region "ReleaseResources"
            ' Only the references are dropped and Dispose is not called. ComputePages needs the
            ' fonts set again before it runs, because MeasureString rejects a null font.
            If Not (_contentControl Is Nothing) Then
                _contentControl = Nothing
            End If
            If Not (_footerFont Is Nothing) Then
                _footerFont = Nothing
            End If
            If Not (_headerFont Is Nothing) Then
                _headerFont = Nothing
            End If
            If Not (_pageNumberFont Is Nothing) Then
                _pageNumberFont = Nothing
            End If
#End Region
        End Sub

        Private Sub LocalizeToolStrip()
#Region "LocalizeToolStrip"
            ' Suspending layout batches all the text changes into one layout pass at ResumeLayout.
            Me.SuspendLayout()
            PrintButton.ToolTipText = GetTextOverride(PreviewTextEnum.plePrint, PrintButton.ToolTipText)
            PageSetupButton.ToolTipText = GetTextOverride(PreviewTextEnum.plePage, PageSetupButton.ToolTipText)
            ZoomOutButton.ToolTipText = GetTextOverride(PreviewTextEnum.pleZoomPrevious, ZoomOutButton.ToolTipText)
            ZoomInButton.ToolTipText = GetTextOverride(PreviewTextEnum.pleZoomNext, ZoomInButton.ToolTipText)
            OnePageButton.ToolTipText = GetTextOverride(PreviewTextEnum.pleOnePage, OnePageButton.ToolTipText)
            MultiplePagesButton.ToolTipText = GetTextOverride(PreviewTextEnum.pleMultiplePages, MultiplePagesButton.ToolTipText)
            TwoPagesMenuItem.Text = GetTextOverride(PreviewTextEnum.pleTwoPages, TwoPagesMenuItem.Text)
            TwoPagesMenuItem.ToolTipText = GetTextOverride(PreviewTextEnum.pleTwoPages, TwoPagesMenuItem.ToolTipText)
            ThreePagesMenuItem.Text = GetTextOverride(PreviewTextEnum.pleThreePages, ThreePagesMenuItem.Text)
            ThreePagesMenuItem.ToolTipText = GetTextOverride(PreviewTextEnum.pleThreePages, ThreePagesMenuItem.ToolTipText)
            FourPagesMenuItem.Text = GetTextOverride(PreviewTextEnum.pleFourPages, FourPagesMenuItem.Text)
            FourPagesMenuItem.ToolTipText = GetTextOverride(PreviewTextEnum.pleFourPages, FourPagesMenuItem.ToolTipText)
            SixPagesMenuItem.Text = GetTextOverride(PreviewTextEnum.pleSixPages, SixPagesMenuItem.Text)
            SixPagesMenuItem.ToolTipText = GetTextOverride(PreviewTextEnum.pleSixPages, SixPagesMenuItem.ToolTipText)
            FirstPageButton.ToolTipText = GetTextOverride(PreviewTextEnum.pleFirstPage, FirstPageButton.ToolTipText)
            PreviousPageButton.ToolTipText = GetTextOverride(PreviewTextEnum.plePreviousPage, PreviousPageButton.ToolTipText)
            NextPageButton.ToolTipText = GetTextOverride(PreviewTextEnum.pleNextPage, NextPageButton.ToolTipText)
            LastPageButton.ToolTipText = GetTextOverride(PreviewTextEnum.pleLastPage, LastPageButton.ToolTipText)
            PageLabel.Text = GetTextOverride(PreviewTextEnum.plePagesText, PageLabel.Text)
            ' The label's Tag gets the same override key as its Text, with its current Tag
            ' converted by CStr as the passed value.
            PageLabel.Tag = GetTextOverride(PreviewTextEnum.plePagesText, CStr(PageLabel.Tag))
            Me.ResumeLayout()
#End Region
        End Sub

        Private Sub PrintRichTextPage(ByVal e As PrintPageEventArgs, ByVal renderPage As Boolean, ByRef charPosition As Integer)
#Region "PrintRichTextPage"
            ' While the HDC is held, the Graphics cannot be used for drawing, so ReleaseHdc in
            ' Finally must run even if a message call throws.
            Dim hdc As IntPtr = e.Graphics.GetHdc()
            Try
                Dim range As CharRange
                Dim fmtRange As FormatRange
                Dim hdcRef, rtbRef As HandleRef
                Dim rtbHandle As IntPtr
                Dim result As Integer = 0
                _characterCount = CType(_contentControl, RichTextBox).Text.Length
                range = New CharRange
                ' The range starts at _currentCharPosition, not at the incoming charPosition, and
                ' ends at the text length read just above.
                range.First = _currentCharPosition
                range.Last = _characterCount
                Dim marginRect As NativeRect
                marginRect = New NativeRect
                ' The page rectangles are in hundredths of an inch: dividing by 100 gives inches,
                ' and multiplying by TwipsPerInchX or TwipsPerInchY gives twips.
                marginRect.Left = CInt(e.MarginBounds.Left / 100.0F * TwipsPerInchX)
                marginRect.Top = CInt(e.MarginBounds.Top / 100.0F * TwipsPerInchY)
                marginRect.Right = CInt(e.MarginBounds.Right / 100.0F * TwipsPerInchX)
                marginRect.Bottom = CInt(e.MarginBounds.Bottom / 100.0F * TwipsPerInchY)
                Dim pageRect As NativeRect
                pageRect = New NativeRect
                pageRect.Left = CInt(e.PageBounds.Left / 100.0F * TwipsPerInchX)
                pageRect.Top = CInt(e.PageBounds.Top / 100.0F * TwipsPerInchY)
                pageRect.Right = CInt(e.PageBounds.Right / 100.0F * TwipsPerInchX)
                pageRect.Bottom = CInt(e.PageBounds.Bottom / 100.0F * TwipsPerInchY)
                rtbHandle = CType(_contentControl, RichTextBox).Handle
                rtbRef = New HandleRef(CType(_contentControl, RichTextBox), rtbHandle)
                hdcRef = New HandleRef(e.Graphics, hdc)
                fmtRange = New FormatRange
                ' Layout and drawing both target the same device context.
                fmtRange.DeviceHandle = hdc
                fmtRange.TargetDeviceHandle = hdc
                fmtRange.CharacterRange = range
                fmtRange.RenderArea = marginRect
                fmtRange.PageArea = pageRect
                ' The value returned for this range becomes charPosition, which ComputePages
                ' treats as the start of the next page.
                charPosition = SendMessage(rtbRef, FormatRangeMessage, 0, fmtRange)
                If renderPage Then
                    ' The formatted range is drawn only when renderPage is True, into the same
                    ' twip render rectangle; the counting pass in ComputePages passes False.
                    result = SendMessage(rtbRef, DisplayBandMessage, 0, fmtRange.RenderArea)
                End If
                result = SendMessage(rtbRef, FormatRangeMessage, 0, IntPtr.Zero)
            Finally
                e.Graphics.ReleaseHdc(hdc)
            End Try
#End Region
        End Sub

    End Class
End Namespace
