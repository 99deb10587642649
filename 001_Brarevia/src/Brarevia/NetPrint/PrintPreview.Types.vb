' This partial class hides UserControl members that make no sense on a print preview, and declares
' the enums and native structures the control works with. Each scroll and validation member is
' redeclared with Shadows and marked hidden from the designer, the property grid and IntelliSense.
' Getters pass through to the base class, while setters and the scroll methods discard their
' input. Public enums let callers choose the control kind to print, where headers, footers and
' page numbers go, and which preview caption to localize. Private structures and enums hold native
' text-range layouts, cell alignment bits, image display modes, column kinds and grid border
' styles.
#Region " Imports "

Imports System
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.ComponentModel.Design.Serialization
Imports Microsoft.VisualBasic

Imports System.Drawing.Text
Imports System.Windows.Forms

#End Region

Namespace Brarevia.NetPrint

Partial Public Class PrintPreview
    Inherits System.Windows.Forms.UserControl

#Region " Events "

#Region " Delegates "

    'Events delegates
    Public Delegate Sub PrintPageEventHandler(ByVal e As PrintPageEventArgs)
    ''' <summary>
    ''' Takes only the event data, with no sender argument, unlike the standard handler shape used
    ''' by the shadowed delegates below.
    ''' </summary>
    Public Delegate Sub BeginPrintEventHandler(ByVal e As PrintEventArgs)
    Public Delegate Sub EndPrintEventHandler(ByVal e As PrintEventArgs)
    ''' <summary>
    ''' Shadows reuses a name declared by the base class, and EditorBrowsable Never keeps the
    ''' delegate out of IntelliSense for code in other assemblies.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Shadows Delegate Sub BackColorChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Shadows Delegate Sub ForeColorChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Shadows Delegate Sub FontChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Shadows Delegate Sub ScrollEventHandler(ByVal sender As Object, ByVal e As ScrollEventArgs)
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Shadows Delegate Sub BackgroundImageChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Shadows Delegate Sub BackgroundImageLayoutChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Shadows Delegate Sub AutoSizeChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Shadows Delegate Sub PaddingChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Shadows Delegate Sub AutoValidateChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Shadows Delegate Sub CausesValidationChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Shadows Delegate Sub ValidatedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Shadows Delegate Sub ValidatingEventHandler(ByVal sender As Object, ByVal e As CancelEventArgs)
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Shadows Delegate Sub BindingContextChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)

#End Region

    'Events declaration

    <EditorBrowsable(EditorBrowsableState.Never)> _
           Public Shadows Event AutoValidateChanged As AutoValidateChangedEventHandler
    <EditorBrowsable(EditorBrowsableState.Never)> _
           Public Shadows Event CausesValidationChanged As CausesValidationChangedEventHandler
    <EditorBrowsable(EditorBrowsableState.Never)> _
           Public Shadows Event Validated As ValidatedEventHandler
    <EditorBrowsable(EditorBrowsableState.Never)> _
           Public Shadows Event Validating As ValidatingEventHandler

#End Region

#Region " Hidden scroll members "

    ''' <summary>
    ''' Shadows is not Overrides, so only calls made through a PrintPreview reference reach this
    ''' version, and base-class code still calls its own method. The local Point is never assigned,
    ''' so the result is always (0,0).
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Protected Shadows Function ScrollToControl(ByVal activeControl As System.Windows.Forms.Control) As Point
        Dim scrollPoint As Point
        Return scrollPoint
    End Function

    ''' <summary>
    ''' The empty body means that calling this through a PrintPreview reference changes no scroll
    ''' margin.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Shadows Sub SetAutoScrollMargin(ByVal x As Integer, ByVal y As Integer)

    End Sub

    ''' <summary>
    ''' Same as above: a call made through this type leaves the scroll state bits untouched.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Protected Shadows Sub SetScrollState(ByVal bit As Integer, ByVal value As Boolean)

    End Sub

    ''' <summary>
    ''' Reading gives the base value, but writing is discarded, so setting True and reading back
    ''' still returns the base value (False by default for a UserControl).
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
     Browsable(False)> _
    Public Shadows Property AutoScroll() As Boolean
        Get
            ' The base value is still reported so that code reading the property sees the real
            ' state.
            Return MyBase.AutoScroll
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    ''' <summary>
    ''' Values written here are dropped, so the margin can only be what the base class already
    ''' holds.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never), _
     Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property AutoScrollMargin() As Size
        Get
            Return MyBase.AutoScrollMargin
        End Get
        Set(ByVal value As Size)
        End Set
    End Property

    ''' <summary>
    ''' A minimum scroll size assigned through this property is ignored, so no scrollbars appear
    ''' because of it.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
     Browsable(False), _
     EditorBrowsable(EditorBrowsableState.Never)> _
    Public Shadows Property AutoScrollMinSize() As Size
        Get
            Return MyBase.AutoScrollMinSize
        End Get
        Set(ByVal value As Size)
        End Set
    End Property

    ''' <summary>
    ''' The setter is empty, so the offset stays at whatever the base class holds.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
     EditorBrowsable(EditorBrowsableState.Never), _
     Browsable(False)> _
    Public Shadows Property AutoScrollOffset() As Point
        Get
            Return MyBase.AutoScrollOffset
        End Get
        Set(ByVal value As Point)
        End Set
    End Property

    ''' <summary>
    ''' Assigning a position here does not scroll the control, and the getter still reports the base
    ''' position.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
     Browsable(False), _
     EditorBrowsable(EditorBrowsableState.Never)> _
    Public Shadows Property AutoScrollPosition() As Point
        Get
            Return MyBase.AutoScrollPosition
        End Get
        Set(ByVal value As Point)
        End Set
    End Property

    ''' <summary>
    ''' Read-only pass-through that is hidden from the designer but still returns the base object.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
     EditorBrowsable(EditorBrowsableState.Never), _
     Browsable(False)> _
    Public Shadows ReadOnly Property HorizontalScroll() As HScrollProperties
        Get
            ' The returned object belongs to the base class, so changes made through it still
            ' affect the real horizontal scrollbar.
            Return MyBase.HorizontalScroll
        End Get
    End Property

    ''' <summary>
    ''' Protected, so only derived classes see it, and they cannot turn the horizontal bar on
    ''' through this setter.
    ''' </summary>
    <Browsable(False), _
     EditorBrowsable(EditorBrowsableState.Never), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Protected Shadows Property HScroll() As Boolean
        Get
            Return MyBase.HScroll
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    ''' <summary>
    ''' Read-only pass-through, hidden from the designer, that mirrors HorizontalScroll for the
    ''' vertical bar.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
     Browsable(False)> _
    Public Shadows ReadOnly Property VerticalScroll() As VScrollProperties
        Get
            ' As with HorizontalScroll, the object comes from the base class, so edits through it
            ' act on the real vertical scrollbar.
            Return MyBase.VerticalScroll
        End Get
    End Property

    ''' <summary>
    ''' Protected and hidden, with an empty setter, so derived classes cannot turn the vertical bar
    ''' on through it.
    ''' </summary>
    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
     EditorBrowsable(EditorBrowsableState.Never)> _
    Protected Shadows Property VScroll() As Boolean
        Get
            Return MyBase.VScroll
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

#End Region

#Region " Events "


    'OnAutoValidateChanged event method
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Protected Overrides Sub OnAutoValidateChanged(ByVal e As EventArgs)

    End Sub

    'OnCausesValidationChanged event
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Protected Overrides Sub OnCausesValidationChanged(ByVal e As EventArgs)

    End Sub

    'OnValidated  event method
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Protected Overrides Sub OnValidated(ByVal e As EventArgs)

    End Sub

    'OnValidating  event method
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Protected Overrides Sub OnValidating(ByVal e As CancelEventArgs)

    End Sub

    'ValidateChildren   event method
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Shadows Function ValidateChildren() As Boolean

        ' Assigning to the function name sets the return value, which is the base result of
        ' validating the child controls.
        ValidateChildren = MyBase.ValidateChildren()

    End Function

    'ValidateChildren   event method
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Shadows Function ValidateChildren(ByVal validationConstraints As ValidationConstraints) As Boolean

        ' Passes the constraints straight to the base, so the result is filtered the same way it
        ' would be without this shadow.
        ValidateChildren = MyBase.ValidateChildren(validationConstraints)

    End Function


    'Validate   event method
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Shadows Function Validate() As Boolean

        ' Returns the base result unchanged, so Shadows here only hides the member from tooling.
        Validate = MyBase.Validate()

    End Function

    'Validate   event method
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Shadows Function Validate(ByVal checkAutoValidate As Boolean) As Boolean

        ' The checkAutoValidate flag goes straight to the base call.
        Validate = MyBase.Validate(checkAutoValidate)

    End Function

    ''' <summary>
    ''' Writes are discarded, so the validation mode stays at the base value.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
     Browsable(False)> _
    Public Shadows Property AutoValidate() As System.Windows.Forms.AutoValidate
        Get
            ' Reports the base mode, so a caller that tries to change it can detect that nothing
            ' changed.
            Return MyBase.AutoValidate
        End Get
        Set(ByVal value As System.Windows.Forms.AutoValidate)
        End Set
    End Property

    ''' <summary>
    ''' The setter is empty, so CausesValidation cannot be switched off through a PrintPreview
    ''' reference.
    ''' </summary>
    <Browsable(False), _
     EditorBrowsable(EditorBrowsableState.Never), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property CausesValidation() As Boolean
        Get
            ' The base value is returned unchanged.
            Return MyBase.CausesValidation
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property


#End Region


#Region " Define public enums "

''' <summary>
''' Negative means unsupported, and the supported kinds run 0 to 8 with no gaps.
''' </summary>
<Description("Constants values that define the type of control to print or preview")> _
Public Enum ControlTypeEnum As Integer
    ''' <summary>
    ''' Because -1 is used here, a field of this type that is never assigned reads as 0, which is
    ''' ctCheckedListBox and not ctUnsupported.
    ''' </summary>
    <Description("The control is invalid or not supported")> _
    ctUnsupported = -1
    <Description("The control is of type System.Windows.Forms.CheckedListBox")> _
    ctCheckedListBox = 0
    <Description("The control is of type System.Windows.Forms.DataGrid")> _
    ctDataGrid = 1
    <Description("The control is of type System.Windows.Forms.DataGridView")> _
    ctDataGridView = 2
    <Description("The control is of type System.Windows.Forms.Form")> _
    ctForm = 3
    ''' <summary>
    ''' This is the only member whose described type is a drawing image and not a Windows Forms
    ''' control.
    ''' </summary>
    <Description("The control is of type System.Drawing.Image")> _
    ctImage = 4
    <Description("The control is of type System.Windows.Forms.ListBox")> _
    ctListBox = 5
    <Description("The control is of type System.Windows.Forms.ListView")> _
    ctListView = 6
    <Description("The control is of type System.Windows.Forms.TreeView")> _
    ctTreeView = 7
    <Description("The control is of type System.Windows.Forms.RichTextBox")> _
    ctRichTextBox = 8
