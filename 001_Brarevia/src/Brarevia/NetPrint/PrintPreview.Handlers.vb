' Wires the print preview control's toolbar, zoom list, keyboard and document print events to the
' shared paging state of the partial PrintPreview class. Page buttons move
' PreviewControl.StartPage and refresh the page label, layout items set the grid of Rows and
' Columns, and zoom buttons and keys step through ZoomComboBox, whose selection handler applies
' the zoom. Printing and page setup recompute the page count with ResetPageState and ComputePages
' before anything is printed or redrawn. The document events share _printDialogOpen,
' _printFinished and _currentPageNumber: BeginPrint and PrintPage cancel while that flag is set,
' PrintPage advances the counter, and EndPrint marks completion.
Option Explicit On 
Option Infer Off
Imports Microsoft.VisualBasic
Imports System
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Drawing
Imports AppDialogs

Namespace Brarevia.NetPrint
Partial Public Class PrintPreview
    Inherits System.Windows.Forms.UserControl

#Region " Private variables "

#End Region

#Region " Printer Settings integrity methods "

    ''' <summary>
    ''' Compares a snapshot from CaptureSettings with the current settings as strings and returns
    ''' True at the first differing entry. Before must hold every key CaptureSettings adds; a
    ''' missing key yields Nothing and its ToString call fails.
    ''' </summary>
    Private Function PrinterSettingsChanged(ByVal Before As Hashtable, ByVal After As PrinterSettings) As Boolean
        If Before(ResourceStrings.GetString(2850)).ToString <> After.PrinterName Then
            Return True
        End If
        If Before(ResourceStrings.GetString(2873)).ToString <> After.DefaultPageSettings.Bounds.ToString Then
            Return True
        End If
        If Before(ResourceStrings.GetString(2926)).ToString <> After.DefaultPageSettings.Color.ToString Then
            Return True
        End If
        If Before(ResourceStrings.GetString(2977)).ToString <> After.DefaultPageSettings.HardMarginX.ToString Then
            Return True
        End If
        If Before(ResourceStrings.GetString(3040)).ToString <> After.DefaultPageSettings.HardMarginY.ToString Then
            Return True
        End If
        If Before(ResourceStrings.GetString(3103)).ToString <> After.DefaultPageSettings.Landscape.ToString Then
            Return True
        End If
        If Before(ResourceStrings.GetString(3162)).ToString <> After.DefaultPageSettings.Margins.ToString Then
            Return True
        End If
        If Before(ResourceStrings.GetString(3217)).ToString <> After.DefaultPageSettings.PaperSize.ToString Then
            Return True
        End If
        If Before(ResourceStrings.GetString(3276)).ToString <> After.DefaultPageSettings.PaperSource.ToString Then
            Return True
        End If
        If Before(ResourceStrings.GetString(3339)).ToString <> After.DefaultPageSettings.PrintableArea.ToString Then
            Return True
        End If
        If Before(ResourceStrings.GetString(3406)).ToString <> After.DefaultPageSettings.PrinterResolution.ToString Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Captures the printer name and each default page setting as its ToString text, so structures
    ''' like Bounds or Margins compare by value later. Hashtable.Add throws if two resource keys
    ''' resolve to the same string, so the keys must be distinct.
    ''' </summary>
    Private Function CaptureSettings(ByVal PrinterSettingsDefault As PrinterSettings) As Hashtable
        Dim htPrinterSetting As Hashtable
        htPrinterSetting = New Hashtable
        htPrinterSetting.Add(ResourceStrings.GetString(2850), PrinterSettingsDefault.PrinterName)
        htPrinterSetting.Add(ResourceStrings.GetString(2873), PrinterSettingsDefault.DefaultPageSettings.Bounds.ToString)
        htPrinterSetting.Add(ResourceStrings.GetString(2926), PrinterSettingsDefault.DefaultPageSettings.Color.ToString)
        htPrinterSetting.Add(ResourceStrings.GetString(2977), PrinterSettingsDefault.DefaultPageSettings.HardMarginX.ToString)
        htPrinterSetting.Add(ResourceStrings.GetString(3040), PrinterSettingsDefault.DefaultPageSettings.HardMarginY.ToString)
        htPrinterSetting.Add(ResourceStrings.GetString(3103), PrinterSettingsDefault.DefaultPageSettings.Landscape.ToString)
        htPrinterSetting.Add(ResourceStrings.GetString(3162), PrinterSettingsDefault.DefaultPageSettings.Margins.ToString)
        htPrinterSetting.Add(ResourceStrings.GetString(3217), PrinterSettingsDefault.DefaultPageSettings.PaperSize.ToString)
        htPrinterSetting.Add(ResourceStrings.GetString(3276), PrinterSettingsDefault.DefaultPageSettings.PaperSource.ToString)
        htPrinterSetting.Add(ResourceStrings.GetString(3339), PrinterSettingsDefault.DefaultPageSettings.PrintableArea.ToString)
        htPrinterSetting.Add(ResourceStrings.GetString(3406), PrinterSettingsDefault.DefaultPageSettings.PrinterResolution.ToString)
        Return htPrinterSetting
    End Function

