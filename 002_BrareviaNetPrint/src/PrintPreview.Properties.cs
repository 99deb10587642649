/*
 * Part of the PrintPreview user control. It holds a paging pass that walks the printed content
 * page by page so the preview can be synced to a page count, and the public settings for document
 * name, header, footer, page numbers, margins and printer. It also shadows a set of inherited
 * UserControl members. CalculateSyncPageBreaks reads the header, footer and page-number properties
 * defined here, together with xPrintDocument's default page settings, then either drives
 * PrintPageRTF over a RichTextBox or advances the xLineIndex and xPageLineIndex fields for other
 * content. Those index fields and xCurrentCharacter are instance state, so the position left by
 * one call is where the next call starts. Most properties read or write a backing field whose name
 * starts with x, while DocumentName and PrinterSettings go straight to xPrintDocument. The
 * shadowed properties that have setters drop the written value, and the shadowed events keep their
 * handlers in private delegate fields.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Printing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace Brarevia.NetPrint
{
    /// <summary>
    /// NetPrint Control. Print the contents of a control, with page header, footer and page numbers
    /// </summary>
    [DefaultProperty("DocumentName"), ToolboxBitmap(typeof(NetPrint.PrintPreview), "NetPrint.bmp")]
    [DefaultEvent("BeginPrint")]
    [DesignerGenerated()]
    public partial class PrintPreview : UserControl
    {

        /// <summary>
        /// Internal method that synchs printed pages to be returned to the preview control
        /// </summary>
        /// <param name="pages">Total number of pages to be displayed</param>
        private void CalculateSyncPageBreaks(int pages)
        {
            // i counts the page steps taken so far, and both branches compare it with pages to end
            // the pass.
            int i = 0;
            // currentcharacter starts at 0 on every call and is passed by reference to
            // PrintPageRTF; the RTF loop ends once it reaches xTextLength.
            int currentcharacter = 0;
            int line = 0;
            int pagewidth = 0, pageheight = 0;
            System.Windows.Forms.Control defaultform = null;
            System.Drawing.Graphics g = null;
            System.Drawing.Graphics measuregraphics = null;
            System.Drawing.Printing.PrintPageEventArgs ev = null;
            System.Drawing.Rectangle r = new System.Drawing.Rectangle();
            int totalheight = 0;
            int lineswith = 0;
            // textheader, textfooter and pagenumber hold single measured line heights from the
            // screen graphics of a temporary control, rounded to whole units.
            var textheader = default(int);
            var textfooter = default(int);
            var pagenumber = default(int);
            // The try block is there for cleanup. Every return inside it, including the early one
            // for zero pages, still runs the finally block that disposes the graphics objects.
            try
            {
                // With zero pages the finally block finds every resource still null. A negative
                // count is not caught here, and it still walks one page in either branch, because
                // each branch tests the count only after its first page.
                if (pages == 0)
                    return;
                // A bare Control is created only to obtain a Graphics for MeasureString; the
                // finally block disposes it after its graphics.
                defaultform = new System.Windows.Forms.Control();
                g = defaultform.CreateGraphics();
                var ps = xPrintDocument.DefaultPageSettings;

                // Real Page size removing margin
                pagewidth = ps.Bounds.Width - ps.Margins.Left - ps.Margins.Right;
                // Example: bounds of 850 by 1100 with margins of 45 on every side give pagewidth
                // 760 and pageheight 1010.
                pageheight = ps.Bounds.Height - ps.Margins.Top - ps.Margins.Bottom;

                // ps only refers to the settings object, so clearing the local leaves
                // xPrintDocument untouched.
                ps = null;

                // Measure header
                textheader = (int)Math.Round(g.MeasureString(PageHeaderText, PageHeaderFont).Height);

                // Measure Footer
                textfooter = (int)Math.Round(g.MeasureString(PageFooterText, PageFooterFont).Height);

                // Measura page number line
                pagenumber = (int)Math.Round(g.MeasureString(PageNumberText, PageNumberFont).Height);

                // Control returns xControl typed as object, so this test sends a RichTextBox, or
                // any class derived from it, to the RTF path. Everything else goes through the
                // line tables.
                if (Control is RichTextBox)
                {
                    // use the RTF method of measuring content
                    var ps2 = xPrintDocument.DefaultPageSettings;
                    // r becomes the body area. It starts at the top-left margin corner, is moved
                    // down by the header height, and is shrunk by header plus footer. Example:
                    // bounds at 0,0 of 850 by 1100, margins of 45, header 14 and footer 13 give X
                    // 45, Y 59, width 760 and height 983.
                    r.X = ps2.Bounds.X + ps2.Margins.Left;
                    r.Y = ps2.Bounds.Y + ps2.Margins.Top;
                    r.Y += textheader;

                    r.Width = ps2.Bounds.Width - (ps2.Margins.Left + ps2.Margins.Right);
                    r.Height = ps2.Bounds.Height - (ps2.Margins.Top + ps2.Margins.Bottom);
                    r.Height -= (textfooter + textheader);
                    ps2 = null;
                    // The measurement graphics come from the printer settings, so PrintPageRTF
                    // measures against the printer rather than the screen; this object is disposed
                    // in the finally block.
                    measuregraphics = xPrintDocument.PrinterSettings.CreateMeasurementGraphics(xPrintDocument.DefaultPageSettings);

                    // The event args bundle the measuring graphics, r as the margin bounds and the
                    // full page bounds, giving PrintPageRTF the same inputs a PrintPage event
                    // supplies, here with no print job running.
                    ev = new System.Drawing.Printing.PrintPageEventArgs(measuregraphics, r, xPrintDocument.DefaultPageSettings.Bounds, xPrintDocument.DefaultPageSettings);
                    i = 0;
                    // The loop has no condition of its own; it is left only through the return
                    // below or an exception.
                    while (true)
                    {
                        // Print one page
                        PrintPageRTF(ev, false, ref currentcharacter);
                        i += 1;

                        // xCurrentCharacter is written after each page, so the field holds the
                        // position where the pass stopped even when it stops on the page limit.
                        xCurrentCharacter = currentcharacter;
                        // The non-short-circuit | evaluates both tests, and the pass ends when the
                        // text is used up or the requested number of pages has been laid out.
                        // Example: with pages set to 3 and text that would need five pages,
                        // PrintPageRTF is called three times.
                        if ((currentcharacter >= xTextLength) | (i >= pages))
                            return;
                    }
                }
                else
                {
                    // print text using standard text printing method
                    i = 0;
                    // This is a do-while, so one page step always runs before the count is
                    // checked.
                    do
                    {
                        // Get the sum of the line widths of each line
                        line = GetLineHandle(xLineIndex);
                        // A handle that IsValidLine rejects gives a starting width of zero for
                        // this position.
                        if (IsValidLine(line))
                        {
                            lineswith = GetLinePaintWidth(line);
                        }
                        else
                        {
                            lineswith = 0;
                        }

                        while (lineswith <= pagewidth && xLineIndex < GetLinesUpperBound())
                        {
                            line = GetLineHandle(xLineIndex);
                            if (IsValidLine(line))
                            {
                                lineswith += GetLinePaintWidth(line);
                            }

                            // xLineIndex also moves past invalid positions, which keeps the loop
                            // heading toward the upper bound.
                            xLineIndex += 1;
                        }

                        // Only when the line index has landed exactly on the upper bound is the
                        // height budget rebuilt and the page-line walk run; otherwise this step
                        // only moves xLineIndex.
                        if (xLineIndex == GetLinesUpperBound())
                        {
                            line = GetLineHandle(xLineIndex);
                            var ps3 = xPrintDocument.DefaultPageSettings;
                            // Reading the size again resets pageheight, which an earlier pass
                            // through this block has already reduced by the header, footer and
                            // page number heights.
                            pagewidth = ps3.Bounds.Width - ps3.Margins.Left - ps3.Margins.Right;
                            pageheight = ps3.Bounds.Height - ps3.Margins.Top - ps3.Margins.Bottom;

                            ps3 = null;

                            // calculate the amount of characters remaining for the page
                            xLineIndex = 0;
                            // xLineIndex was just set back to 0, so the next do-while step sums
                            // widths from the first line again. PageNumberUseHeaderFooterAlignment
                            // takes the measured page-number line off the available height.
                            if (PageNumberUseHeaderFooterAlignment)
                            {
                                pageheight -= pagenumber;
                            }

                            // ReferenceEquals compares instances, not contents, so the header
                            // height is kept in the budget only when PageHeaderText is the same
                            // instance as the empty literal.
                            if ((!string.ReferenceEquals(PageHeaderText, "")))
                            {
                                pageheight -= textheader;
                            }

                            // The footer follows the same reference test as the header.
                            if ((!string.ReferenceEquals(PageFooterText, "")))
                            {
                                pageheight -= textfooter;
                            }

                            // This deduction is separate from the
                            // PageNumberUseHeaderFooterAlignment one above, and both can apply.
                            // Example: 1010 high, header 14, footer 13 and a page-number height of
                            // 13 from this test alone leave 970.
                            if (ShowPageNumbers())
                            {
                                pageheight -= GetPageNumberHeight();
                            }

                            // calculate the current line when the lines goes beyond
                            // the printable lines per page
                            totalheight = 0;

                            // Page lines are added until the next one would overflow the remaining
                            // height or the upper bound is reached; the loop counts each line once,
                            // the first one included.
                            while (totalheight + GetLinePaintHeight(xPageLineIndex) <= pageheight && xPageLineIndex < GetPageLinesUpperBound())
                            {
                                // A position that HasPageLine rejects adds nothing to totalheight,
                                // but its height still takes part in the loop test. xPageLineIndex
                                // is a field that this method never resets, so each page continues
                                // from where the previous one stopped.
                                if (HasPageLine(xPageLineIndex))
                                {
                                    totalheight += GetLinePaintHeight(xPageLineIndex);
                                }

                                // The index moves on after each position, whether or not a line
                                // exists there.
                                xPageLineIndex += 1;
                            }
                        }

                        // One page is counted per do-while step, whether or not that step reached
                        // the upper bound.
                        i += 1;
                    }
                    while (i < pages);
                }

                // RTF or TEXT
            }
            finally
            {
                // ev has nothing of its own to dispose; its graphics is measuregraphics, which is
                // disposed below, so dropping the reference is enough.
                if (ev != null)
                {
                    ev = null;
                }

                if (g != null)
                {
                    // g is disposed before defaultform, the control that created it.
                    g.Dispose();
                    g = null;
                }

                if (measuregraphics != null)
                {
                    // measuregraphics is only created on the RTF path, which is why it is checked
                    // for null.
                    measuregraphics.Dispose();
                    measuregraphics = null;
                }

                if (defaultform != null)
                {
                    // The temporary control goes last, after the graphics it produced has been
                    // released.
                    defaultform.Dispose();
                    defaultform = null;
                }
            }
        }

        /// <summary>
        /// Refresh the content of tjhe preview control
        /// </summary>
        public override void Refresh()
        {
            // The preview content is rebuilt first, so the repaint requested by base.Refresh for
            // the control and its children shows the new content.
            RefreshPreviewOfControl();
            base.Refresh();
        }


        /// <summary>
        /// Gets the printed control object
        /// </summary>
        [Description("Gets the printed control object"), Browsable(false), DefaultValue(null), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public object Control
        {
            get
            {
                // There is no setter. The value is typed object, and CalculateSyncPageBreaks tests
                // it for RichTextBox to choose its layout path.
                return xControl;
            }
        }

        /// <summary>
        /// Gets or sets the print document name. Default value is 'document'
        /// </summary>
        [Category("NetPrint"), DefaultValue("document"), Description("Gets or sets the print document name.")]
        public string DocumentName
        {
            get
            {
                // There is no backing field: the name lives on xPrintDocument, so both accessors
                // go straight to the print document.
                return xPrintDocument.DocumentName;
            }

            set
            {
                xPrintDocument.DocumentName = value;
            }
        }

        /// <summary>
        /// The color used to print the page footer text
        /// </summary>
        [Category("NetPrint"), DefaultValue(typeof(Color), "Black"), Description("The color used to print the page footer text")]
        public Color PageFooterColor
        {
            get
            {
                return xPageFooterColor;
            }

            set
            {
                xPageFooterColor = value;
            }
        }

        /// <summary>
        /// The font used to print page footer text
        /// </summary>
        [Category("NetPrint"), DefaultValue(typeof(Font), "Microsoft Sans Serif; 8,25pt"), Description("The font used to print page footer text")]
        public Font PageFooterFont
        {
            get
            {
                // CalculateSyncPageBreaks measures PageFooterText with this font to size the
                // footer band, so changing it moves page breaks as well as changing the look.
                return xPageFooterFont;
            }

            set
            {
                xPageFooterFont = value;
            }
        }

        /// <summary>
        /// The location of the page footer text
        /// </summary>
        [Category("NetPrint"), DefaultValue(typeof(PrintPreview.HeaderFooterPositionEnum), "hfpCenter"), Description("The location of the page footer text")]
        public PrintPreview.HeaderFooterPositionEnum PageFooterLocation
        {
            get
            {
                return xPageFooterLocation;
            }

            set
            {
                xPageFooterLocation = value;
            }
        }

        /// <summary>
        /// Text printed at the bottom of each page
        /// </summary>
        [Category("NetPrint"), DefaultValue("Date: %Date% - Time: %Time%"), Description("Text printed at the bottom of each page")]
        public string PageFooterText
        {
            get
            {
                // Its measured height is taken off the page: always on the RTF path, and on the
                // text path unless the value is the same instance as the empty literal.
                return xPageFooterText;
            }

            set
            {
                xPageFooterText = value;
            }
        }

        /// <summary>
        /// The color used to print the page header
        /// </summary>
        [Category("NetPrint"), DefaultValue(typeof(Color), "Black"), Description("The color used to print the page header")]
        public Color PageHeaderColor
        {
            get
            {
                return xPageHeaderColor;
            }

            set
            {
                xPageHeaderColor = value;
            }
        }

        /// <summary>
        /// The font used to print the page header
        /// </summary>
        [Category("NetPrint"), DefaultValue(typeof(Font), "Microsoft Sans Serif; 8,25pt; style=Bold"), Description("The font used to print the page header")]
        public Font PageHeaderFont
        {
            get
            {
                // The header band height comes from measuring PageHeaderText in this font, so a
                // larger font leaves less room for body lines.
                return xPageHeaderFont;
            }

            set
            {
                xPageHeaderFont = value;
            }
        }

        /// <summary>
        /// The location of the page header text
        /// </summary>
        [Category("NetPrint"), DefaultValue(typeof(PrintPreview.HeaderFooterPositionEnum), "hfpCenter"), Description("The location of the page header text")]
        public PrintPreview.HeaderFooterPositionEnum PageHeaderLocation
        {
            get
            {
                return xPageHeaderLocation;
            }

            set
            {
                xPageHeaderLocation = value;
            }
        }

        /// <summary>
        /// Text printed at the top of each page
        /// </summary>
        [Category("NetPrint"), DefaultValue(""), Description("Text printed at the top of each page")]
        public string PageHeaderText
        {
            get
            {
                // The designer default is empty, yet the RTF path in CalculateSyncPageBreaks still
                // measures this text and reserves its height.
                return xPageHeaderText;
            }

            set
            {
                xPageHeaderText = value;
            }
        }

        /// <summary>
        /// Gest/Sets Bottom page margin in thousandths of inches. Default 45
        /// </summary>
        [Category("NetPrint"), DefaultValue(typeof(Margins), "45,45,45,45"), Description("Gest/Sets Bottom page margin in thousandths of inches.")]
        public System.Drawing.Printing.Margins PageMargins
        {
            get
            {
                // The getter hands out the stored Margins instance itself, so changing its fields
                // through this reference changes the control's margins directly.
                return xPageMargins;
            }

            set
            {
                // The setter stores a fresh copy built in the Left, Right, Top, Bottom order of
                // the Margins constructor, so later edits to the caller's object do not reach the
                // control. A null value throws a NullReferenceException on the first field read.
                xPageMargins = new System.Drawing.Printing.Margins(value.Left, value.Right, value.Top, value.Bottom);
            }
        }

        /// <summary>
        /// The color used to print page numbers
        /// </summary>
        [Category("NetPrint"), DefaultValue(typeof(Color), "Black"), Description("The color used to print page numbers")]
        public Color PageNumberColor
        {
            get
            {
                return xPageNumberColor;
            }

            set
            {
                xPageNumberColor = value;
            }
        }

        /// <summary>
        /// The font used to print page numbers
        /// </summary>
        [Category("NetPrint"), DefaultValue(typeof(Font), "Microsoft Sans Serif; 8,25pt"), Description("The font used to print page numbers")]
        public Font PageNumberFont
        {
            get
            {
                // The page-number line height used in CalculateSyncPageBreaks is measured with
                // this font.
                return xPageNumberFont;
            }

            set
            {
                xPageNumberFont = value;
            }
        }

        /// <summary>
        /// The location of page numbers
        /// </summary>
        [Category("NetPrint"), DefaultValue(typeof(PrintPreview.PageNumberPositionEnum), "pnpBottomRight"), Description("The location of page numbers")]
        public PrintPreview.PageNumberPositionEnum PageNumberLocation
        {
            get
            {
                return xPageNumberLocation;
            }

            set
            {
                xPageNumberLocation = value;
            }
        }

        /// <summary>
        /// Formatting string for page numbers. Must include %Page% and/or %Pages% keywords which are
        /// placeholders for the page number and the total number of pages.
        /// </summary>
        [Category("NetPrint"), DefaultValue("Page %Page% of %Pages%"), Description("Formatting string for page numbers. Must include %Page% and/or %Pages% keywords which are placeholders for the page number and the total number of pages.")]
        public string PageNumberText
        {
            get
            {
                // The keywords are not checked when the value is set. CalculateSyncPageBreaks
                // measures this raw text, placeholders included, to get the page-number line
                // height.
                return xPageNumberText;
            }

            set
            {
                xPageNumberText = value;
            }
        }

        /// <summary>
        /// Gets the System.Drawing.Printing.PrinterSettings object associated to the control.
        /// </summary>
        [Category("NetPrint"), Description("Gets the System.Drawing.Printing.PrinterSettings object associated to the control."), Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public System.Drawing.Printing.PrinterSettings PrinterSettings
        {
            get
            {
                // Returns the live settings object of xPrintDocument, so changes made through it
                // apply to the document; CalculateSyncPageBreaks also builds its measurement
                // graphics from it.
                return xPrintDocument.PrinterSettings;
            }
        }

        /// <summary>
        /// Return True if print/preview is finished.
        /// </summary>
        [Category("NetPrint"), Description("Return True if print/preview is finished.")]
        public bool PrintFinished
        {
            get
            {
                // Read-only view of xPrintFinished; this property offers no way to change the
                // flag.
                return xPrintFinished;
            }
        }

        /// <summary>
        /// Return True if print/preview is started
        /// </summary>
        [Category("NetPrint"), Description("Return True if print/preview is started")]
        public bool PrintStarted
        {
            get
            {
                // Read-only view of xPrintStarted, kept apart from the finished flag, so both can
                // be read independently.
                return xPrintStarted;
            }
        }

        /// <summary>
        /// Plain flag kept in xUseExDialog; the designer default is true.
        /// </summary>
        [Category("NetPrint"), DefaultValue(true)]
        public bool UseExDialog
        {
            get
            {
                return xUseExDialog;
            }

            set
            {
                xUseExDialog = value;
            }
        }



        /// <summary>
        /// Hidden from the designer, the property grid and IntelliSense. Reads return the base
        /// value and writes are dropped. Code holding a Control or UserControl reference still
        /// reaches the base property, because new hides the member instead of overriding it.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public new bool AutoSize
        {
            get
            {
                return base.AutoSize;
            }

            set
            {
            }
        }

        /// <summary>
        /// Same pattern as AutoSize: the real base mode is readable, and assignments through this
        /// type have no effect.
        /// </summary>
        [Browsable(false), EditorBrowsable(EditorBrowsableState.Never), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public new System.Windows.Forms.AutoSizeMode AutoSizeMode
        {
            get
            {
                return base.AutoSizeMode;
            }

            set
            {
            }
        }
        /// <summary>
        /// Occurs when the value of the AutoSize property has changed.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public new event AutoSizeChangedEventHandler AutoSizeChanged
        {
            // Handlers are stored in the private AutoSizeChangedEvent field rather than the base
            // event. Synchronized locks the instance, so concurrent add and remove calls cannot
            // lose a handler.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                AutoSizeChangedEvent = (AutoSizeChangedEventHandler)System.Delegate.Combine(AutoSizeChangedEvent, value);
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                AutoSizeChangedEvent = (AutoSizeChangedEventHandler)System.Delegate.Remove(AutoSizeChangedEvent, value);
            }
        }

        /// <summary>
        /// Empty and hidden with new. Calls through this type do nothing, while the base class
        /// keeps calling its own virtual OnAutoSizeChanged, which this method does not override.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        protected new void OnAutoSizeChanged(System.EventArgs e)
        {
        }

        /// <summary>
        /// Forwards to the base, so the answer reflects the mode actually in force.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        protected new System.Windows.Forms.AutoSizeMode GetAutoSizeMode()
        {
            return base.GetAutoSizeMode();
        }

        /// <summary>
        /// Unlike the emptied properties, this passes the write on to the base class, so it does
        /// change the mode.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        protected new void SetAutoSizeMode(System.Windows.Forms.AutoSizeMode mode)
        {
            base.SetAutoSizeMode(mode);
        }

        /// <summary>
        /// Writes are discarded, so the background color stays at whatever the base class holds.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false), EditorBrowsable(EditorBrowsableState.Never)]
        public new System.Drawing.Color BackColor
        {
            get
            {
                return base.BackColor;
            }

            set
            {
            }
        }

        /// <summary>
        /// Returns the shared Control.DefaultBackColor; static new only hides the inherited static
        /// behind this type's name.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never), Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public static new System.Drawing.Color DefaultBackColor
        {
            get
            {
                return System.Windows.Forms.Control.DefaultBackColor;
            }
        }

        /// <summary>
        /// Occurs when the <see cref="BackColor" /> property value changes.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public new event BackColorChangedEventHandler BackColorChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                // Handlers collect in BackColorChangedEvent, a field separate from the base event.
                BackColorChangedEvent = (BackColorChangedEventHandler)System.Delegate.Combine(BackColorChangedEvent, value);
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                BackColorChangedEvent = (BackColorChangedEventHandler)System.Delegate.Remove(BackColorChangedEvent, value);
            }
        }

        /// <summary>
        /// Does nothing when called through this type; base-class calls still use the inherited
        /// virtual method.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        protected new void OnBackColorChanged(System.EventArgs e)
        {
        }

        /// <summary>
        /// Empty, so the color is not reset through this type.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public new void ResetBackColor()
        {
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false), EditorBrowsable(EditorBrowsableState.Never)]
        public new System.Windows.Forms.ImageLayout BackgroundImageLayout
        {
            // Reads pass through; the setter below ignores its value.
            get
            {
                return base.BackgroundImageLayout;
            }

            set
            {
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false), EditorBrowsable(EditorBrowsableState.Never)]
        public new System.Drawing.Image BackgroundImage
        {
            // Reads return the base image; assignments are ignored.
            get
            {
                return base.BackgroundImage;
            }

            set
            {
            }
        }

        /// <summary>
        /// Occurs when the value of the <see cref="BackgroundImage" /> property changes.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public new event BackgroundImageChangedEventHandler BackgroundImageChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                // Same delegate-field pattern as the other shadowed events, kept under an instance
                // lock.
                BackgroundImageChangedEvent = (BackgroundImageChangedEventHandler)System.Delegate.Combine(BackgroundImageChangedEvent, value);
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                BackgroundImageChangedEvent = (BackgroundImageChangedEventHandler)System.Delegate.Remove(BackgroundImageChangedEvent, value);
            }
        }

        /// <summary>
        /// No-op when called through this type.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        protected new void OnBackgroundImageChanged(System.EventArgs e)
        {
        }

        /// <summary>
        /// Occurs when the value of the <see cref="BackgroundImageLayout" /> property changes.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public new event BackgroundImageLayoutChangedEventHandler BackgroundImageLayoutChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                // Handlers go to BackgroundImageLayoutChangedEvent under the same instance lock.
                BackgroundImageLayoutChangedEvent = (BackgroundImageLayoutChangedEventHandler)System.Delegate.Combine(BackgroundImageLayoutChangedEvent, value);
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                BackgroundImageLayoutChangedEvent = (BackgroundImageLayoutChangedEventHandler)System.Delegate.Remove(BackgroundImageLayoutChangedEvent, value);
            }
        }

        /// <summary>
        /// No-op when called through this type.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        protected new void OnBackgroundImageLayoutChanged(System.EventArgs e)
        {
        }

        [EditorBrowsable(EditorBrowsableState.Never), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public new System.Windows.Forms.BindingContext BindingContext
        {
            // Reads return the base context; assignments have no effect.
            get
            {
                return base.BindingContext;
            }

            set
            {
            }
        }

        /// <summary>
        /// Occurs when the value of the <see cref="BindingContext" /> property changes.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public new event BindingContextChangedEventHandler BindingContextChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                // Handlers are kept in BindingContextChangedEvent, apart from the base event.
                BindingContextChangedEvent = (BindingContextChangedEventHandler)System.Delegate.Combine(BindingContextChangedEvent, value);
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                BindingContextChangedEvent = (BindingContextChangedEventHandler)System.Delegate.Remove(BindingContextChangedEvent, value);
            }
        }

        /// <summary>
        /// No-op when called through this type.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        protected new void OnBindingContextChanged(System.EventArgs e)
        {
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false), EditorBrowsable(EditorBrowsableState.Never)]
        public new System.Windows.Forms.ControlBindingsCollection DataBindings
        {
            // A do-nothing setter is added, but the getter still returns the base collection, so
            // bindings can still be added to it.
            get
            {
                return base.DataBindings;
            }

            set
            {
            }
        }

        /// <summary>
        /// Empty, so no bindings are reset through this type.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public new void ResetBindings()
        {
        }
        /// <summary>
        /// Occurs when the value of the <see cref="Font" /> property changes.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public new event FontChangedEventHandler FontChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                // Handlers are kept in FontChangedEvent under the instance lock.
                FontChangedEvent = (FontChangedEventHandler)System.Delegate.Combine(FontChangedEvent, value);
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                FontChangedEvent = (FontChangedEventHandler)System.Delegate.Remove(FontChangedEvent, value);
            }
        }

        /// <summary>
        /// No-op when called through this type.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        protected new void OnFontChanged(System.EventArgs e)
        {
        }

        /// <summary>
        /// Empty, so the font is not reset through this type.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public new void ResetFont()
        {
        }

        [EditorBrowsable(EditorBrowsableState.Never), Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public static new System.Drawing.Font DefaultFont
        {
            get
            {
                // Returns the shared Control.DefaultFont unchanged.
                return System.Windows.Forms.Control.DefaultFont;
            }
        }

        [EditorBrowsable(EditorBrowsableState.Never), Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public new System.Drawing.Font Font
        {
            // Reads return the base font; writes are dropped, and the header, footer and page
            // number fonts are set through their own properties instead.
            get
            {
                return base.Font;
            }

            set
            {
            }
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), EditorBrowsable(EditorBrowsableState.Never)]
        protected new int FontHeight
        {
            // Protected, so only this class and subclasses see it. The setter drops the value and
            // leaves the base height as it is.
            get
            {
                return base.FontHeight;
            }

            set
            {
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false), EditorBrowsable(EditorBrowsableState.Never)]
        public new System.Drawing.Color ForeColor
        {
            // Reads return the base color; writes are ignored.
            get
            {
                return base.ForeColor;
            }

            set
            {
            }
        }

        /// <summary>
        /// Occurs when the <see cref="ForeColor" /> property value changes.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public new event ForeColorChangedEventHandler ForeColorChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                // Handlers are kept in ForeColorChangedEvent under the instance lock.
                ForeColorChangedEvent = (ForeColorChangedEventHandler)System.Delegate.Combine(ForeColorChangedEvent, value);
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                ForeColorChangedEvent = (ForeColorChangedEventHandler)System.Delegate.Remove(ForeColorChangedEvent, value);
            }
        }

        /// <summary>
        /// No-op when called through this type.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        protected new void OnForeColorChanged(System.EventArgs e)
        {
        }

        /// <summary>
        /// Empty, so the color is not reset through this type.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public new void ResetForeColor()
        {
        }

        [EditorBrowsable(EditorBrowsableState.Never), Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public static new System.Drawing.Color DefaultForeColor
        {
            get
            {
                // Returns the shared Control.DefaultForeColor unchanged.
                return System.Windows.Forms.Control.DefaultForeColor;
            }
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), EditorBrowsable(EditorBrowsableState.Never)]
        public new System.Windows.Forms.Padding Padding
        {
            // Reads return the base padding; writes are ignored.
            get
            {
                return base.Padding;
            }

            set
            {
            }
        }

        /// <summary>
        /// Occurs when the <see cref="Padding" /> property value changes.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public new event PaddingChangedEventHandler PaddingChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                // Handlers are kept in PaddingChangedEvent under the instance lock.
                PaddingChangedEvent = (PaddingChangedEventHandler)System.Delegate.Combine(PaddingChangedEvent, value);
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                PaddingChangedEvent = (PaddingChangedEventHandler)System.Delegate.Remove(PaddingChangedEvent, value);
            }
        }

        /// <summary>
        /// No-op when called through this type.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        protected new void OnPaddingChanged(System.EventArgs e)
        {
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), EditorBrowsable(EditorBrowsableState.Never)]
        protected new System.Windows.Forms.Padding DefaultPadding
        {
            get
            {
                // Forwards to the base default padding without change.
                return base.DefaultPadding;
            }
        }

        /// <summary>
        /// Occurs when the control is scrolled.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public new event ScrollEventHandler Scroll
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                // Handlers are kept in ScrollEvent, a field separate from the base Scroll event.
                ScrollEvent = (ScrollEventHandler)System.Delegate.Combine(ScrollEvent, value);
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                ScrollEvent = (ScrollEventHandler)System.Delegate.Remove(ScrollEvent, value);
            }
        }

        /// <summary>
        /// No-op when called through this type.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        protected new void OnScroll(System.Windows.Forms.ScrollEventArgs se)
        {
        }

        [EditorBrowsable(EditorBrowsableState.Never), Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public new bool AutoScroll
        {
            // Reads return the base flag; the setter drops the value, so auto scrolling cannot be
            // turned on here.
            get
            {
                return base.AutoScroll;
            }

            set
            {
            }
        }

        /// <summary>
        /// Empty, so scrollbars are not adjusted through this method.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        protected new void AdjustFormScrollbars(bool displayScrollbars)
        {
        }

        [EditorBrowsable(EditorBrowsableState.Never)]
        protected new bool GetScrollState(int bit)
        {
            // Forwards the bit query to the base class.
            return base.GetScrollState(bit);
        }

        /// <summary>
        /// Empty, so no control is scrolled into view through this type.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public new void ScrollControlIntoView(System.Windows.Forms.Control activeControl)
        {
        }

        [EditorBrowsable(EditorBrowsableState.Never)]
        protected new System.Drawing.Point ScrollToControl(System.Windows.Forms.Control activeControl)
        {
            // Always returns a Point with X and Y of zero, without asking the base class.
            var ret = default(System.Drawing.Point);
            return ret;
        }

        /// <summary>
        /// Empty, so the auto-scroll margin cannot be set through this type.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public new void SetAutoScrollMargin(int x, int y)
        {
        }

        /// <summary>
        /// Empty: the bit and value are ignored, while GetScrollState still reads the base state.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        protected new void SetScrollState(int bit, bool value)
        {
        }
    }
}