End Enum

''' <summary>
''' Has no Description on the type itself, unlike the other public enums; the values 0 to 2 run left
''' to right.
''' </summary>
Public Enum HeaderFooterPositionEnum As Integer
    <Description("Align Left")> _
    hfpLeft = 0
    <Description("Align Center")> _
    hfpCenter = 1
    <Description("Align Right")> _
    hfpRight = 2
End Enum

''' <summary>
''' The top positions are 0 to 2 and the bottom ones 3 to 5. Dividing by 3 gives the row and taking
''' the value Mod 3 gives the column. For example, pnpBottomRight = 5 gives 5 \ 3 = 1 (bottom) and 5
''' Mod 3 = 2, which equals hfpRight.
''' </summary>
<Description("Constants values for alignments of page number position")> _
Public Enum PageNumberPositionEnum As Integer
    <Description("Align at Top Left")> _
    pnpTopLeft = 0
    <Description("Align at Top Center")> _
    pnpTopCenter = 1
    <Description("Align at Top Right")> _
    pnpTopRight = 2
    <Description("Align at Bottom Left")> _
    pnpBottomLeft = 3
    <Description("Align at Bottom Center")> _
    pnpBottomCenter = 4
    <Description("Aligh at Bottom Right")> _
    pnpBottomRight = 5
End Enum

''' <summary>
''' The values run from 0 to 14 with no gaps, one for each preview caption.
''' </summary>
<Description("Constants values used by Localize method for wich change text")> _
Public Enum PreviewTextEnum As Integer
    <Description("Text for Print button (default is ""Print"")")> _
    plePrint = 0
    <Description("Text for Page button (default is ""Page"")")> _
    plePage = 1
    <Description("Text for Zoom Previous button (default is ""Zoom -"")")> _
    pleZoomPrevious = 2
    <Description("Text for Zoom Next button (default is ""Zoom +"")")> _
    pleZoomNext = 3
    <Description("Text for One Page button (default is ""One Page"")")> _
    pleOnePage = 4
    <Description("Text for Multiple Pages button (default is ""Multiple Page"")")> _
    pleMultiplePages = 5
    <Description("Text for Two Pages button (default is ""Two Pages"")")> _
    pleTwoPages = 6
    <Description("Text for Three Pages button (default is ""Three Pages"")")> _
    pleThreePages = 7
    <Description("Text for Four Pages button (default is ""Four Pages"")")> _
    pleFourPages = 8
    <Description("Text for Six Pages button (default is ""Six Pages"")")> _
    pleSixPages = 9
    <Description("Text for First Page button (default is ""First Page"")")> _
    pleFirstPage = 10
    <Description("Text for Previous Page button (default is ""Previous Page"")")> _
    plePreviousPage = 11
    <Description("Text for Next Page button (default is ""Next Page"")")> _
    pleNextPage = 12
    <Description("Text for Last Page button (default is ""Last Page"")")> _
    pleLastPage = 13
    ''' <summary>
    ''' With page 3 of 10, the default text becomes "Page 3 of 10". %Page% is a prefix of %Pages%,
    ''' so a plain replace of %Page% alone would also change the start of %Pages%.
    ''' </summary>
    <Description("Text for Page X of Y (default is ""Page %Page% of %Pages%""; use %Page% keyword for current page number and %Pages% keyword for total pages number)")> _
    plePagesText = 14