#End Region

    ''' <summary>
    ''' StartPage is zero-based, so 0 shows page one; the label is refreshed even when the page did
    ''' not change.
    ''' </summary>
    Private Sub GoToFirstPage(sender As Object, e As EventArgs) Handles FirstPageButton.Click
        If (PreviewControl.StartPage > 0) Then
            PreviewControl.StartPage = 0
        End If
        UpdatePageLabel()
        PreviewControl.Focus()
    End Sub

    ' One page by n pages view
    Private Sub SetLayoutTwoByTwo(sender As Object, e As EventArgs) Handles FourPagesMenuItem.Click
        PreviewControl.Rows = 2
        PreviewControl.Columns = 2
        PreviewControl.Focus()
    End Sub

    Private Sub GoToLastPage(sender As Object, e As EventArgs) Handles LastPageButton.Click
        ' MaximumPage is one-based while StartPage is zero-based: with MaximumPage 10 the last
        ' page is StartPage 9.
        If (PreviewControl.StartPage < (PreviewControl.Document.PrinterSettings.MaximumPage - 1)) Then
            PreviewControl.StartPage = (PreviewControl.Document.PrinterSettings.MaximumPage - 1)
        End If
        UpdatePageLabel()
        PreviewControl.Focus()
    End Sub

    Private Sub GoToNextPage(sender As Object, e As EventArgs) Handles NextPageButton.Click
        ' Stops at the same zero-based last page as GoToLastPage, so Next on page 10 of 10 leaves
        ' StartPage at 9.
        If (PreviewControl.StartPage < (PreviewControl.Document.PrinterSettings.MaximumPage - 1)) Then
            PreviewControl.StartPage += 1
        End If
        UpdatePageLabel()
        PreviewControl.Focus()
    End Sub


    ' One page view
    Private Sub SetLayoutOneByOne(sender As Object, e As EventArgs) Handles OnePageButton.Click
        PreviewControl.Rows = 1
        PreviewControl.Columns = 1
        PreviewControl.Focus()
    End Sub

    Private Sub ShowPageSetup(sender As Object, e As EventArgs) Handles PageSetupButton.Click
        ' Only an OK result recomputes pages; Cancel leaves the preview as it was.
        Dim ret As DialogResult = PageSetup.ShowDialog
        If (ret = DialogResult.OK) Then

            ResetPageState()
            ComputePages()

            ' A layout that yields no pages throws before the preview is invalidated, so the old
            ' preview stays on screen.
            If (_pageCount = 0) Then
                Throw New Exception(ResourceStrings.GetString(2650))
            End If

            ' Page state is reset again after counting, before the preview is invalidated and
            ' redrawn.
            ResetPageState()
            PreviewControl.InvalidatePreview()
            UpdatePageLabel()
        End If
    End Sub

    Private Sub GoToPreviousPage(sender As Object, e As EventArgs) Handles PreviousPageButton.Click
        If (PreviewControl.StartPage > 0) Then
            PreviewControl.StartPage -= 1
        End If
        UpdatePageLabel()
        PreviewControl.Focus()
    End Sub

    Private Sub ShowPrintDialog(sender As Object, e As EventArgs) Handles PrintButton.Click
        Dim psDefaultBeforeSetup As Hashtable = Nothing
        Dim iFromPageBeforePrinting As Integer
        Dim iToPageBeforePrinting As Integer

        Try
            ' The snapshot is taken before the dialog opens, so PrinterSettingsChanged can tell
            ' afterwards whether the user picked another printer or page setup.
            psDefaultBeforeSetup = CaptureSettings(PrintOptionsDialog.PrinterSettings)

            ' Only "all pages" or a page range can be chosen; current page and selection are
            ' switched off.
            PrintOptionsDialog.AllowCurrentPage = False
            PrintOptionsDialog.AllowSomePages = True
            PrintOptionsDialog.AllowSelection = False

            If (PrintOptionsDialog.ShowDialog = Windows.Forms.DialogResult.OK) Then

                ' The range from the dialog is saved before the pages are recomputed, so it can be
                ' restored afterwards for a "some pages" print.
                iFromPageBeforePrinting = Me.Document.PrinterSettings.FromPage
                iToPageBeforePrinting = Me.Document.PrinterSettings.ToPage

                ResetPageState()
                ComputePages()

                If (_pageCount = 0) Then
                    Throw New Exception(ResourceStrings.GetString(2650))
                End If

                ' For AllPages the range becomes 1 to the fresh page count, e.g. 1 to 7; otherwise
                ' the user's range is restored.
                If (Me.Document.PrinterSettings.PrintRange = PrintRange.AllPages) Then
                    Me.Document.PrinterSettings.FromPage = 1
                    Me.Document.PrinterSettings.ToPage = _pageCount
                Else
                    Me.Document.PrinterSettings.FromPage = iFromPageBeforePrinting
                    Me.Document.PrinterSettings.ToPage = iToPageBeforePrinting
                End If

                ResetPageState()

                'Documento pronto per la stampa
                PrintPages(Me.Document.PrinterSettings.FromPage - 1)
                ' _currentPageNumber is one-based and starts at FromPage; HandlePrintPage advances
                ' it until it reaches ToPage.
                _currentPageNumber = Me.Document.PrinterSettings.FromPage

                ' StandardPrintController sends the job to the printer instead of the preview; the
                ' previous controller is put back so the preview keeps rendering afterwards.
                Dim previewController As PrintController = Me.Document.PrintController
                Me.Document.PrintController = New StandardPrintController()
                Me.Document.Print()
                Me.Document.PrintController = previewController

                ' The preview is rebuilt only when the printer or page settings differ from the
                ' snapshot.
                If (PrinterSettingsChanged(psDefaultBeforeSetup, PrintOptionsDialog.PrinterSettings)) Then
                    ResetPageState()
                    PreviewControl.InvalidatePreview()
                    UpdatePageLabel()
                End If

            End If
        Finally
            ' Runs even when page counting throws, so the snapshot is cleared on every path.
            If psDefaultBeforeSetup IsNot Nothing Then
                psDefaultBeforeSetup.Clear()
                psDefaultBeforeSetup = Nothing
            End If
        End Try
    End Sub

    ' One page by n pages view
    Private Sub SetLayoutTwoByThree(sender As Object, e As EventArgs) Handles SixPagesMenuItem.Click
        PreviewControl.Rows = 2
        PreviewControl.Columns = 3
        PreviewControl.Focus()
    End Sub

    ' One page by n pages view
    Private Sub SetLayoutOneByThree(sender As Object, e As EventArgs) Handles ThreePagesMenuItem.Click
        PreviewControl.Rows = 1
        PreviewControl.Columns = 3
        PreviewControl.Focus()
    End Sub

    ' One page by n pages view
    Private Sub SetLayoutOneByTwo(sender As Object, e As EventArgs) Handles TwoPagesMenuItem.Click
        PreviewControl.Rows = 1
        PreviewControl.Columns = 2
        PreviewControl.Focus()
    End Sub

    Private Sub ZoomIn(sender As Object, e As EventArgs) Handles ZoomInButton.Click
        ' Zoom entries are ordered from auto through 10% up to 500%, so the next index is the next
        ' larger zoom; it is clamped at the last entry, and an unchanged index raises no
        ' SelectedIndexChanged.
        Dim iSelectedIndex As Integer = ZoomComboBox.SelectedIndex + 1
        If (iSelectedIndex > ZoomComboBox.Items.Count - 1) Then
            iSelectedIndex = ZoomComboBox.Items.Count - 1
        End If
        ZoomComboBox.SelectedIndex = iSelectedIndex
        PreviewControl.Focus()
    End Sub

    Private Sub ZoomOut(sender As Object, e As EventArgs) Handles ZoomOutButton.Click
        ' Clamped at index 0, the automatic zoom entry.
        Dim iSelectedIndex As Integer = ZoomComboBox.SelectedIndex - 1
        If (iSelectedIndex < 0) Then
            iSelectedIndex = 0
        End If
        ZoomComboBox.SelectedIndex = iSelectedIndex
        PreviewControl.Focus()
    End Sub

