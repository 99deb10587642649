/*
 * Previews or prints a form, an image or other supported object through a PrintDocument attached
 * to a PrintPreviewControl, inside a user control. The property setters for the designer
 * components move event handlers from the old component to the new one whenever a component is
 * replaced. DocumentPreview and DocumentPrint follow the same sequence: call License.IL, copy the
 * margins, classify the object, capture a form as a bitmap, choose landscape for images, refresh
 * page settings and count pages, and optionally show the print dialog. Preview then refreshes the
 * preview pane, while print positions the document at the first requested page and prints.
 * TableSection turns a grid or list column's alignment into a RowColSections value for table
 * cells.
 */
using Microsoft.VisualBasic.CompilerServices;
using Brarevia.NetPrint.My;
using Brarevia.NetPrint.My.Resources;
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Printing;
using System.Resources;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using System.Windows.Forms.Layout;

namespace Brarevia.NetPrint
{
    public partial class PrintPreview : UserControl
    {
        internal virtual ToolStripLabel lblPages
        {
            get
            {
                return _lblPages;
            }

            // MethodImplOptions.Synchronized locks the control instance for the whole setter, so
            // two threads cannot assign this field at the same moment.
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblPages = value;
            }
        }

        internal virtual ToolStripButton btnZoomWidth
        {
            get
            {
                return _btnZoomWidth;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // Handlers are detached from the old button before the field changes and attached
                // to the new one afterwards. A replaced button therefore stops driving the
                // control, and assigning the same button again removes and re-adds its handler,
                // which leaves exactly one subscription.
                var withEventsValue = default(ToolStripButton);
                withEventsValue = _btnZoomWidth;
                if (withEventsValue != null)
                    withEventsValue.Click -= btnZoomWidth_Click;
                _btnZoomWidth = value;
                withEventsValue = _btnZoomWidth;
                if (withEventsValue != null)
                    withEventsValue.Click += btnZoomWidth_Click;
            }
        }

        internal virtual ToolStripButton btnZoomPage
        {
            get
            {
                return _btnZoomPage;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var withEventsValue = default(ToolStripButton);
                withEventsValue = _btnZoomPage;
                if (withEventsValue != null)
                    withEventsValue.Click -= btnZoomPage_Click;
                _btnZoomPage = value;
                withEventsValue = _btnZoomPage;
                if (withEventsValue != null)
                    withEventsValue.Click += btnZoomPage_Click;
            }
        }

        internal virtual ToolStripSeparator ToolStripSeparator1
        {
            get
            {
                return _ToolStripSeparator1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator1 = value;
            }
        }

        internal virtual PrintDialog PrintDialog1
        {
            get
            {
                return _PrintDialog1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _PrintDialog1 = value;
            }
        }

        internal virtual System.Drawing.Printing.PrintDocument PrintDocument1
        {
            get
            {
                return _PrintDocument1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // All three print events move together, so a replacement document raises page,
                // begin and end events into this control's handlers and the old document raises
                // none.
                var withEventsValue = default(System.Drawing.Printing.PrintDocument);
                withEventsValue = _PrintDocument1;
                if (withEventsValue != null)
                {
                    withEventsValue.PrintPage -= PrintDocument1_PrintPage;
                    withEventsValue.BeginPrint -= PrintDocument1_BeginPrint;
                    withEventsValue.EndPrint -= PrintDocument1_EndPrint;
                }

                _PrintDocument1 = value;
                withEventsValue = _PrintDocument1;
                if (withEventsValue != null)
                {
                    withEventsValue.PrintPage += PrintDocument1_PrintPage;
                    withEventsValue.BeginPrint += PrintDocument1_BeginPrint;
                    withEventsValue.EndPrint += PrintDocument1_EndPrint;
                }
            }
        }

