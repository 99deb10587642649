' Skips a given number of print pages without drawing them, and exposes the control's print
' settings to the designer. PrintPages measures the header, footer and page-number text and reads
' the Document's page settings. For a RichTextBox it then calls PrintRichTextPage repeatedly. For
' a grid it walks columns across and then rows down using GetColumnWidth, GetRowHeight and the
' visibility checks. It leaves _currentCharPosition, _currentColumn and _currentRow where the skip
' stopped, so a later pass carries on from there. The properties mostly read and write private
' fields or forward to Document, which must exist first. A set of inherited appearance members is
' hidden from the designer, and their setters discard the value.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Windows.Forms.RichTextBox
Imports System.Drawing.Printing
Imports System.ComponentModel

Namespace Brarevia.NetPrint
  Partial Public Class PrintPreview
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Process the given number of pages without printing them, to advance the current print position
    ''' </summary>
    ''' <param name="maxPages">Number of pages to process</param>
    Private Sub PrintPages(ByVal maxPages As Integer)
      ' Counts simulated pages in both branches and is compared with maxPages after each page.
      ' Because that check follows the increment, a negative maxPages still processes one page.
      Dim pagesDone As Integer = 0

      Dim footerHeight As Integer
      Dim pageNumberHeight As Integer
      Dim headerHeight As Integer
      Dim printableWidth As Integer
      Dim printableHeight As Integer
      Dim rowsHeight As Integer

      ' No printer Graphics exists while pages are only being skipped, so a throwaway Control
      ' supplies a screen Graphics for MeasureString. Every measured height comes from that screen
      ' surface.
      Dim measureControl As Control = Nothing
      Dim measureGraphics As Graphics = Nothing

      Dim e As PrintPageEventArgs = Nothing
      Dim area As Rectangle = Nothing

      Dim pageGraphics As Graphics = Nothing

      Try
        ' With zero pages nothing moves: the cursors keep their values, and the Finally block
        ' finds every resource still Nothing.
        If maxPages = 0 Then
          Return
        End If

        'Create a control and associate a graphics object to it to compute text dimensions
        measureControl = New Control
        measureGraphics = measureControl.CreateGraphics()

        'Obtain the viewable area dimensions
        Dim defaultPageSetting As PageSettings = Me.Document.DefaultPageSettings
        ' Bounds and Margins from PageSettings are in hundredths of an inch. For example, a width
        ' of 850 with margins of 100 on each side gives 650, the figure used in the column example
        ' below.
        printableWidth = defaultPageSetting.Bounds.Width - defaultPageSetting.Margins.Left - defaultPageSetting.Margins.Right
        printableHeight = defaultPageSetting.Bounds.Height - defaultPageSetting.Margins.Top - defaultPageSetting.Margins.Bottom
        defaultPageSetting = Nothing

        'Find out text vertical height considering the fonts used in header, footer and page number strings
        headerHeight = CInt(measureGraphics.MeasureString(Me.PageHeaderText, Me.PageHeaderFont).Height)
        ' The footer font set through PageFooterFont is used here, so changing it changes how many
        ' rows fit on a skipped page.
        footerHeight = CInt(measureGraphics.MeasureString(Me.PageFooterText, Me.PageFooterFont).Height)
        pageNumberHeight = CInt(measureGraphics.MeasureString(Me.PageNumberText, Me.PageNumberFont).Height)

        'We arbitrarily set a PrintArea only for RichTextBox
        If TypeOf (Me._contentControl) Is System.Windows.Forms.RichTextBox Then
          Dim defaultPageSettings As PageSettings = Me.Document.DefaultPageSettings
          area.X = defaultPageSettings.Bounds.X + defaultPageSettings.Margins.Left
          area.Y = defaultPageSettings.Bounds.Y + defaultPageSettings.Margins.Top
          area.Y += headerHeight
          area.Width = defaultPageSettings.Bounds.Width - (defaultPageSettings.Margins.Left + defaultPageSettings.Margins.Right)
          area.Height = defaultPageSettings.Bounds.Height - (defaultPageSettings.Margins.Top + defaultPageSettings.Margins.Bottom)
          area.Height -= (footerHeight + headerHeight)
          defaultPageSettings = Nothing

          ' This second Graphics from measureControl is disposed in the Finally block together with
          ' the first one.
          pageGraphics = measureControl.CreateGraphics()
          ' The PrintPageEventArgs pairs the screen Graphics with the computed rectangle as its
          ' margin bounds, so PrintRichTextPage lays out text against the same area a real page
          ' would use.
          e = New PrintPageEventArgs(pageGraphics, area, Me.Document.DefaultPageSettings.Bounds, Me.Document.DefaultPageSettings)

          'We print each page only to get the number right
          pagesDone = 0
          ' Counting starts at character 0 on every call, not at the stored _currentCharPosition,
          ' so maxPages is counted from the start of the text.
          Dim chars As Integer = 0
          Do
            ' The False argument asks PrintRichTextPage to process the page without drawing it.
            ' The value of chars after the call is taken as the position reached.
            PrintRichTextPage(e, False, chars)
            pagesDone += 1
            Me._currentCharPosition = chars
            ' The loop ends when the text is exhausted or maxPages pages are done. For example,
            ' text that fills 3 pages with maxPages 5 stops after 3 pages, leaving
            ' _currentCharPosition at or past _characterCount.
            If chars >= Me._characterCount Or pagesDone >= maxPages Then
              Exit Do
            End If
          Loop

          ' Returning here skips the grid branch, and the Finally block still disposes both
          ' Graphics objects and the control.
          Return
        End If


        ' In the grid branch each outer iteration is one page. A page first takes a horizontal
        ' slice of columns, and the row cursor moves down only once the slices of the current row
        ' band run out.
        pagesDone = 0
        Dim columnIndex As Integer
        Do
          Dim columnsWidth As Integer = 0
          ' firstColumn records where this page began, so the inner loop below always takes at
          ' least that one column even if it is wider than the page.
          Dim firstColumn As Integer = Me._currentColumn
          ' _currentColumn is the column cursor in display order and _currentRow is the row
          ' cursor. Both are fields, so the position reached here is kept for the next print or
          ' preview pass.
          columnIndex = Me.GetColumnIndexByDisplay(Me._currentColumn)

          'If the column is visible
          If Me.IsColumnVisible(columnIndex) Then
            'Store the column width
            columnsWidth = Me.GetColumnWidth(columnIndex)
          Else
            ' A hidden column adds no width, but it is still stepped over by the cursor.
            columnsWidth = 0
          End If

          ' columnsWidth holds the columns taken so far plus the next one, and that next column is
          ' taken while the total stays within printableWidth, as RenderPage does. For example, with
          ' 650 available and columns of 300, 300 and 200, the first two go on one page (600) and
          ' the third starts the next. A page's first column is taken even when it is wider.
          Do While ((columnsWidth <= printableWidth OrElse Me._currentColumn = firstColumn) AndAlso Me._currentColumn < Me.GetColumnCount())
            ' The cursor moves before the next width is added, so the loop exits with
            ' _currentColumn on the first column that did not fit. In the 300, 300, 200 example it
            ' stops at display column 2. Reaching GetColumnCount adds nothing and ends the loop.
            Me._currentColumn += 1

            If Me._currentColumn < Me.GetColumnCount() Then
              columnIndex = Me.GetColumnIndexByDisplay(Me._currentColumn)

              If Me.IsColumnVisible(columnIndex) Then
                columnsWidth += Me.GetColumnWidth(columnIndex)
              End If
            End If
          Loop


          ' Only when the columns of a band are exhausted does the row cursor advance. With three
          ' column pages per band, rows move on every third simulated page.
          If Me._currentColumn = Me.GetColumnCount() Then
            columnIndex = Me.GetColumnIndexByDisplay(Me._currentColumn)

            'Obtain the viewable area dimensions
            Dim defaultPageSettings As PageSettings = Me.Document.DefaultPageSettings
            ' Both sizes are rebuilt from the page settings at each new row band. printableHeight is
            ' reduced below, and without this reset the reductions would pile up band after band.
            printableWidth = defaultPageSettings.Bounds.Width - defaultPageSettings.Margins.Left - defaultPageSettings.Margins.Right
            printableHeight = defaultPageSettings.Bounds.Height - defaultPageSettings.Margins.Top - defaultPageSettings.Margins.Bottom
            defaultPageSettings = Nothing

            ' The next page begins again at the leftmost display column of the next row band.
            Me._currentColumn = 0

            'Remove page footer height and page number text height from the available area
            If Me._showPageNumbers = True Then
              ' The page number text height is reserved only when page numbers are shown.
              printableHeight -= pageNumberHeight
            End If

            ' Reserves the measured page header text height.
            If Me.PageHeaderText IsNot "" Then
              ' The header, footer and page-number text heights come from the measurements made at
              ' the start, so the fonts set through the properties decide how much height is
              ' reserved.
              printableHeight -= headerHeight
            End If

            ' Reserves the measured page footer text height.
            If Me.PageFooterText IsNot "" Then
              printableHeight -= footerHeight
            End If

            'If there is the header, then decrease the available height by the header's height
            If Me.IsHeaderVisible() = True Then
              ' The grid's own column header is repeated on each page, so its height is taken from
              ' every row band as well.
              printableHeight -= Me.GetHeaderHeight()
            End If

            ' Starts with the 20 units RenderPage leaves free at the bottom of each page, so the
            ' rows skipped here are the rows a printed page holds.
            rowsHeight = 20

            ' Stops before a row whose height would push the total past printableHeight, or when the
            ' row count is reached. The first shown row is taken however tall it is.
            Do While ((rowsHeight = 20 OrElse rowsHeight + Me.GetRowHeight(Me._currentRow) <= printableHeight) AndAlso Me._currentRow < Me.GetRowCount())
              ' Hidden rows move the cursor without adding height. For example, with
              ' printableHeight 800 and rows of 100, the total goes 20, 120 and on to 720, then
              ' stops because 820 exceeds 800, so 7 rows are skipped.
              If Me.IsRowShown(Me._currentRow) Then
                rowsHeight += Me.GetRowHeight(Me._currentRow)
              End If

              ' The row cursor is left on the first row that did not fit, and that row becomes the
              ' top of the next band.
              Me._currentRow += 1
            Loop
          End If

          ' A page is counted whether or not it finished a row band, so skipping column slices
          ' uses up maxPages too.
          pagesDone += 1

          ' The stop test comes after the page is counted, so exactly maxPages iterations run when
          ' maxPages is positive.
          If pagesDone >= maxPages Then
            Exit Do
          End If
        Loop
      Finally
        'Release the measurement graphics
        If Not e Is Nothing Then e = Nothing
        ' The Graphics objects are disposed before the Control that created them. The event args
        ' object holds no resources of its own and is only dropped.
        If Not measureGraphics Is Nothing Then measureGraphics.Dispose() : measureGraphics = Nothing
        If Not pageGraphics Is Nothing Then pageGraphics.Dispose() : pageGraphics = Nothing
        If Not measureControl Is Nothing Then measureControl.Dispose() : measureControl = Nothing
      End Try
    End Sub
    ''' <summary>
    ''' Calls LocalizeToolStrip before the base refresh, so any text it updates is part of the
    ''' repaint.
    ''' </summary>
    Public Overrides Sub Refresh()
      LocalizeToolStrip()
      MyBase.Refresh()
    End Sub

    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
    Description("Gets the printed control object"), _
    System.ComponentModel.DefaultValue(CType(Nothing, String))> _
    Public ReadOnly Property Control() As Object
      Get
        ' Returns the stored content control typed as Object. The attributes keep it out of the
        ' property grid and out of designer-generated code.
        Return Me._contentControl
      End Get
    End Property


    <Category("NetPrint"), _
    Description("Gets or sets the print document name."), _
    DefaultValue("document")> _
    Public Property DocumentName() As String
      Get
        ' DocumentName keeps no field of its own: it reads and writes the Document's name, so
        ' Document must already exist.
        Return Me.Document.DocumentName
      End Get
      Set(ByVal value As String)
        Me.Document.DocumentName = value
      End Set
    End Property


    <Category("NetPrint"), _
    Description("The color used to print the page footer text"), _
    DefaultValue(GetType(Color), "Black")> _
    Public Property PageFooterColor() As Color
      Get
        ' Plain field access with no validation. The value is stored as given.
        Return Me._footerColor
      End Get
      Set(ByVal Value As Color)
        Me._footerColor = Value
      End Set
    End Property


    <Category("NetPrint"), _
    Description("The font used to print page footer text"), _
    DefaultValue(GetType(Drawing.Font), "Microsoft Sans Serif; 8,25pt")> _
    Public Property PageFooterFont() As Font
      Get
        ' Returns the stored Font instance itself, and PrintPages measures footer height with it.
        Return Me._footerFont
      End Get
      Set(ByVal Value As Drawing.Font)
        Me._footerFont = Value
      End Set
    End Property

    <Category("NetPrint"), _
    Description("The location of the page footer text"), _
    DefaultValue(GetType(HeaderFooterPositionEnum), "hfpCenter")> _
    Public Property PageFooterLocation() As HeaderFooterPositionEnum
      Get
        ' Stored as given. The enumeration value is not checked against its defined members.
        Return Me._footerPosition
      End Get
      Set(ByVal Value As HeaderFooterPositionEnum)
        Me._footerPosition = Value
      End Set
    End Property


    <Category("NetPrint"), _
    Description("Text printed at the bottom of each page"), _
    DefaultValue("Date: %Date% - Time: %Time%")> _
    Public Property PageFooterText() As String
      Get
        ' The footer text is measured in PrintPages for height, and a non-empty value reserves
        ' that height on grid pages.
        Return Me._footerText
      End Get
      Set(ByVal Value As String)
        Me._footerText = Value
      End Set
    End Property


    <Category("NetPrint"), _
    Description("The color used to print the page header"), _
    DefaultValue(GetType(Color), "Black")> _
    Public Property PageHeaderColor() As Color
      Get
        Return Me._headerColor
      End Get
      Set(ByVal Value As Color)
        Me._headerColor = Value
      End Set
    End Property


    <Category("NetPrint"),
    Description("The font used to print the page header"),
    DefaultValue(GetType(Drawing.Font), "Microsoft Sans Serif; 8,25pt; style=Bold")> _
    Public Property PageHeaderFont() As Font
      Get
        ' The header font decides the header height that PrintPages subtracts from both the
        ' RichTextBox area and the grid rows.
        Return Me._headerFont
      End Get
      Set(ByVal Value As Drawing.Font)
        Me._headerFont = Value
      End Set
    End Property


    <Category("NetPrint"), _
    Description("The location of the page header text"), _
    DefaultValue(GetType(HeaderFooterPositionEnum), "hfpCenter")> _
    Public Property PageHeaderLocation() As HeaderFooterPositionEnum
      Get
        Return Me._headerPosition
      End Get
      Set(ByVal Value As HeaderFooterPositionEnum)
        Me._headerPosition = Value
      End Set
    End Property


    <Category("NetPrint"), _
    Description("Text printed at the top of each page"), _
    DefaultValue("")> _
    Public Property PageHeaderText() As String
      Get
        ' The header text is measured for height and also decides whether that height is reserved
        ' on grid pages.
        Return Me._headerText
      End Get
      Set(ByVal Value As String)
        Me._headerText = Value
      End Set
    End Property


    <Category("NetPrint"), _
    Description("Gest/Sets Bottom page margin in thousandths of inches."), _
    DefaultValue(GetType(Margins), "45,45,45,45")> _
    Public Property PageMargins() As Margins
      Get
        ' The getter returns the stored Margins object, so changes made through it alter the
        ' control's margins directly.
        Return Me._pageMargins
      End Get
      Set(ByVal Value As Margins)
        ' The setter copies the four values into a new Margins, so later changes to the caller's
        ' object do not reach the control. A Nothing value throws when its members are read.
        Me._pageMargins = New Margins(Value.Left, Value.Right, Value.Top, Value.Bottom)
      End Set
    End Property


    <Category("NetPrint"), _
    Description("The color used to print page numbers"), _
    DefaultValue(GetType(Color), "Black")> _
    Public Property PageNumberColor() As Color
      Get
        Return Me._pageNumberColor
      End Get
      Set(ByVal Value As Color)
        Me._pageNumberColor = Value
      End Set
    End Property

    <Category("NetPrint"), _
    Description("The font used to print page numbers"), _
    DefaultValue(GetType(Drawing.Font), "Microsoft Sans Serif; 8,25pt")> _
    Public Property PageNumberFont() As Font
      Get
        ' The page-number font is measured in PrintPages, and its height is reserved only when
        ' page numbers are shown.
        Return Me._pageNumberFont
      End Get
      Set(ByVal Value As Drawing.Font)
        Me._pageNumberFont = Value
      End Set
    End Property


    <Category("NetPrint"), _
    Description("The location of page numbers"), _
    DefaultValue(GetType(PageNumberPositionEnum), "pnpBottomRight")> _
    Public Property PageNumberLocation() As PageNumberPositionEnum
      Get
        Return Me._pageNumberPosition
      End Get
      Set(ByVal Value As PageNumberPositionEnum)
        Me._pageNumberPosition = Value
      End Set
    End Property


    <Category("NetPrint"), _
    Description("Formatting string for page numbers. Must include %Page% and/or %Pages% keywords which are placeholders for the page number and the total number of pages."), _
    DefaultValue("Page %Page% of %Pages%")> _
    Public Property PageNumberText() As String
      Get
        ' The stored template is what PrintPages measures, so its height includes the placeholders
        ' as written rather than the expanded numbers.
        Return Me._pageNumberText
      End Get
      Set(ByVal Value As String)
        Me._pageNumberText = Value
      End Set
    End Property

    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
    Description("Gets the System.Drawing.Printing.PrinterSettings object associated to the control."), _
    Category("NetPrint")> _
    Public ReadOnly Property PrinterSettings() As PrinterSettings
      Get
        ' Forwards to the Document's PrinterSettings and keeps no copy of its own.
        Return Me.Document.PrinterSettings
      End Get
    End Property

    <Category("NetPrint"), Description("Return True if print/preview is finished.")> _
    Public ReadOnly Property PrintFinished() As Boolean
      Get
        ' Read-only: the flag is set elsewhere in the class during printing or preview.
        Return Me._printFinished
      End Get
    End Property

    <Category("NetPrint"), Description("Return True if print/preview is started")> _
    Public ReadOnly Property PrintStarted() As Boolean
      Get
        ' PrintStarted reports the flag recorded when the begin-print step was raised.
        Return Me._beginPrintRaised
      End Get
    End Property

    <Category("NetPrint"), _
    DefaultValue(True)> _
    Public Property UseExDialog() As Boolean
      Get
        ' Plain Boolean flag whose designer default is True.
        Return Me._useExDialog
      End Get
      Set(ByVal Value As Boolean)
        Me._useExDialog = Value
      End Set
    End Property

