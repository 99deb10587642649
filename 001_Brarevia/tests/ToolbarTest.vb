''' <summary>
''' Drives the preview toolbar by item name through Host.Tool and checks the effect on
''' PreviewControl and on the toolbar itself: zoom steps and their limits, page layouts, page
''' navigation with its label, page setup, localized texts and layout on resize. Keys are sent by
''' invoking the protected Control.OnKeyUp through reflection. Each test checks its effects in
''' sequence, so later clicks start from the state that earlier ones left.
''' </summary>
Public Class ToolbarTest

    <Fact>
    Public Sub ZoomButtonsAndKeysStepThroughTheZoomListAndStopAtItsEnds()
        Host.Run(
            Sub()
                Using host As Host = Host.OfList(150)
                    Dim zoom As ToolStripComboBox = CType(host.Tool("cbbZoom"), ToolStripComboBox)
                    ' The zoom list holds 9 entries, and index 0 is selected at the start.
                    Assert.Equal(9, zoom.Items.Count)
                    Assert.Equal(0, zoom.SelectedIndex)
                    ' One click sets the combo text to "3490" and a zoom of 0.1; ten more clicks
                    ' must stop at the last entry, index 8, with zoom 5.0, rather than run past
                    ' it.
                    host.Tool("btnZoomOut").PerformClick()
                    Assert.Equal("3490", zoom.Text)
                    Assert.Equal(0.1, host.PreviewControl.Zoom, 3)
                    For i As Integer = 1 To 10
                        host.Tool("btnZoomOut").PerformClick()
                    Next
                    Assert.Equal(8, zoom.SelectedIndex)
                    Assert.Equal(5.0, host.PreviewControl.Zoom, 3)
                    ' Subtract alone sets a zoom of 2.0, Control+Subtract selects entry 7, and Add
                    ' moves back to entry 8.
                    KeyUp(host.PreviewControl, Keys.Subtract)
                    Assert.Equal(2.0, host.PreviewControl.Zoom, 3)
                    KeyUp(host.PreviewControl, Keys.Subtract Or Keys.Control)
                    Assert.Equal(7, zoom.SelectedIndex)
                    KeyUp(host.PreviewControl, Keys.Add)
                    Assert.Equal(8, zoom.SelectedIndex)
                    ' Ten clicks on btnHeader must stop at entry 0, which turns AutoZoom on.
                    For i As Integer = 1 To 10
                        host.Tool("btnHeader").PerformClick()
                    Next
                    Assert.Equal(0, zoom.SelectedIndex)
                    Assert.True(host.PreviewControl.AutoZoom)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub PageButtonsShowOneOrSeveralPages()
        Host.Run(
            Sub()
                Using host As Host = Host.OfList(150)
                    ' Each tuple holds an item name and the rows and columns expected after
                    ' clicking it; btnPrevPage brings the layout back to a single page.
                    For Each view In {("tsmi2Up", 1, 2), ("tsmVerticalScroll", 1, 3), ("tsmContinuous", 2, 2), ("tsmFacing", 2, 3), ("btnPrevPage", 1, 1)}
                        host.Tool(view.Item1).PerformClick()
                        Assert.Equal((view.Item2, view.Item3), (host.PreviewControl.Rows, host.PreviewControl.Columns))
                    Next
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub NavigationButtonsMoveThroughThePagesAndTheLabelFollows()
        Host.Run(
            Sub()
                Using host As Host = Host.OfList(400)
                    Dim preview As PrintPreviewControl = host.PreviewControl
                    ' StartPage is zero-based, so last is the index of the final page, while the
                    ' label shows one-based numbers such as "Page 2 of 10".
                    Dim last As Integer = host.Preview.PrinterSettings.MaximumPage - 1
                    Dim label As ToolStripItem = host.Tool("ToolStripLabel2")
                    Dim start As Integer = preview.StartPage
                    ' btnCheckPaging moves on by one page and btnExit jumps to the last page. At
                    ' the last page btnCheckPaging must not move further, and from there
                    ' btnFirstPage moves back to last - 1.
                    host.Tool("btnCheckPaging").PerformClick()
                    Assert.Equal(start + 1, preview.StartPage)
                    Assert.Equal("Page " & (start + 2) & " of " & (last + 1), label.Text)
                    host.Tool("btnExit").PerformClick()
                    Assert.Equal(last, preview.StartPage)
                    host.Tool("btnCheckPaging").PerformClick()
                    Assert.Equal(last, preview.StartPage)
                    Assert.Equal("Page " & (last + 1) & " of " & (last + 1), label.Text)
                    host.Tool("btnFirstPage").PerformClick()
                    Assert.Equal(last - 1, preview.StartPage)
                    host.Tool("btnNextPage").PerformClick()
                    Assert.Equal("Page " & (preview.StartPage + 1) & " of " & (last + 1), label.Text)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub PageSetupCountsThePagesAgainOnOkAndChangesNothingOnCancel()
        Host.Run(
            Sub()
                Using host As Host = Host.OfList(400)
                    Dim pages As Integer = host.Preview.PrinterSettings.MaximumPage
                    ' Landscape is ticked and then cancelled, so neither the page count nor the
                    ' orientation may change.
                    host.OnDialog = Sub(dialog)
                                        CType(dialog.Controls.Find("radio_landscape", True)(0), RadioButton).Checked = True
                                        dialog.CancelButton.PerformClick()
                                    End Sub
                    host.Tool("btnSetup").PerformClick()
                    Assert.Equal(pages, host.Preview.PrinterSettings.MaximumPage)
                    Assert.False(host.PreviewControl.Document.DefaultPageSettings.Landscape)
                    host.OnDialog = Sub(dialog)
                                        CType(dialog.Controls.Find("radio_landscape", True)(0), RadioButton).Checked = True
                                        dialog.AcceptButton.PerformClick()
                                    End Sub
                    host.Tool("btnSetup").PerformClick()
                    ' Accepting landscape must lead to a new page count for the 400 items, higher
                    ' than before, and the label must show it.
                    Assert.True(host.Preview.PrinterSettings.MaximumPage > pages)
                    Assert.EndsWith(" of " & host.Preview.PrinterSettings.MaximumPage, host.Tool("ToolStripLabel2").Text)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub LocalizedTextsReplaceTheDefaultsAndAnEmptyTextKeepsThem()
        Host.Run(
            Sub()
                Try
                    ' Localize changes shared state, so the Finally block resets both texts with
                    ' Nothing, keeping other tests on the defaults.
                    PrintPreview.Localize(PrintPreview.PreviewTextEnum.plePrint, "Drucken")
                    Using host As New Host()
                        Assert.Equal("Drucken", host.Tool("btnPrint").ToolTipText)
                        PrintPreview.Localize(PrintPreview.PreviewTextEnum.pleSixPages, "Sechs Seiten")
                        ' Refresh lets the open preview pick up a text localized after it was
                        ' built.
                        host.Preview.Refresh()
                        Assert.Equal("Sechs Seiten", host.Tool("tsmFacing").Text)
                    End Using
                    ' An empty text must restore the default tooltip "Print ... (Ctrl+P)" for a
                    ' newly built Host.
                    PrintPreview.Localize(PrintPreview.PreviewTextEnum.plePrint, "")
                    Using host As New Host()
                        Assert.Equal("Print ... (Ctrl+P)", host.Tool("btnPrint").ToolTipText)
                    End Using
                Finally
                    PrintPreview.Localize(PrintPreview.PreviewTextEnum.plePrint, Nothing)
                    PrintPreview.Localize(PrintPreview.PreviewTextEnum.pleSixPages, Nothing)
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub ThePreviewFillsTheControlBelowTheToolbarWhenResized()
        Host.Run(
            Sub()
                Using host As New Host()
                    ' Docking is turned off so that the explicit 500 by 400 size holds; the
                    ' preview control must then fill the area below the first ToolStrip.
                    host.Preview.Dock = DockStyle.None
                    host.Preview.Size = New Size(500, 400)
                    Dim toolbar As Integer = host.Preview.Controls.OfType(Of ToolStrip)().First().Height
                    Assert.Equal(New Rectangle(0, toolbar, 500, 400 - toolbar), host.PreviewControl.Bounds)
                End Using
            End Sub)
    End Sub

    Private Shared Sub KeyUp(ByVal control As Control, ByVal key As Keys)
        ' OnKeyUp is protected, so it is invoked through reflection to raise the key event without
        ' focus or a message loop.
        GetType(Control).GetMethod("OnKeyUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(control, {New KeyEventArgs(key)})
    End Sub

End Class