        internal virtual PrintPreviewControl PrintPreviewControl1
        {
            get
            {
                return _PrintPreviewControl1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // Key releases in the preview pane are routed to PrintPreview1_KeyUp, and that
                // routing follows the control whenever it is replaced.
                var withEventsValue = default(PrintPreviewControl);
                withEventsValue = _PrintPreviewControl1;
                if (withEventsValue != null)
                    withEventsValue.KeyUp -= PrintPreview1_KeyUp;
                _PrintPreviewControl1 = value;
                withEventsValue = _PrintPreviewControl1;
                if (withEventsValue != null)
                    withEventsValue.KeyUp += PrintPreview1_KeyUp;
            }
        }

        internal virtual ToolStripDropDownButton btnZoom
        {
            get
            {
                return _btnZoom;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _btnZoom = value;
            }
        }

        internal virtual ToolStripMenuItem btnZoom0125
        {
            get
            {
                return _btnZoom0125;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // Each zoom menu item uses the same detach-then-attach pattern as the buttons, so
                // each item has at most one Click handler.
                var withEventsValue = default(ToolStripMenuItem);
                withEventsValue = _btnZoom0125;
                if (withEventsValue != null)
                    withEventsValue.Click -= btnZoom0125_Click;
                _btnZoom0125 = value;
                withEventsValue = _btnZoom0125;
                if (withEventsValue != null)
                    withEventsValue.Click += btnZoom0125_Click;
            }
        }

        internal virtual ToolStripMenuItem btnZoom05
        {
            get
            {
                return _btnZoom05;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var withEventsValue = default(ToolStripMenuItem);
                withEventsValue = _btnZoom05;
                if (withEventsValue != null)
                    withEventsValue.Click -= btnZoom05_Click;
                _btnZoom05 = value;
                withEventsValue = _btnZoom05;
                if (withEventsValue != null)
                    withEventsValue.Click += btnZoom05_Click;
            }
        }

        internal virtual ToolStripMenuItem btnZoom15
        {
            get
            {
                return _btnZoom15;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var withEventsValue = default(ToolStripMenuItem);
                withEventsValue = _btnZoom15;
                if (withEventsValue != null)
                    withEventsValue.Click -= btnZoom15_Click;
                _btnZoom15 = value;
                withEventsValue = _btnZoom15;
                if (withEventsValue != null)
                    withEventsValue.Click += btnZoom15_Click;
            }
        }

        internal virtual ToolStripMenuItem btnZoom20
        {
            get
            {
                return _btnZoom20;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var withEventsValue = default(ToolStripMenuItem);
                withEventsValue = _btnZoom20;
                if (withEventsValue != null)
                    withEventsValue.Click -= btnZoom20_Click;
                _btnZoom20 = value;
                withEventsValue = _btnZoom20;
                if (withEventsValue != null)
                    withEventsValue.Click += btnZoom20_Click;
            }
        }

        internal virtual ToolStripButton btnPrint
        {
            get
            {
                return _btnPrint;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var withEventsValue = default(ToolStripButton);
                withEventsValue = _btnPrint;
                if (withEventsValue != null)
                    withEventsValue.Click -= btnPrint_Click;
                _btnPrint = value;
                withEventsValue = _btnPrint;
                if (withEventsValue != null)
                    withEventsValue.Click += btnPrint_Click;
            }
        }

        internal virtual PageSetupDialog PageSetupDialog1
        {
            get
            {
                return _PageSetupDialog1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _PageSetupDialog1 = value;
            }
        }