#Region " Zoom level "

    Private Sub ApplyZoomSelection(sender As Object, e As EventArgs) Handles ZoomComboBox.SelectedIndexChanged
        ' The cases match HandleLoad's item order by resource index: index 0 turns on AutoZoom and
        ' indexes 1 to 8 set fixed scales from 0.1 to 5.
        Select Case ZoomComboBox.Text
            Case ResourceStrings.GetString(3481)
                PreviewControl.AutoZoom = True
            Case ResourceStrings.GetString(3490)
                PreviewControl.Zoom = 0.1
            Case ResourceStrings.GetString(3497)
                PreviewControl.Zoom = 0.25
            Case ResourceStrings.GetString(3504)
                PreviewControl.Zoom = 0.5
            Case ResourceStrings.GetString(3511)
                PreviewControl.Zoom = 0.75
            Case ResourceStrings.GetString(3518)
                PreviewControl.Zoom = 1
            Case ResourceStrings.GetString(3527)
                PreviewControl.Zoom = 1.5
            Case ResourceStrings.GetString(3536)
                PreviewControl.Zoom = 2
            Case ResourceStrings.GetString(3545)
                PreviewControl.Zoom = 5
        End Select
        PreviewControl.Focus()
    End Sub

#End Region

    <Description("With this method you can localize preview dialog for anly language. Because this is a shared method localized strings must be sets before control will be loaded otherwise you must call Refresh method after a call to Localize method for localized strings will take effects")>
    Public Shared Sub Localize(ByVal iObject As PreviewTextEnum, ByVal sText As String)
        ' _localizedTexts is shared, so the text applies to every PrintPreview instance, keyed by
        ' the enum value.
        _localizedTexts(iObject) = sText
    End Sub