#Region "Unused Properties Placeholders"
#Region "AutoSize Unused Property Placeholder"
    ''' <summary>
    ''' Declares an event with the same name as the inherited one. Nothing in this file raises it,
    ''' and EditorBrowsable Never hides it from code completion.
    ''' </summary>
    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
        Public Event AutoSizeChanged As AutoSizeChangedEventHandler

    ''' <summary>
    ''' The empty body means a call to this overload through the class does nothing.
    ''' </summary>
    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Protected Overloads Sub OnAutoSizeChanged(ByVal e As System.EventArgs)
    End Sub

    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Protected Overloads Function GetAutoSizeMode() As System.Windows.Forms.AutoSizeMode
      ' Forwards to the base implementation unchanged.
      Return MyBase.GetAutoSizeMode
    End Function

    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Protected Overloads Sub SetAutoSizeMode(ByVal mode As System.Windows.Forms.AutoSizeMode)
      MyBase.SetAutoSizeMode(mode)
    End Sub

    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
    Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property AutoSize() As Boolean
      Get
        Return MyBase.AutoSize
      End Get
      Set(ByVal value As Boolean)

      End Set
    End Property

    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
    Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property AutoSizeMode() As System.Windows.Forms.AutoSizeMode
      Get
        ' Reads the base mode. Assignments through this property are discarded.
        Return MyBase.AutoSizeMode
      End Get
      Set(ByVal Value As System.Windows.Forms.AutoSizeMode)

      End Set
    End Property
#End Region

#Region "BackColor Unused Property Placeholder"

    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Event BackColorChanged As BackColorChangedEventHandler

    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Protected Overloads Sub OnBackColorChanged(ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' The empty body leaves BackColor as it is.
    ''' </summary>
    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Overloads Sub ResetBackColor()

    End Sub

    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
    Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shared ReadOnly Property DefaultBackColor() As System.Drawing.Color
      Get
        ' Shared: returns the Control class default color, not a value of this instance.
        Return System.Windows.Forms.Control.DefaultBackColor
      End Get
    End Property

    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
    Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property BackColor() As System.Drawing.Color
      Get
        ' Reads the base color, and the setter discards the value, so the back color cannot be
        ' changed through this property.
        Return MyBase.BackColor
      End Get
      Set(ByVal Value As System.Drawing.Color)

      End Set
    End Property
