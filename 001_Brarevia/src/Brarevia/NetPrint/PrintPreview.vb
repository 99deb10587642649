' Declares the state, constants and Win32 interop for a Windows Forms user control whose fields
' describe paged printing of another control: header, footer and page-number styling, margins,
' page counts and the current row, column and character position. Options are kept as private
' fields with defaults, and the fonts are built when each instance is created. The GDI and user32
' imports give access to native drawing and to messages sent to a window handle. Both constructors
' run the designer initialisation. Dispose releases the designer component list before the base
' control.
Option Strict Off

Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices

Namespace Brarevia.NetPrint
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<DefaultProperty("DocumentName")> _
<DefaultEvent("BeginPrint")> _
<ToolboxBitmap(GetType(PrintPreview), "NetPrint.bmp")> _
Partial Public Class PrintPreview
	Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

	'Required by the Windows.Forms Form Designer
	Private _components As System.ComponentModel.IContainer

#End Region

#Region "Consts"
    Private Const BufferSize As Integer = 1024
    ''' <summary>
    ''' A twip is 1/1440 inch, so a 0.5 inch offset is 720 twips on either axis.
    ''' </summary>
    Private Const TwipsPerInchX As Single = 1440 '1440 twips per inch
    Private Const TwipsPerInchY As Single = 1440 '1440 twips per inch
    ''' <summary>
    ''' A message number for the SendMessage imports below. It is declared next to the one for the
    ''' FormatRange overload.
    ''' </summary>
    Private Const DisplayBandMessage As Integer = 1075
    Private Const FormatRangeMessage As Integer = 1081
#End Region

#Region "Common Declarations"
	Private _printDialogOpen As Boolean = False
	Private _currentCharPosition As Integer = 0
	Private _columnCount As Integer = 0
	Private _columnHeaderHeight As Integer = 0
	''' <summary>
	''' Typed as Object so it can hold whichever control is being printed. The _controlType field
	''' records which kind it is and starts out as unsupported.
	''' </summary>
	Private _contentControl As System.Object = Nothing
	Private _controlType As ControlTypeEnum = ControlTypeEnum.ctUnsupported
	Private _scrollOffsetX As Integer = 0
	Private _scrollOffsetY As Integer = 0
	Private _treeShiftLevel As Integer = 0
	Private _documentName As String = ""
	Private _headerLeftText As String = ""
	Private _headerRightText As String = ""
	Private _currentColumn As Integer = 0
	Private _currentRow As Integer = 0
	Private _pageCount As Integer = 0
	Private _showPageNumbers As Boolean = True
	Private _footerColor As System.Drawing.Color = System.Drawing.Color.Black
	''' <summary>
	''' The face name comes from a resource and the size is a Single point value. Each instance
	''' builds its own Font objects for the footer, header and page number.
	''' </summary>
	Private _footerFont As System.Drawing.Font = New System.Drawing.Font(My.Resources.PRINTPRE_C90, 8.25!)
	Private _footerHeight As Integer = 0
	Private _footerPosition As HeaderFooterPositionEnum = HeaderFooterPositionEnum.hfpCenter
	Private _footerText As String = My.Resources.PRINTPRE_C99
	Private _headerColor As System.Drawing.Color = System.Drawing.Color.Black
	Private _headerFont As System.Drawing.Font = New System.Drawing.Font(My.Resources.PRINTPRE_C90, 8.25!, FontStyle.Bold)
	Private _headerHeight As Integer = 0
	Private _headerPosition As HeaderFooterPositionEnum = HeaderFooterPositionEnum.hfpCenter
	Private _headerText As String = ""
	Private _rowAreaHeight As Integer = 0
	''' <summary>
	''' Printing Margins are in hundredths of an inch, so 45 on every side is 0.45 inch, which is
	''' 648 twips.
	''' </summary>
	Private _pageMargins As Margins = New Margins(45, 45, 45, 45)
	''' <summary>
	''' The page number starts at 1.
	''' </summary>
	Private _currentPageNumber As Integer = 1
	Private _pageNumberColor As System.Drawing.Color = System.Drawing.Color.Black
	Private _pageNumberFont As System.Drawing.Font = New System.Drawing.Font(My.Resources.PRINTPRE_C90, 8.25!)
	Private _pageNumberHeight As Integer = 0
	Private _pageNumberPosition As PageNumberPositionEnum = PageNumberPositionEnum.pnpBottomRight
	Private _pageNumberText As String = My.Resources.PRINTPRE_PAGE_FORMAT
	''' <summary>
	''' Both page counts start at one, which means a single page in each direction.
	''' </summary>
	Private _pagesAcross As Integer = 1
	Private _pagesDown As Integer = 1
	Private _printableWidth As Integer = 0
	Private _printFinished As Boolean = False
	Private _beginPrintRaised As Boolean = False
	Private _rowCount As Integer = 0
	Private _rowOffset As Integer = 0
	Private _dragStartX As Integer = 0
	Private _characterCount As Integer = 0
	Private _useExDialog As Boolean = True
#End Region

    ''' <summary>
    ''' Shadows hides the inherited constants of the same names, and EditorBrowsable Never keeps
    ''' them out of IntelliSense. Their values 1, 2, 4, 8 and 16 are distinct bits, so they can be
    ''' combined with Or.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Protected Shadows Const ScrollStateAutoScrolling As Integer = 1
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Protected Shadows Const ScrollStateFullDrag As Integer = 16
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Protected Shadows Const ScrollStateHScrollVisible As Integer = 2
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Protected Shadows Const ScrollStateUserHasScrolled As Integer = 8
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Protected Shadows Const ScrollStateVScrollVisible As Integer = 4

#Region "Standard Declarations..."
    Private Declare Function BitBlt Lib "gdi32.dll" (ByVal hDestDC As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hSrcDC As IntPtr, ByVal xSrc As Integer, ByVal ySrc As Integer, ByVal dwRop As Integer) As Integer
    Private Declare Function CreateCompatibleBitmap Lib "gdi32.dll" (ByVal hDC As IntPtr, ByVal nWidth As Integer, ByVal nHeight As Integer) As IntPtr
    Private Declare Function CreateCompatibleDC Lib "gdi32.dll" (ByVal hDC As IntPtr) As IntPtr
    Private Declare Function DeleteDC Lib "gdi32.dll" (ByVal hDC As IntPtr) As Integer
    Private Declare Function DeleteObject Lib "gdi32.dll" (ByVal hObject As IntPtr) As Integer
    Private Declare Function GetWindowDC Lib "user32.dll" (ByVal hWnd As IntPtr) As IntPtr
    Private Declare Function GetWindowRect Lib "user32.dll" (ByVal hwnd As IntPtr, ByRef lpRect As NativeRect) As Integer
    Private Declare Function ReleaseDC Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal hDC As IntPtr) As Integer
    Private Declare Function SelectObject Lib "gdi32.dll" (ByVal hDC As IntPtr, ByVal hObject As IntPtr) As IntPtr
    ''' <summary>
    ''' Declare Auto picks the ANSI or Unicode entry point. HandleRef keeps the owning object alive
    ''' until the native call returns. ByRef passes the structure's address so the receiver can read
    ''' or fill it.
    ''' </summary>
    Private Declare Auto Function SendMessage Lib "user32.dll" (ByVal hWnd As HandleRef, ByVal msg As Integer, ByVal wParam As Integer, ByRef lParam As NativeRect) As Integer
    Private Declare Auto Function SendMessage Lib "user32.dll" (ByVal hWnd As HandleRef, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As IntPtr) As Integer
    Private Declare Auto Function SendMessage Lib "user32.dll" (ByVal hWnd As HandleRef, ByVal msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Integer
    ''' <summary>
    ''' Same message call as the overloads above, but it passes a FormatRange structure by
    ''' reference.
    ''' </summary>
    Private Declare Auto Function SendMessage Lib "user32.dll" (ByVal hWnd As HandleRef, ByVal msg As Integer, ByVal wParam As Integer, ByRef lParam As FormatRange) As Integer
    Private Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Integer
#End Region

	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New(ByVal container As System.ComponentModel.IContainer)
		' MyClass.New runs this class's own parameterless constructor, so designer initialisation
		' happens before the control joins the container.
		MyClass.New()
		'Required for Windows.Forms Class Composition Designer support
		If Not (container Is Nothing) Then
			' Once added, the control is disposed along with the container. A Nothing container is
			' skipped.
			container.Add(Me)
		End If
	End Sub

	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()

		'This call is required by the Windows.Forms Form Designer.
		InitializeComponent()
    End Sub

    ''' <summary>
    ''' The upper bound is 14, so the array holds 15 strings. Being Shared, they are common to every
    ''' PrintPreview instance.
    ''' </summary>
    Private Shared _localizedTexts(14) As String

	'PrintPreview overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base control is disposed even if disposing the
        ' component list throws.
        Try
            ' Managed components are released only on an explicit Dispose, not during finalisation
            ' when disposing is False.
            If disposing Then
                If Not (_components Is Nothing) Then
                    _components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
End Namespace