#Region " Print Page Event and Begin End Print "

    Private Sub HandleEndPrint(sender As Object, e As Printing.PrintEventArgs) Handles Document.EndPrint
        ' The flag is set even when the dialog is open, but the public EndPrint event is raised
        ' only for jobs that were not cancelled.
        _printFinished = True
        If (Not _printDialogOpen) Then
            RaiseEvent EndPrint(e)
        End If
    End Sub

    ''' <summary>
    ''' _printFinished is false while a print runs and set again in HandleEndPrint. When
    ''' _printDialogOpen is set, the whole job is cancelled here.
    ''' </summary>
    Private Sub HandleBeginPrint(sender As Object, e As Printing.PrintEventArgs) Handles Document.BeginPrint
        ' Outside the cancel case, the preview jumps back to the first page and the label is
        ' refreshed before subscribers get BeginPrint.
        _beginPrintRaised = True
        _printFinished = False
        If (_printDialogOpen) Then
            e.Cancel = True
        Else
            If (PreviewControl.StartPage > 0) Then
                PreviewControl.StartPage = 0
            End If
            UpdatePageLabel()
            RaiseEvent BeginPrint(e)
        End If
    End Sub

    Private Sub HandlePrintPage(sender As Object, e As Printing.PrintPageEventArgs) Handles Document.PrintPage
        Dim tpages As Integer = 0

        'Cancellazione della stampa
        If (_printDialogOpen) Then
            ' Exits before RaiseEvent PrintPage, so subscribers see no page event for a cancelled
            ' job.
            e.Cancel = True
            Exit Sub
        End If

        ' A ToPage of 0 means no range was set, so the last page is the computed page count.
        If (Me.Document.PrinterSettings.ToPage = 0) Then
            tpages = _pageCount
        Else
            tpages = Me.Document.PrinterSettings.ToPage
        End If

        ' Each branch draws one page and then sets HasMorePages from _currentPageNumber and
        ' tpages: for the range 2 to 4, pages 2, 3 and 4 print and the job stops when the counter
        ' reaches 4.
        Select Case GetControlType()

            Case ControlTypeEnum.ctImage

                ' Objects casting
                Dim imgControl As Image = CType(_contentControl, Image)

                ' very important : select image frame coherent and retrieved from the image between the pages (image document)
                Dim numberOfFrames As Integer = imgControl.SelectActiveFrame(New FrameDimension(imgControl.FrameDimensionsList(0)), _currentPageNumber - 1)

                ' The thumbnail is requested at the full image size, giving a standalone bitmap of
                ' the selected frame, which the Using block disposes after printing.
                Using thumb As Image = imgControl.GetThumbnailImage(imgControl.Width, imgControl.Height, Nothing, Nothing)

                    PrintImagePage(thumb, e)

                End Using

                ' Each printed page advances to the next image frame, since the frame index comes
                ' from _currentPageNumber - 1, e.g. page 3 prints frame 2.
                If (_currentPageNumber < tpages) Then
                    _currentPageNumber += 1
                    e.HasMorePages = True
                Else
                    e.HasMorePages = False
                End If

            Case ControlTypeEnum.ctForm

                ' Objects casting
                Dim imgControl As Image = CType(_contentControl, Image)

                ' The same image is printed on every page of the range; no frame or offset changes
                ' between pages.
                PrintImagePage(imgControl, e)

                If (_currentPageNumber < tpages) Then
                    _currentPageNumber += 1
                    e.HasMorePages = True
                Else
                    e.HasMorePages = False
                End If

            Case ControlTypeEnum.ctRichTextBox
                PrintPageContent(e)

                'gestione numero pagine di stampa per file di testo
                e.HasMorePages = _currentCharPosition < _characterCount

                ' Text pages need both remaining characters and a page number below tpages to
                ' continue; either one running out ends the job.
                If e.HasMorePages Then
                    If (_currentPageNumber < tpages) Then
                        _currentPageNumber += 1
                        e.HasMorePages = True
                    Else
                        e.HasMorePages = False
                    End If
                End If

            Case Else
                ' Other content types render through RenderPage and use the same page-range rule
                ' as images.
                RenderPage(e)
                If (_currentPageNumber < tpages) Then
                    _currentPageNumber += 1
                    e.HasMorePages = True
                Else
                    e.HasMorePages = False
                End If

        End Select

        ' Raised after the built-in drawing, so subscribers can draw on top of the rendered page.
        RaiseEvent PrintPage(e)

    End Sub