#End Region

#Region "BackgroundImage Unused Property Placeholder"

    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Event BackgroundImageChanged As BackgroundImageChangedEventHandler

    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Protected Overloads Sub OnBackgroundImageChanged(ByVal e As System.EventArgs)

    End Sub

    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
    Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property BackgroundImage() As System.Drawing.Image
      Get
        ' Reads the base image. Assigning an image here has no effect.
        Return MyBase.BackgroundImage
      End Get
      Set(ByVal Value As System.Drawing.Image)
      End Set
    End Property

#End Region

#Region "BackgroundImageLayout Unused Property Placeholder"

    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Event BackgroundImageLayoutChanged As BackgroundImageLayoutChangedEventHandler

    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Protected Overloads Sub OnBackgroundImageLayoutChanged(ByVal e As System.EventArgs)

    End Sub

    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
    Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property BackgroundImageLayout() As System.Windows.Forms.ImageLayout
      Get
        ' Returns the base layout. The setter ignores the value.
        Return MyBase.BackgroundImageLayout
      End Get
      Set(ByVal Value As System.Windows.Forms.ImageLayout)

      End Set
    End Property
#End Region

#Region "Binding Unused Property Placeholder"

    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Event BindingContextChanged As BindingContextChangedEventHandler

    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Protected Overloads Sub OnBindingContextChanged(ByVal e As System.EventArgs)

    End Sub

    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
    Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property BindingContext() As System.Windows.Forms.BindingContext
      Get
        ' Returns the inherited BindingContext. Assigning one through this property is discarded.
        Return MyBase.BindingContext
      End Get
      Set(ByVal Value As System.Windows.Forms.BindingContext)
      End Set
    End Property