        /// <summary>
        /// Delegate.Combine with a null field returns the new handler alone, and Delegate.Remove of
        /// the last handler sets BeginPrintEvent back to null.
        /// </summary>
        [Description("Occurs when the Print method is called and before the first page of the document prints. This is the same event generated by System.Drawing.Printing.PrintDocument object.")]
        public event BeginPrintEventHandler BeginPrint
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                BeginPrintEvent = (BeginPrintEventHandler)System.Delegate.Combine(BeginPrintEvent, value);
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                BeginPrintEvent = (BeginPrintEventHandler)System.Delegate.Remove(BeginPrintEvent, value);
            }
        }

        [Description("Occurs when the last page of the document has printed. This is the same event generated by System.Drawing.Printing.PrintDocument object.")]
        public event EndPrintEventHandler EndPrint
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                EndPrintEvent = (EndPrintEventHandler)System.Delegate.Combine(EndPrintEvent, value);
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                EndPrintEvent = (EndPrintEventHandler)System.Delegate.Remove(EndPrintEvent, value);
            }
        }

        [Description("Occurs when the output to print for the current page is needed. This is the same event generated by System.Drawing.Printing.PrintDocument object.")]
        public event PrintPageEventHandler PrintPage
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                PrintPageEvent = (PrintPageEventHandler)System.Delegate.Combine(PrintPageEvent, value);
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                PrintPageEvent = (PrintPageEventHandler)System.Delegate.Remove(PrintPageEvent, value);
            }
        }

        /// <summary>
        /// Returns the type recorded by the most recent DocumentPreview or DocumentPrint call that
        /// got past capture. Before any such call it holds the enum's default value.
        /// </summary>
        [Description("Gets the type of control to print or preview"), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(false), DefaultValue((string)null)]
        private ControlTypeEnum ControlType()
        {
            return _ControlType;
        }

        [Description("Print document to preview window.")]
        public bool DocumentPreview(object oControl)
        {
            // Previews without showing the print dialog.
            return DocumentPreview(oControl, false);
        }

        [Description("Print document to preview window.")]
        public bool DocumentPreview(object oControl, bool DisplayDialog)
        {
            // The object is classified before the try block, so a failure here does not reach the
            // finally that clears InOperation.
            ControlTypeEnum TempControlType = ControlType1(oControl);
            try
            {
                // License.IL runs before any settings are touched, so if it throws, the margins,
                // ControlToPrint and _ControlType keep their previous values.
                License.IL();
                // The same margins go to the document, the print dialog's printer settings and the
                // page setup dialog, so all three start from identical page geometry.
                PrintDocument1.DefaultPageSettings.Margins = _Margins;
                PrintDialog1.PrinterSettings.DefaultPageSettings.Margins = _Margins;
                PrintDialog1.UseEXDialog = _UseExtendedPrintDialog;
                PageSetupDialog1.PageSettings.Margins = _Margins;
                // An unsupported object is rejected before ControlToPrint is replaced, so whatever
                // was loaded previously stays in place.
                if (TempControlType == ControlTypeEnum.ctUnsupported)
                {
                    throw new Exception("Error_Unsupported_Control");
                }
                // A form is captured as a bitmap of its window, so ControlToPrint holds an Image
                // for both forms and images. This is why the orientation step below can cast both
                // cases to Image.
                if (ControlType1(oControl) == ControlTypeEnum.ctForm)
                {
                    ControlToPrint = LoadImageFromWindow(((Form)oControl).Handle);
                }
                else
                {
                    ControlToPrint = oControl;
                }

                // Set a binding flag
                _ControlType = TempControlType;

                // Setup the print object
                if (((TempControlType == ControlTypeEnum.ctForm | TempControlType == ControlTypeEnum.ctImage)))
                {
                    // The page is landscape only when the image is strictly wider than tall. An
                    // 800x600 capture prints landscape, while 600x800 or a square 500x500 prints
                    // portrait.
                    var ImageToPrint = (Image)ControlToPrint;
                    PrintDocument1.PrinterSettings.DefaultPageSettings.Landscape = ImageToPrint.Width > ImageToPrint.Height;
                }

                // Determine how many pages are to be printed
                PrintDocument1_QueryPageSettings();
                // Page settings are refreshed before counting. A count of zero aborts with an
                // exception, and the finally still clears InOperation.
                CountAvailablePages();
                if ((_CountAvailablePages == 0))
                {
                    throw new Exception("Error_No_Pages");
                }

                // Display the dialog if needed
                InOperation = true;
                // InOperation stays true only while the dialog may be open. Cancelling returns
                // false without showing a preview.
                if (DisplayDialog == true)
                {
                    // The preview dialog offers no page range, current page or selection, so the
                    // whole document is always previewed.
                    PrintDialog1.AllowCurrentPage = false;
                    PrintDialog1.AllowSomePages = false;
                    PrintDialog1.AllowSelection = false;
                    if (PrintDialog1.ShowDialog() != DialogResult.OK)
                    {
                        return false;
                    }
                }

                // Show the Preview Window
                InOperation = false;
                // The dialog can change the printer or paper, so settings are queried and pages
                // counted again, and a zero count now throws.
                if (DisplayDialog == true)
                {
                    PrintDocument1_QueryPageSettings();
                    CountAvailablePages();
                    if ((_CountAvailablePages == 0))
                    {
                        throw new Exception("Error_No_Pages");
                    }
                }

                // Show print preview window
                PrintDocument1_QueryPageSettings();
                // InvalidatePreview makes the PrintPreviewControl regenerate its pages from the
                // document before PaintPreview runs.
                PrintPreviewControl1.InvalidatePreview();
                PaintPreview();
                return true;
            }
            finally
            {
                InOperation = false;
            }
        }

        [Description("Print document to the printer.")]
        public bool DocumentPrint(object oControl)
        {
            // Unlike DocumentPreview, the single-argument print overload shows the print dialog by
            // default.
            return DocumentPrint(oControl, true);
        }

        [Description("Print document to the printer.")]
        public bool DocumentPrint(object oControl, bool DisplayDialog)
        {
            ControlTypeEnum TempControlType = ControlType1(oControl);
            try
            {
                License.IL();
                PrintDocument1.DefaultPageSettings.Margins = _Margins;
                PrintDialog1.PrinterSettings.DefaultPageSettings.Margins = _Margins;
                PrintDialog1.UseEXDialog = _UseExtendedPrintDialog;
                PageSetupDialog1.PageSettings.Margins = _Margins;
                if (TempControlType == ControlTypeEnum.ctUnsupported)
                {
                    throw new Exception("Error_Unsupported_Control");
                }
                if (TempControlType == ControlTypeEnum.ctForm)
                {
                    ControlToPrint = LoadImageFromWindow(((Form)oControl).Handle);
                }
                else
                {
                    ControlToPrint = oControl;
                }

                // Set a binding flag
                _ControlType = TempControlType;

                // Setup the print object
                if (((TempControlType == ControlTypeEnum.ctForm | TempControlType == ControlTypeEnum.ctImage)))
                {
                    var ImageToPrint = (Image)ControlToPrint;
                    PrintDocument1.PrinterSettings.DefaultPageSettings.Landscape = ImageToPrint.Width > ImageToPrint.Height;
                }

                // Determine how many pages are to be printed
                PrintDocument1_QueryPageSettings();
                CountAvailablePages();
                if ((_CountAvailablePages == 0))
                {
                    throw new Exception("Error_No_Pages");
                }

                // Display the dialog if needed
                InOperation = true;
                if (DisplayDialog == true)
                {
                    PrintDialog1.AllowCurrentPage = false;
                    // Printing allows a page range, but not the current page or a selection.
                    PrintDialog1.AllowSomePages = true;
                    PrintDialog1.AllowSelection = false;
                    if (PrintDialog1.ShowDialog() != DialogResult.OK)
                    {
                        return false;
                    }
                }

                // Start printing
                InOperation = false;
                // The range chosen in the dialog is saved before the recount and written back
                // below when the user picked specific pages. For example, choosing pages 2 to 4
                // restores FromPage 2 and ToPage 4.
                int FromPage = PrintDocument1.PrinterSettings.FromPage;
                int ToPage = PrintDocument1.PrinterSettings.ToPage;
                if (DisplayDialog == true)
                {
                    PrintDocument1_QueryPageSettings();
                    CountAvailablePages();
                    if ((_CountAvailablePages == 0))
                    {
                        throw new Exception("Error_No_Pages");
                    }
                }

                // Set the print parameters
                if ((PrintDocument1.PrinterSettings.PrintRange == PrintRange.AllPages))
                {
                    PrintDocument1.PrinterSettings.FromPage = 1;
                    PrintDocument1.PrinterSettings.ToPage = _CountAvailablePages;
                }
                else
                {
                    PrintDocument1.PrinterSettings.FromPage = FromPage;
                    PrintDocument1.PrinterSettings.ToPage = ToPage;
                }

                // Position graphics document to start printing
                PrintDocument1_QueryPageSettings();
                // SetPage takes a zero-based index, while FromPage is one-based and also seeds
                // _CountPrintedPages. With FromPage 3, SetPage receives 2 and _CountPrintedPages
                // starts at 3.
                SetPage(checked(PrintDocument1.PrinterSettings.FromPage - 1));
                _CountPrintedPages = PrintDocument1.PrinterSettings.FromPage;
                // Print runs the document's BeginPrint, PrintPage and EndPrint events through the
                // handlers attached in the PrintDocument1 setter.
                PrintDocument1.Print();
                return true;
            }
            finally
            {
                InOperation = false;
            }
        }

        // Loads an image of all of a windows form, including border and titlebar
        private Image LoadImageFromWindow(IntPtr Handle)
        {
            // SRCCOPY is the BitBlt raster operation that copies source pixels unchanged.
            const int SRCCOPY = 0xcc0020;
            IntPtr hBitmap = IntPtr.Zero, hDC = IntPtr.Zero, memDC = IntPtr.Zero, oldBitmap = IntPtr.Zero;
            var WindowRect = default(RECT);
            try
            {
                // The window is brought to the front and pending messages are processed first,
                // because BitBlt from a window DC copies what is on screen, and any overlapping
                // window would be captured too.
                SetForegroundWindow(Handle);
                Application.DoEvents();
                GetWindowRect(Handle, ref WindowRect);
                int Width, Height;
                // Size comes from the window's screen rectangle. Left 100 and Right 900 give a
                // width of 800, and checked arithmetic throws on overflow instead of wrapping.
                Width = checked(WindowRect.Right - WindowRect.Left);
                Height = checked(WindowRect.Bottom - WindowRect.Top);
                // GetWindowDC covers the whole window, including title bar and borders, unlike a
                // client-area DC.
                hDC = GetWindowDC(Handle);
                memDC = CreateCompatibleDC(hDC);
                hBitmap = CreateCompatibleBitmap(hDC, Width, Height);
                // The bitmap must be selected into the memory DC to receive the blit, and the old
                // bitmap is selected back before the HBITMAP is handed to Image.FromHbitmap.
                oldBitmap = SelectObject(memDC, hBitmap);
                BitBlt(memDC, 0, 0, Width, Height, hDC, 0, 0, SRCCOPY);
                SelectObject(memDC, oldBitmap);
                // Image.FromHbitmap creates a GDI+ copy, so the HBITMAP can be deleted in the
                // finally block while the returned Image stays valid.
                return Image.FromHbitmap(hBitmap);
            }
            finally
            {
                // Cleanup runs on both success and failure, and each handle is freed only if it
                // was created. The memory DC is deleted, the window DC is released back to its
                // window, and the bitmap object is deleted.
                if (!(IntPtr.Zero.Equals(memDC)))
                {
                    DeleteDC(memDC);
                }
                if (!(IntPtr.Zero.Equals(hDC)))
                {
                    ReleaseDC(Handle, hDC);
                }
                if (!(IntPtr.Zero.Equals(hBitmap)))
                {
                    DeleteObject(hBitmap);
                }
            }
        }

        /// <summary>
        /// Returns a RowColSections value for the cell at iRow, iCol, taken from the alignment that
        /// ControlToPrint gives that column or cell. For any other kind of object the result stays
        /// rsTableLeft.
        /// </summary>
        private RowColSections TableSection(int iRow, int iCol)
        {
            // Get default column text alignment
            var R = default(RowColSections);
            R = RowColSections.rsTableLeft;
            if (ControlToPrint is DataGrid)
            {
                // For a DataGrid, alignment comes from the table style matching the current table.
                // Without one, Left is assumed, and because DataGrid maps to the Top variants,
                // that yields rsTableLeftTop.
                var grd = (DataGrid)ControlToPrint;
                DataGridTableStyle dgTableStyle = GetDatagridTableStyleForCurrentTableName(grd);
                HorizontalAlignment align0 = HorizontalAlignment.Left;
                if ((dgTableStyle != null))
                {

                    // Determine a custom text alignment from the designer
                    align0 = dgTableStyle.GridColumnStyles[iCol].Alignment;
                }
                switch (align0)
                {
                    case HorizontalAlignment.Center:
                        {
                            R = RowColSections.rsTableTop;
                            break;
                        }

                    case HorizontalAlignment.Left:
                        {
                            R = RowColSections.rsTableLeftTop;
                            break;
                        }

                    case HorizontalAlignment.Right:
                        {
                            R = RowColSections.rsTableRightTop;
                            break;
                        }

                    default:
                        {
                            break;
                        }
                }
            }
            else if (ControlToPrint is DataGridView)
            {
                // A DataGridView cell's inherited style already merges the column, row and grid
                // defaults, so alignment can differ per cell. Note the indexer takes column first,
                // then row. For example, MiddleRight becomes rsTableRight and NotSet becomes
                // rsNotSet.
                DataGridViewContentAlignment align = ((DataGridView)ControlToPrint)[iCol, iRow].InheritedStyle.Alignment;
                if ((align == DataGridViewContentAlignment.BottomCenter))
                {
                    R = RowColSections.rsTableBottom;
                }
                else if ((align == DataGridViewContentAlignment.BottomLeft))
                {
                    R = RowColSections.rsTableLeftBottom;
                }
                else if ((align == DataGridViewContentAlignment.BottomRight))
                {
                    R = RowColSections.rsTableRightBottom;
                }
                else if ((align == DataGridViewContentAlignment.MiddleCenter))
                {
                    R = RowColSections.rsTable;
                }
                else if ((align == DataGridViewContentAlignment.MiddleLeft))
                {
                    R = RowColSections.rsTableLeft;
                }
                else if ((align == DataGridViewContentAlignment.MiddleRight))
                {
                    R = RowColSections.rsTableRight;
                }
                else if ((align == DataGridViewContentAlignment.NotSet))
                {
                    R = RowColSections.rsNotSet;
                }
                else if ((align == DataGridViewContentAlignment.TopCenter))
                {
                    R = RowColSections.rsTableTop;
                }
                else if ((align == DataGridViewContentAlignment.TopLeft))
                {
                    R = RowColSections.rsTableLeftTop;
                }
                else if ((align == DataGridViewContentAlignment.TopRight))
                {
                    R = RowColSections.rsTableRightTop;
                }
            }
            else if (ControlToPrint is ListView)
            {
                // ListView alignment is per column and maps to the middle sections. Center becomes
                // rsTable and Right becomes rsTableRight, whatever iRow is.
                switch (((ListView)ControlToPrint).Columns[iCol].TextAlign)
                {
                    case HorizontalAlignment.Center:
                        {
                            R = RowColSections.rsTable;
                            break;
                        }

                    case HorizontalAlignment.Left:
                        {
                            R = RowColSections.rsTableLeft;
                            break;
                        }

                    case HorizontalAlignment.Right:
                        {
                            R = RowColSections.rsTableRight;
                            break;
                        }

                    default:
                        {
                            break;
                        }
                }
            }
            // Alignment values not matched above leave R unchanged: the rsTableLeft default for
            // the DataGrid and ListView branches, and rsTableLeft for a DataGridView alignment
            // outside the nine listed.
            return R;
        }
    }
}
