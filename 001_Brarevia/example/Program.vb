' A host program for the PrintPreview control: a form with the control docked in it, a source
' control filled from a file, and DocumentPreview on it (DocumentPrint when "print" is given).
' Usage: Example.exe KIND [FILE] [print]
' KIND: listbox, checkedlistbox, listview, treeview, datagrid, datagridview, richtextbox,
' image (FILE is an image file) or form (this form itself, no FILE).
' Cells are tab-separated; for grids and list views the first line holds the column headers,
' for a checked list box a second cell "x" checks the item, and for a tree leading tabs give
' the level.
Module Program

    <STAThread>
    Sub Main(ByVal args As String())
        Application.Run(New ExampleForm(args))
    End Sub

End Module

Public Class ExampleForm
    Inherits Form

    Private ReadOnly _preview As New Brarevia.NetPrint.PrintPreview()
    Private ReadOnly _source As Object
    Private ReadOnly _print As Boolean

    Public Sub New(ByVal args As String())
        Text = "PrintPreview example"
        Size = New Size(1000, 700)
        _print = Array.IndexOf(args, "print") >= 0
        _preview.Dock = DockStyle.Fill
        Controls.Add(_preview)
        If args(0) = "form" Then
            _source = Me
            Return
        End If
        _source = CreateSource(args(0), args(1))
        If TypeOf _source Is Control Then
            CType(_source, Control).Dock = DockStyle.Left
            CType(_source, Control).Width = 300
            Controls.Add(CType(_source, Control))
        End If
    End Sub

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        MyBase.OnShown(e)
        If _print Then
            _preview.DocumentPrint(_source)
        Else
            _preview.DocumentPreview(_source)
        End If
    End Sub

    Private Shared Function CreateSource(ByVal kind As String, ByVal path As String) As Object
        If kind = "image" Then Return Image.FromFile(path)
        If kind = "richtextbox" Then Return New RichTextBox With {.Text = File.ReadAllText(path)}
        Dim lines As String() = File.ReadAllLines(path)
        Select Case kind
            Case "listbox"
                Dim list As New ListBox()
                list.Items.AddRange(lines)
                Return list
            Case "checkedlistbox"
                Dim list As New CheckedListBox()
                For Each line As String In lines
                    Dim cells As String() = line.Split(ControlChars.Tab)
                    list.Items.Add(cells(0), cells.Length > 1 AndAlso cells(1) = "x")
                Next
                Return list
            Case "treeview"
                Dim tree As New TreeView()
                Dim parents As New List(Of TreeNodeCollection) From {tree.Nodes}
                For Each line As String In lines
                    Dim text As String = line.TrimStart(ControlChars.Tab)
                    Dim level As Integer = Math.Min(line.Length - text.Length, parents.Count - 1)
                    parents.RemoveRange(level + 1, parents.Count - level - 1)
                    parents.Add(parents(level).Add(text).Nodes)
                Next
                tree.ExpandAll()
                Return tree
            Case "listview"
                Dim view As New ListView With {.View = System.Windows.Forms.View.Details, .GridLines = True}
                For Each header As String In lines(0).Split(ControlChars.Tab)
                    view.Columns.Add(header, 120)
                Next
                For Each line As String In lines.Skip(1)
                    view.Items.Add(New ListViewItem(line.Split(ControlChars.Tab)))
                Next
                Return view
        End Select
        Dim table As New DataTable("Data")
        For Each header As String In lines(0).Split(ControlChars.Tab)
            table.Columns.Add(header)
        Next
        For Each line As String In lines.Skip(1)
            table.Rows.Add(line.Split(ControlChars.Tab))
        Next
        If kind = "datagridview" Then
            Return New DataGridView With {.DataSource = table}
        End If
        Dim data As New DataSet()
        data.Tables.Add(table)
        Dim grid As New DataGrid()
        grid.SetDataBinding(data, "Data")
        Return grid
    End Function

End Class