#End Region

#Region "DataBindings Unused Property Placeholder"

    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
    Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property DataBindings() As System.Windows.Forms.ControlBindingsCollection
      Get
        ' Returns the base bindings collection. Items can still be added to that collection, but
        ' the property itself cannot be replaced.
        Return MyBase.DataBindings
      End Get
      Set(ByVal Value As System.Windows.Forms.ControlBindingsCollection)
      End Set
    End Property

    ''' <summary>
    ''' Empty body, so calling it through this class leaves the bindings unchanged.
    ''' </summary>
    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Overloads Sub ResetBindings()
    End Sub

#End Region

#Region "Font Unused Property Placeholder"

    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Event FontChanged As FontChangedEventHandler

    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Protected Overloads Sub OnFontChanged(ByVal e As System.EventArgs)
    End Sub

    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Overloads Sub ResetFont()
    End Sub


    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
    Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shared ReadOnly Property DefaultFont() As System.Drawing.Font
      Get
        ' Shared: returns the Control class default font.
        Return System.Windows.Forms.Control.DefaultFont
      End Get
    End Property

    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
    Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Font() As System.Drawing.Font
      Get
        ' Reads the base font. The setter discards the value, and the printing fonts come from the
        ' separate header, footer and page-number properties.
        Return MyBase.Font
      End Get
      Set(ByVal Value As System.Drawing.Font)

      End Set
    End Property

    ''' <summary>
    ''' In this control the Font property is pratically ignored. This property is
    ''' useful to eliminate the Font property from control object's inspectors.
    ''' </summary>
    ''' <remarks>In this control the Font property is pratically ignored. This property is 
    ''' useful to eliminate the Font property from control object's inspectors.
    ''' </remarks>
    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
    Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Protected Overloads Property FontHeight() As Integer
      Get
        ' Returns the base height. Assigned values are discarded.
        Return MyBase.FontHeight
      End Get
      Set(ByVal Value As Integer)

      End Set
    End Property