#End Region

#Region " Preview Key Event "

    ' Used for detect key pressed for zoom in/out instead multistep system 
    Private Sub HandlePreviewKeyUp(sender As Object, e As KeyEventArgs) Handles PreviewControl.KeyUp
        ' Only plain numeric keypad plus and minus with no Alt, Ctrl or Shift step the zoom,
        ' reusing the button handlers.
        If e.Alt <> True Then
            If e.Control <> True Then
                If e.Shift <> True Then
                    If e.KeyCode = Keys.Add Then
                        ZoomIn(ZoomInButton, System.EventArgs.Empty)
                    ElseIf (e.KeyCode = Keys.Subtract) Then
                        ZoomOut(ZoomOutButton, System.EventArgs.Empty)
                    End If
                End If
            End If
        End If
        ' The label is refreshed on every key release, which also covers keys the preview control
        ' uses for scrolling between pages.
        UpdatePageLabel()
    End Sub

    Private Sub HandleDisposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ' Runs when the control is disposed, so ReleaseResources is called once the control's
        ' lifetime ends.
        ReleaseResources()
    End Sub

    Private Sub HandleKeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
    End Sub

#End Region

    Private Sub HandleLoad(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Items are added in the same order as ApplyZoomSelection's cases; ZoomIn and ZoomOut rely
        ' on this order to move between zoom levels.
        ZoomComboBox.Items.Add(ResourceStrings.GetString(3481))
        ZoomComboBox.Items.Add(ResourceStrings.GetString(3490))
        ZoomComboBox.Items.Add(ResourceStrings.GetString(3497))
        ZoomComboBox.Items.Add(ResourceStrings.GetString(3504))
        ZoomComboBox.Items.Add(ResourceStrings.GetString(3511))
        ZoomComboBox.Items.Add(ResourceStrings.GetString(3518))
        ZoomComboBox.Items.Add(ResourceStrings.GetString(3527))
        ZoomComboBox.Items.Add(ResourceStrings.GetString(3536))
        ZoomComboBox.Items.Add(ResourceStrings.GetString(3545))
        ' Changing from no selection to index 0 raises SelectedIndexChanged, so the preview starts
        ' in automatic zoom.
        ZoomComboBox.SelectedIndex = 0
        LocalizeToolStrip()
    End Sub

End Class
End Namespace
