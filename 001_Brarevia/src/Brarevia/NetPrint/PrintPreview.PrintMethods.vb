' Lays out printed pages for the PrintPreview control. Each page method starts from the printer's
' margin bounds and draws, in order, a top page number, the header, a bottom page number and the
' footer, shrinking one working rectangle after each piece. It then fills what is left with either
' a supplied image or rich-text content. Fields such as _currentPageNumber, _pageCount and
' _currentCharPosition carry paging state between calls, and ResetPageState returns them to
' first-page values before a run. ApplyAlignment turns a cell alignment into StringFormat
' settings, and UpdatePageLabel fills page placeholders in the preview's label.
#Region " Imports "

Imports System.Drawing.Printing
Imports System.Resources

#End Region

Namespace Brarevia.NetPrint


    Partial Public Class PrintPreview
        Inherits System.Windows.Forms.UserControl


#Region " Declarations "

        ' ****
        ' Needed for page navigation
        ' ****

        ' ****
        ' Bottom text Variables
        ' ****

        ' ****
        ' Top text Variables
        ' ****

        ' ****
        ' PageNumber Variables
        ' ****

        ' ****
        ' Controls
        ' ****

#End Region

#Region " Print Methods "


#Region " PrintImagePage "

        ' ****
        ' PrintImagePage - Print Image including Header and Footer
        ' ****
        Private Sub PrintImagePage(ByVal pageImage As System.Drawing.Image, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

            ' ****
            ' Need something to read the PageImage into, well size anyway
            ' ****
            Dim pageImageRectangle As Rectangle
            ' Starts as an empty rectangle so the variable has a value before the Try block
            ' assigns the real area from the margin bounds.
            pageImageRectangle = New Rectangle()
            ' ****
            ' Need something to control our formatting
            ' ****
            Dim sfPageText As System.Drawing.StringFormat
            ' Starts as Nothing so the Finally block can tell whether a StringFormat was ever
            ' created before it calls Dispose, for example if the constructor throws.
            sfPageText = Nothing

            ' Try/Finally with no Catch: any drawing exception goes on to the caller of the print
            ' event, but the StringFormat is still disposed.
            Try
                ' ****
                ' set page bounds return rectangle
                ' ****
                pageImageRectangle = New Rectangle(e.MarginBounds.Left, e.MarginBounds.Top, e.MarginBounds.Width, e.MarginBounds.Height)
                ' ****
                ' Set content formatting
                ' ****
                sfPageText = New System.Drawing.StringFormat(System.Drawing.StringFormat.GenericTypographic)
                ' Base format for every text piece: one line, no wrapping, and an ellipsis when
                ' text is too long for the width. The format is built as a copy of
                ' GenericTypographic, so setting properties here leaves the shared generic
                ' instance unchanged. Later Select blocks only replace the two alignment
                ' properties.
                With sfPageText
                    .Alignment = Drawing.StringAlignment.Near
                    .LineAlignment = Drawing.StringAlignment.Center
                    .FormatFlags = Drawing.StringFormatFlags.NoWrap
                    .Trimming = Drawing.StringTrimming.EllipsisCharacter
                End With ' sfPageText
                ' ****
                ' Handle PageNumber Positioning
                ' ****
                If _showPageNumbers = True Then
                    ' Only the three top positions are handled here, so the top page number gets
                    ' the topmost strip and the header is drawn below it. Bottom positions are
                    ' handled after the header.
                    If _pageNumberPosition = PageNumberPositionEnum.pnpTopLeft OrElse _pageNumberPosition = PageNumberPositionEnum.pnpTopCenter OrElse _pageNumberPosition = PageNumberPositionEnum.pnpTopRight Then
                        Select Case _pageNumberPosition

                            Case PageNumberPositionEnum.pnpTopLeft
                                ' Alignment is horizontal placement (Near is the leading edge,
                                ' left for left-to-right text). LineAlignment is vertical
                                ' placement, and Near pins the text to the top of the rectangle.
                                sfPageText.Alignment = Drawing.StringAlignment.Near
                                sfPageText.LineAlignment = Drawing.StringAlignment.Near

                            Case PageNumberPositionEnum.pnpTopCenter
                                sfPageText.Alignment = Drawing.StringAlignment.Center
                                sfPageText.LineAlignment = Drawing.StringAlignment.Near

                            Case PageNumberPositionEnum.pnpTopRight
                                sfPageText.Alignment = Drawing.StringAlignment.Far
                                sfPageText.LineAlignment = Drawing.StringAlignment.Near

                        End Select ' Select Case _pageNumberPosition

                        ' A new brush is created for each draw and freed by Using, so only colour
                        ' fields are kept on the control, not GDI objects.
                        Using textBrush As New System.Drawing.SolidBrush(_pageNumberColor)
                            ' The text comes from ResolvePageText with the current page number and
                            ' the page count. It is drawn into the whole remaining rectangle, and
                            ' the top line alignment keeps it at the upper edge.
                            e.Graphics.DrawString(ResolvePageText(_currentPageNumber, _pageCount), _pageNumberFont, textBrush, pageImageRectangle, sfPageText)
                        End Using
                        ' ****
                        ' Set new Height (lose page number height)
                        ' ****
                        pageImageRectangle.Y += _pageNumberHeight
                        ' Height drops by exactly the amount Y moved, so the bottom edge stays
                        ' fixed. The reserved strip is the stored _pageNumberHeight, not the
                        ' measured size of the drawn text. Example: margin bounds at Y=100 with
                        ' height 900 and a page number height of 20 give Y=120 and height 880.
                        pageImageRectangle.Height -= _pageNumberHeight
                    End If ' If _pageNumberPosition pnpTopCenter
                End If ' If _showPageNumbers

                ' ****
                ' Handle Header text and formatting and output
                ' ****
                If _headerText IsNot "" Then
                    ' ****
                    ' Set horizonal formatting
                    ' ****
                    Select Case _headerPosition

                        ' The header always uses Near line alignment, so it sits at the top of the
                        ' rectangle. Because the rectangle was already moved down past any top
                        ' page number, the header lands just below it.
                        Case PrintPreview.HeaderFooterPositionEnum.hfpLeft
                            sfPageText.Alignment = Drawing.StringAlignment.Near
                            sfPageText.LineAlignment = Drawing.StringAlignment.Near

                        Case PrintPreview.HeaderFooterPositionEnum.hfpCenter
                            sfPageText.Alignment = Drawing.StringAlignment.Center
                            sfPageText.LineAlignment = Drawing.StringAlignment.Near

                        Case PrintPreview.HeaderFooterPositionEnum.hfpRight
                            sfPageText.Alignment = Drawing.StringAlignment.Far
                            sfPageText.LineAlignment = Drawing.StringAlignment.Near

                    End Select ' Select Case _headerPosition

                    ' ****
                    ' Draw Text
                    ' ****
                    Using textBrush As New System.Drawing.SolidBrush(_headerColor)
                        ' The header font and colour are used here. The header text itself comes
                        ' from ResolveHeaderText, not directly from the _headerText field.
                        e.Graphics.DrawString(ResolveHeaderText(), _headerFont, textBrush, pageImageRectangle, sfPageText)
                    End Using
                    ' ****
                    ' Set new Height (lose header height)
                    ' ****
                    pageImageRectangle.Y += _headerHeight
                    ' Continuing the example, a header height of 30 moves Y from 120 to 150 and
                    ' cuts the height from 880 to 850.
                    pageImageRectangle.Height -= _headerHeight
                End If ' If _headerText

                ' ****
                ' Handle PageNumber Positioning
                ' ****
                If _showPageNumbers = True Then
                    ' The bottom page number is drawn before the footer, so it takes the lowest
                    ' strip and the footer is placed above it.
                    If _pageNumberPosition = PageNumberPositionEnum.pnpBottomLeft OrElse _pageNumberPosition = PageNumberPositionEnum.pnpBottomCenter OrElse _pageNumberPosition = PageNumberPositionEnum.pnpBottomRight Then
                        Select Case _pageNumberPosition

                            Case PageNumberPositionEnum.pnpBottomLeft
                                sfPageText.Alignment = Drawing.StringAlignment.Near
                                ' Far line alignment pushes the text down to the bottom edge of
                                ' the current rectangle.
                                sfPageText.LineAlignment = Drawing.StringAlignment.Far

                            Case PageNumberPositionEnum.pnpBottomCenter
                                sfPageText.Alignment = Drawing.StringAlignment.Center
                                sfPageText.LineAlignment = Drawing.StringAlignment.Far

                            Case PageNumberPositionEnum.pnpBottomRight
                                sfPageText.Alignment = Drawing.StringAlignment.Far
                                sfPageText.LineAlignment = Drawing.StringAlignment.Far

                        End Select ' Select Case _pageNumberPosition

                        Using textBrush As New System.Drawing.SolidBrush(_pageNumberColor)
                            ' Only the height is reduced after this draw, not Y. The strip being
                            ' given up is at the bottom, so the top edge must not move.
                            e.Graphics.DrawString(ResolvePageText(_currentPageNumber, _pageCount), _pageNumberFont, textBrush, pageImageRectangle, sfPageText)
                        End Using
                        ' ****
                        ' Set new Height (lose page number height)
                        ' ****
                        pageImageRectangle.Height -= _pageNumberHeight
                    End If ' If _pageNumberPosition pnpBottomCenter
                End If ' If _showPageNumbers

                ' ****
                ' Handle Footer text and formatting and output
                ' ****
                If _footerText IsNot "" Then
                    ' ****
                    ' Set horizonal formatting
                    ' ****
                    Select Case _footerPosition

                        Case PrintPreview.HeaderFooterPositionEnum.hfpLeft
                            sfPageText.Alignment = Drawing.StringAlignment.Near
                            ' The footer is drawn with Far line alignment into a rectangle whose
                            ' bottom already excludes the bottom page number strip, so it sits
                            ' directly above the page number.
                            sfPageText.LineAlignment = Drawing.StringAlignment.Far

                        Case PrintPreview.HeaderFooterPositionEnum.hfpCenter
                            sfPageText.Alignment = Drawing.StringAlignment.Center
                            sfPageText.LineAlignment = Drawing.StringAlignment.Far

                        Case PrintPreview.HeaderFooterPositionEnum.hfpRight
                            sfPageText.Alignment = Drawing.StringAlignment.Far
                            sfPageText.LineAlignment = Drawing.StringAlignment.Far

                    End Select ' Select Case _footerPosition

                    ' ****
                    ' Draw Text
                    ' ****
                    Using textBrush As New System.Drawing.SolidBrush(_footerColor)
                        ' Like the header, the footer string is resolved through
                        ' ResolveFooterText, and only its strip height is taken from the stored
                        ' _footerHeight.
                        e.Graphics.DrawString(ResolveFooterText(), _footerFont, textBrush, pageImageRectangle, sfPageText)
                    End Using
                    ' ****
                    ' Set new Height (lose footer height)
                    ' ****
                    pageImageRectangle.Height -= _footerHeight
                End If ' If _footerText

                ' ****
                ' Now reset our margin bounds
                ' ****
                pageImageRectangle.Y += 10
                ' Adding 10 to Y and taking 20 from the height leaves a 10-unit gap above and
                ' below the content. Full example with every piece shown at heights 20/30/20/30: Y
                ' 100→120→150, height 900→880→850→830→800, then Y=160 and height 780.
                pageImageRectangle.Height -= 20

                ' ****
                ' If our Image is smaller then our MarginBounds, set the bounds to
                ' ** the size of our Image. This is to prevent stretching the Image
                ' ****
                If pageImage.Height < pageImageRectangle.Height Then
                    ' Each dimension is only ever reduced, never enlarged. A smaller image is
                    ' drawn at its own size from the top-left of the area. A larger one is fitted
                    ' to the area's width and height, each clamped separately.
                    pageImageRectangle.Height = pageImage.Height
                End If
                If pageImage.Width < pageImageRectangle.Width Then
                    ' The width starts as the full margin width, because no header, footer or page
                    ' number piece changes X or Width.
                    pageImageRectangle.Width = pageImage.Width
                End If

                ' ****
                ' Output Image
                ' ****
                e.Graphics.DrawImage(pageImage, pageImageRectangle.X, pageImageRectangle.Y, pageImageRectangle.Width, pageImageRectangle.Height)

            Finally
                ' ****
                ' Cleanup
                ' ****
                If sfPageText IsNot Nothing Then
                    ' Dispose frees the GDI+ resources behind the format. Clearing the variable
                    ' afterwards only drops this method's reference to it.
                    sfPageText.Dispose()
                    sfPageText = Nothing
                End If
                If pageImage IsNot Nothing Then
                    ' This only clears the local parameter. The image object is neither disposed
                    ' nor changed, so whoever passed it in still owns it.
                    pageImage = Nothing
                End If
            End Try ' Try

        End Sub ' PrintImagePage

#End Region ' PrintImagePage

#Region " PrintPageContent "

        ' ****
        ' PrintPageContent - Print document content with Header and Footer
        ' ****
        Private Sub PrintPageContent(ByVal e As System.Drawing.Printing.PrintPageEventArgs)

            ' ****
            ' Need something to read the PageImage into, well size anyway
            ' ****
            Dim pageImageRectangle As Rectangle
            ' Same starting pattern as PrintImagePage. The rectangle here becomes the area handed
            ' to the rich-text printer instead of an image.
            pageImageRectangle = New Rectangle()
            ' ****
            ' Need something to control our formatting
            ' ****
            Dim sfPageText As System.Drawing.StringFormat
            ' Left as Nothing so the Finally block disposes the format only if it was actually
            ' created.
            sfPageText = Nothing
            ' ****
            ' Need another PrintPageEventArg to handle the Measure call
            ' ****
            Dim ep As System.Drawing.Printing.PrintPageEventArgs
            ' Held in a local so the Finally block can clear it. It stays Nothing if an exception
            ' occurs before it is built.
            ep = Nothing

            ' Receives the character position reached by PrintRichTextPage. Its value after that
            ' call is copied into _currentCharPosition for the next page.
            Dim nextCharPosition As Integer = 0

            ' Try/Finally without Catch: errors propagate to the print event's caller, but the
            ' format is still disposed.
            Try
                ' ****
                ' set page bounds return rectangle
                ' ****
                pageImageRectangle = New Rectangle(e.MarginBounds.Left, e.MarginBounds.Top, e.MarginBounds.Width, e.MarginBounds.Height)
                ' ****
                ' Set content formatting
                ' ****
                sfPageText = New System.Drawing.StringFormat(System.Drawing.StringFormat.GenericTypographic)
                ' Identical to the base format in PrintImagePage: single line, no wrap and
                ' ellipsis trimming. Only the alignment properties are changed per piece below.
                With sfPageText
                    .Alignment = Drawing.StringAlignment.Near
                    .LineAlignment = Drawing.StringAlignment.Center
                    .FormatFlags = Drawing.StringFormatFlags.NoWrap
                    .Trimming = Drawing.StringTrimming.EllipsisCharacter
                End With ' sfPageText
                ' ****
                ' Handle PageNumber Positioning
                ' ****
                If _showPageNumbers = True Then
                    ' Top page number first, so it takes the very top strip and the header is
                    ' placed under it.
                    If _pageNumberPosition = PageNumberPositionEnum.pnpTopLeft OrElse _pageNumberPosition = PageNumberPositionEnum.pnpTopCenter OrElse _pageNumberPosition = PageNumberPositionEnum.pnpTopRight Then
                        Select Case _pageNumberPosition

                            Case PageNumberPositionEnum.pnpTopLeft
                                sfPageText.Alignment = Drawing.StringAlignment.Near
                                sfPageText.LineAlignment = Drawing.StringAlignment.Near

                            Case PageNumberPositionEnum.pnpTopCenter
                                sfPageText.Alignment = Drawing.StringAlignment.Center
                                sfPageText.LineAlignment = Drawing.StringAlignment.Near

                            Case PageNumberPositionEnum.pnpTopRight
                                sfPageText.Alignment = Drawing.StringAlignment.Far
                                sfPageText.LineAlignment = Drawing.StringAlignment.Near
                        End Select ' Select Case _pageNumberPosition

                        Using textBrush As New System.Drawing.SolidBrush(_pageNumberColor)
                            ' Drawn against the real page graphics in e, not the substitute
                            ' arguments built later for the content.
                            e.Graphics.DrawString(ResolvePageText(_currentPageNumber, _pageCount), _pageNumberFont, textBrush, pageImageRectangle, sfPageText)
                        End Using
                        ' ****
                        ' Set new Height (lose page number height)
                        ' ****
                        pageImageRectangle.Y += _pageNumberHeight
                        ' Y and Height move together, so the bottom of the working area does not
                        ' change.
                        pageImageRectangle.Height -= _pageNumberHeight
                    End If ' If _pageNumberPosition pnpTopCenter
                End If ' if _showPageNumbers

                ' ****
                ' Handle Header text and formatting and output
                ' ****
                If _headerText IsNot "" Then
                    ' ****
                    ' Set horizonal formatting
                    ' ****
                    Select Case _headerPosition

                        ' The header uses top line alignment, so it sits right below any top page
                        ' number strip already removed from the rectangle.
                        Case PrintPreview.HeaderFooterPositionEnum.hfpLeft
                            sfPageText.Alignment = Drawing.StringAlignment.Near
                            sfPageText.LineAlignment = Drawing.StringAlignment.Near

                        Case PrintPreview.HeaderFooterPositionEnum.hfpCenter
                            sfPageText.Alignment = Drawing.StringAlignment.Center
                            sfPageText.LineAlignment = Drawing.StringAlignment.Near

                        Case PrintPreview.HeaderFooterPositionEnum.hfpRight
                            sfPageText.Alignment = Drawing.StringAlignment.Far
                            sfPageText.LineAlignment = Drawing.StringAlignment.Near

                    End Select ' Select Case _headerPosition

                    Using textBrush As New System.Drawing.SolidBrush(_headerColor)
                        e.Graphics.DrawString(ResolveHeaderText(), _headerFont, textBrush, pageImageRectangle, sfPageText)
                    End Using
                    ' ****
                    ' Set new Height (lose header height)
                    ' ****
                    pageImageRectangle.Y += _headerHeight
                    ' After this step the rectangle's top edge is below both the top page number
                    ' and the header.
                    pageImageRectangle.Height -= _headerHeight
                End If ' If _headerText

                ' The bottom page number is drawn before the footer, so it owns the lowest strip
                ' and the footer is placed just above it.
                If _showPageNumbers = True Then
                    If _pageNumberPosition = PageNumberPositionEnum.pnpBottomLeft OrElse _pageNumberPosition = PageNumberPositionEnum.pnpBottomCenter OrElse _pageNumberPosition = PageNumberPositionEnum.pnpBottomRight Then
                        Select Case _pageNumberPosition

                            Case PageNumberPositionEnum.pnpBottomLeft
                                sfPageText.Alignment = Drawing.StringAlignment.Near
                                sfPageText.LineAlignment = Drawing.StringAlignment.Far

                            Case PageNumberPositionEnum.pnpBottomCenter
                                sfPageText.Alignment = Drawing.StringAlignment.Center
                                sfPageText.LineAlignment = Drawing.StringAlignment.Far

                            Case PageNumberPositionEnum.pnpBottomRight
                                sfPageText.Alignment = Drawing.StringAlignment.Far
                                sfPageText.LineAlignment = Drawing.StringAlignment.Far

                        End Select ' Select Case _pageNumberPosition

                        Using textBrush As New System.Drawing.SolidBrush(_pageNumberColor)
                            ' Only the height shrinks afterwards, because this strip is at the
                            ' bottom edge.
                            e.Graphics.DrawString(ResolvePageText(_currentPageNumber, _pageCount), _pageNumberFont, textBrush, pageImageRectangle, sfPageText)
                        End Using
                        ' ****
                        ' Set new Height (lose page number height)
                        ' ****
                        pageImageRectangle.Height -= _pageNumberHeight
                    End If ' If _pageNumberPosition pnpBottomCenter
                End If ' If _showPageNumbers

                ' ****
                ' Handle Footer text and formatting and output
                ' ****
                If _footerText IsNot "" Then
                    ' ****
                    ' Set horizonal formatting
                    ' ****
                    Select Case _footerPosition

                        Case PrintPreview.HeaderFooterPositionEnum.hfpLeft
                            sfPageText.Alignment = Drawing.StringAlignment.Near
                            ' Far line alignment places the footer at the current bottom edge,
                            ' which is above the bottom page number when one was drawn.
                            sfPageText.LineAlignment = Drawing.StringAlignment.Far

                        Case PrintPreview.HeaderFooterPositionEnum.hfpCenter
                            sfPageText.Alignment = Drawing.StringAlignment.Center
                            sfPageText.LineAlignment = Drawing.StringAlignment.Far

                        Case PrintPreview.HeaderFooterPositionEnum.hfpRight
                            sfPageText.Alignment = Drawing.StringAlignment.Far
                            sfPageText.LineAlignment = Drawing.StringAlignment.Far

                    End Select ' Select Case _footerPosition

                    Using textBrush As New System.Drawing.SolidBrush(_footerColor)
                        ' The footer text comes from ResolveFooterText. Its height is then removed
                        ' from the bottom of the working area.
                        e.Graphics.DrawString(ResolveFooterText(), _footerFont, textBrush, pageImageRectangle, sfPageText)
                    End Using
                    ' ****
                    ' Set new Height (lose footer height)
                    ' ****
                    pageImageRectangle.Height -= _footerHeight
                End If ' If _footerText

                ' ****
                ' Now reset our margin bounds
                ' ****
                pageImageRectangle.Y += 10
                ' Leaves a 10-unit gap above and below the content area, the same as in
                ' PrintImagePage, so both page kinds keep matching margins.
                pageImageRectangle.Height -= 20

                ' ****
                ' Print the document content using the new calculated area
                ' ****
                ep = New System.Drawing.Printing.PrintPageEventArgs(e.Graphics, pageImageRectangle, Me.Document.DefaultPageSettings.Bounds, Me.Document.DefaultPageSettings)

                ' The new event arguments carry the shrunken rectangle as their MarginBounds and
                ' the document's default page bounds and settings. This confines PrintRichTextPage
                ' to the space left after the header, footer and page numbers. The True argument
                ' and nextCharPosition are passed straight through.
                PrintRichTextPage(ep, True, nextCharPosition)

                ' Stores where this page's content ended, so the next page's call can start from
                ' that character position.
                _currentCharPosition = nextCharPosition
            Finally
                ' ****
                ' Cleanup
                ' ****
                If ep IsNot Nothing Then
                    ' This only drops the local reference to the substitute event arguments.
                    ep = Nothing
                End If
                If sfPageText IsNot Nothing Then
                    ' Disposed here, after all DrawString calls that used it have completed.
                    sfPageText.Dispose()
                    sfPageText = Nothing
                End If
            End Try

        End Sub ' PrintPageContent

#End Region ' PrintPageContent

#Region " ResetPageState "

        ' ****
        ' ResetPageState - Reset variables needed for printing
        ' ****
        Private Sub ResetPageState()

            ' Returns the paging state to the start before a new print or preview run. Otherwise a
            ' second run would continue from the character, column, row and tree level where the
            ' previous run stopped.
            _currentCharPosition = 0
            _currentColumn = 0
            _currentRow = 0
            _treeShiftLevel = 0
            ' Page numbers start at 1, not 0, so the first page shows 1 when its page text is
            ' resolved.
            _currentPageNumber = 1

        End Sub ' ResetPageState

#End Region ' ResetPageState

#Region " ApplyAlignment "

        ' ****
        ' ApplyAlignment - Set the string formatting for a cell alignment
        ' ****
        Private Sub ApplyAlignment(ByVal alignment As PrintPreview.CellAlignment, ByRef sfText As System.Drawing.StringFormat)

            ' Values not listed leave sfText as it was. None and MiddleLeft give the same
            ' result.
            Select Case alignment

                ' StringFormat is a reference type, so these property changes reach the caller's
                ' object whether it is passed ByRef or ByVal. No branch assigns a new object to
                ' sfText.
                Case PrintPreview.CellAlignment.None
                    sfText.Alignment = Drawing.StringAlignment.Near
                    sfText.LineAlignment = Drawing.StringAlignment.Center

                ' Top values set LineAlignment to Near, Middle values to Center and Bottom values
                ' to Far. Left, Center and Right map to Near, Center and Far for Alignment.
                Case PrintPreview.CellAlignment.TopLeft
                    sfText.Alignment = Drawing.StringAlignment.Near
                    sfText.LineAlignment = Drawing.StringAlignment.Near

                Case PrintPreview.CellAlignment.TopCenter
                    sfText.Alignment = Drawing.StringAlignment.Center
                    sfText.LineAlignment = Drawing.StringAlignment.Near

                Case PrintPreview.CellAlignment.TopRight
                    sfText.Alignment = Drawing.StringAlignment.Far
                    sfText.LineAlignment = Drawing.StringAlignment.Near

                Case PrintPreview.CellAlignment.MiddleLeft
                    sfText.Alignment = Drawing.StringAlignment.Near
                    sfText.LineAlignment = Drawing.StringAlignment.Center

                ' This is the only case that centres text both ways.
                Case PrintPreview.CellAlignment.MiddleCenter
                    sfText.Alignment = Drawing.StringAlignment.Center
                    sfText.LineAlignment = Drawing.StringAlignment.Center

                Case PrintPreview.CellAlignment.MiddleRight
                    sfText.Alignment = Drawing.StringAlignment.Far
                    sfText.LineAlignment = Drawing.StringAlignment.Center

                ' Far line alignment pins the text to the bottom of the cell rectangle.
                Case PrintPreview.CellAlignment.BottomLeft
                    sfText.Alignment = Drawing.StringAlignment.Near
                    sfText.LineAlignment = Drawing.StringAlignment.Far

                Case PrintPreview.CellAlignment.BottomCenter
                    sfText.Alignment = Drawing.StringAlignment.Center
                    sfText.LineAlignment = Drawing.StringAlignment.Far

                Case PrintPreview.CellAlignment.BottomRight
                    sfText.Alignment = Drawing.StringAlignment.Far
                    sfText.LineAlignment = Drawing.StringAlignment.Far

            End Select ' Select Case alignment

        End Sub ' ApplyAlignment

#End Region ' ApplyAlignment

#End Region ' Print Methods

#Region " Methods "

        ' ****
        ' UpdatePageLabel - Update the page numbers on the label
        ' ****
        Private Sub UpdatePageLabel()

            ' The label's original text is used as a template containing %S and %M. It is saved
            ' once in Tag so the placeholders are not lost when Text is overwritten with real
            ' numbers.
            Dim sSource As String = PageLabel.Text

            ' On the first call Tag is empty, so the current Text becomes the template. Later
            ' calls always rebuild from that saved template.
            If PageLabel.Tag Is Nothing Then
                sSource = PageLabel.Text
                PageLabel.Tag = sSource
            Else
                ' Example: with template "Page %S of %M", a first call at StartPage 0 with
                ' MaximumPage 5 shows "Page 1 of 5". A later call at StartPage 2 rebuilds from the
                ' template and shows "Page 3 of 5".
                sSource = PageLabel.Tag.ToString
            End If

            ' StartPage is zero-based, so 1 is added to show the first visible page as a human
            ' page number.
            sSource = sSource.Replace("%S", (PreviewControl.StartPage + 1).ToString())

            ' %M is taken from the MaximumPage of the preview document's printer settings, not
            ' from the control's own page count.
            sSource = sSource.Replace("%M", (PreviewControl.Document.PrinterSettings.MaximumPage).ToString())

            ' Only Text is updated, and Tag keeps the untouched template for the next call.
            PageLabel.Text = sSource

        End Sub 'UpdatePageLabel

#End Region ' Methods

    End Class ' PrintPreview

End Namespace ' Brarevia.NetPrint