#End Region

#Region "ForeColor Unused Property Placeholder"

    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Event ForeColorChanged As ForeColorChangedEventHandler

    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Protected Overloads Sub OnForeColorChanged(ByVal e As System.EventArgs)
    End Sub

    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Overloads Sub ResetForeColor()
    End Sub

    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
    Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shared ReadOnly Property DefaultForeColor() As System.Drawing.Color
      Get
        ' Shared: returns the Control class default fore color.
        Return System.Windows.Forms.Control.DefaultForeColor
      End Get
    End Property

    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
    Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property ForeColor() As System.Drawing.Color
      Get
        ' Reads the base color. Assignments are ignored.
        Return MyBase.ForeColor
      End Get
      Set(ByVal Value As System.Drawing.Color)
      End Set
    End Property
#End Region

#Region "Padding Unused Property Placeholder"
    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Event PaddingChanged As PaddingChangedEventHandler

    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Protected Overloads Sub OnPaddingChanged(ByVal e As System.EventArgs)
    End Sub

    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
    Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Protected Shadows ReadOnly Property DefaultPadding() As System.Windows.Forms.Padding
      Get
        ' Shadows the base member and returns the same base value.
        Return MyBase.DefaultPadding
      End Get
    End Property

    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
    Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Padding() As System.Windows.Forms.Padding
      Get
        ' Reads the base padding. The setter discards the value.
        Return MyBase.Padding
      End Get
      Set(ByVal Value As System.Windows.Forms.Padding)
      End Set
    End Property
#End Region

#Region "Scroll Unused Property Placeholder"
    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Event Scroll As ScrollEventHandler

    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Protected Overloads Sub OnScroll(ByVal se As System.Windows.Forms.ScrollEventArgs)

    End Sub

    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Protected Sub AdjustFormScrollbars(ByVal displayScrollbars As Boolean)

    End Sub

    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Protected Function GetScrollState(ByVal bit As Integer) As Boolean
      ' Forwards the bit query to the base scroll state unchanged.
      Return MyBase.GetScrollState(bit)
    End Function

    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Sub ScrollControlIntoView(ByVal activeControl As System.Windows.Forms.Control)
    End Sub
#End Region

#End Region


  End Class
End Namespace