End Enum

#End Region

#Region " Private types "

    ''' <summary>
    ''' The fields are laid out in declaration order, following the Win32 FORMATRANGE order of hdc,
    ''' hdcTarget, rc, rcPage and chrg, so reordering them changes the native layout.
    ''' </summary>
    Private Structure FormatRange
        ''' <summary>
        ''' The device context that the text is drawn into.
        ''' </summary>
        Public DeviceHandle As IntPtr
        ''' <summary>
        ''' The device context used for measuring the text, which can differ from the one drawn on.
        ''' </summary>
        Public TargetDeviceHandle As IntPtr
        ''' <summary>
        ''' The area inside the page where the text is placed.
        ''' </summary>
        Public RenderArea As NativeRect
        ''' <summary>
        ''' The full page bounds, given as edges and not as a size.
        ''' </summary>
        Public PageArea As NativeRect
        ''' <summary>
        ''' Nested last, so the layout of CharRange is part of the layout of FormatRange.
        ''' </summary>
        Public CharacterRange As CharRange
    End Structure

    ''' <summary>
    ''' Stores four edges, like Win32 RECT, whereas System.Drawing.Rectangle stores a width and a
    ''' height. A box at x=10 with width 100 becomes Left=10 and Right=110.
    ''' </summary>
    Private Structure NativeRect
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    ''' <summary>
    ''' Each value is a single bit, and each row sits four bits above the one before it: top is 1,
    ''' 2, 4, middle is 16, 32, 64 and bottom is 256, 512, 1024. These numbers equal
    ''' DataGridViewContentAlignment, so casting between the two keeps the meaning. Masking with 112
    ''' tests the middle row: MiddleCenter is 32, and 32 And 112 is not zero.
    ''' </summary>
    Private Enum CellAlignment As Integer
        None = 0
        TopLeft = 1
        TopCenter = 2
        TopRight = 4
        MiddleLeft = 16
        MiddleCenter = 32
        MiddleRight = 64
        BottomLeft = 256
        BottomCenter = 512
        BottomRight = 1024
    End Enum

    ''' <summary>
    ''' NotSet is 0, so an uninitialized field of this type reads as NotSet.
    ''' </summary>
    Private Enum DisplayMode As Integer
        NotSet = 0
        Normal = 1
        Stretch = 2
        Zoom = 3
    End Enum

    ''' <summary>
    ''' The values run from 0 to 7 and name the cell kinds found in grid columns, plus list items
    ''' and tree nodes.
    ''' </summary>
    Private Enum ColumnKind As Integer
        TextBox = 0
        ComboBox = 1
        CheckBox = 2
        ListItem = 3
        Button = 4
        Image = 5
        Link = 6
        TreeNode = 7
    End Enum

    ''' <summary>
    ''' The values are not flags and are not in name order. A field that is never assigned reads as
    ''' All (0), and Vertical Or Horizontal gives 3, which is Horizontal and not All.
    ''' </summary>
    Private Enum GridBorder As Integer
        All = 0
        Horizontal = 3
        None = 1
        Vertical = 2
    End Enum

    ''' <summary>
    ''' Two Integers for the first and last character positions of the range, in this order.
    ''' </summary>
    Private Structure CharRange
        Public First As Integer
        Public Last As Integer
    End Structure

#End Region


End Class


End Namespace
