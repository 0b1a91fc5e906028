' Stand-in for FarPoint Spread for Windows Forms (FarPoint.Win.Spread): only what fMain calls.
' A SheetView keeps its cells in a DataGridView; FpSpread shows the grid of its first sheet and
' raises Change when the user (not the code) changes a cell.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports FarPoint.Win.Spread.CellType

Namespace FarPoint.Win.Spread

    Public Enum ScrollBarPolicy
        AsNeeded    ' the DataGridView's own behaviour
    End Enum

    Public Enum CellHorizontalAlignment
        General
        Center
    End Enum

    Public Class ChangeEventArgs
        Inherits EventArgs
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer

        Public Sub New(intRow As Integer, intColumn As Integer)
            Row = intRow
            Column = intColumn
        End Sub
    End Class

    Public Class FpSpread
        Inherits UserControl
        Implements ISupportInitialize

        Public Event Change(sender As Object, e As ChangeEventArgs)
        Public ReadOnly Property Sheets As New SheetViewCollection(Me)
        ''' <summary>
        ''' Stored and never applied in this stub, so the grid keeps its own scroll bars; in
        ''' FarPoint Spread this policy decides when the scroll bars are shown.
        ''' </summary>
        Public Property HorizontalScrollBarPolicy As ScrollBarPolicy
        Public Property VerticalScrollBarPolicy As ScrollBarPolicy

        ''' <summary>
        ''' Always the first sheet here; FarPoint Spread returns the sheet selected by
        ''' ActiveSheetIndex.
        ''' </summary>
        Public ReadOnly Property ActiveSheet As SheetView
            Get
                Return Sheets(0)
            End Get
        End Property

        Friend Sub ShowSheet(objSheet As SheetView)
            Controls.Add(objSheet.Grid)
            AddHandler objSheet.UserChange, AddressOf OnUserChange
        End Sub

        Private Sub OnUserChange(intRow As Integer, intColumn As Integer)
            RaiseEvent Change(Me, New ChangeEventArgs(intRow, intColumn))
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class SheetViewCollection
        Private ReadOnly objSpread As FpSpread
        Private ReadOnly lstSheets As New List(Of SheetView)

        Friend Sub New(objSpread As FpSpread)
            Me.objSpread = objSpread
        End Sub

        Default Public ReadOnly Property Item(intIndex As Integer) As SheetView
            Get
                Return lstSheets(intIndex)
            End Get
        End Property

        ''' <summary>
        ''' Only the first sheet ever added is placed on the control, and no sheet tabs are drawn;
        ''' FarPoint Spread lets the user switch between all its sheets.
        ''' </summary>
        Public Sub AddRange(arrSheets As SheetView())
            For Each objSheet In arrSheets
                lstSheets.Add(objSheet)
                If lstSheets.Count = 1 Then objSpread.ShowSheet(objSheet)
            Next
        End Sub
    End Class

    Public Class SheetView
        Implements ISupportInitialize

        Friend WithEvents Grid As New DataGridView With {.Dock = DockStyle.Fill, .BorderStyle = BorderStyle.None,
            .AllowUserToAddRows = False, .AllowUserToDeleteRows = False}
        Friend Event UserChange(intRow As Integer, intColumn As Integer)

        Public Property SheetName As String
        Public ReadOnly Property ColumnHeader As New ColumnHeader(Grid)
        Public ReadOnly Property Columns As New ColumnCollection(Grid)

        Public Sub Reset()
            Grid.Columns.Clear()
        End Sub

        Public Property ColumnCount As Integer
            Get
                Return Grid.ColumnCount
            End Get
            Set(value As Integer)
                ' Plain columns, so that a column's CellType can change its cell template.
                Do While Grid.ColumnCount < value
                    Grid.Columns.Add(New DataGridViewColumn(New DataGridViewTextBoxCell))
                Loop
                If Grid.ColumnCount > value Then Grid.ColumnCount = value
            End Set
        End Property

        Public Property RowCount As Integer
            Get
                Return Grid.RowCount
            End Get
            Set(value As Integer)
                Grid.RowCount = value
            End Set
        End Property

        ' Rows up to the last one holding a value (hidden columns included).
        Public ReadOnly Property NonEmptyRowCount As Integer
            Get
                For intRow = Grid.RowCount - 1 To 0 Step -1
                    For intColumn = 0 To Grid.ColumnCount - 1
                        If GetText(intRow, intColumn) <> "" Then Return intRow + 1
                    Next
                Next
                Return 0
            End Get
        End Property

        Public ReadOnly Property NonEmptyColumnCount As Integer
            Get
                For intColumn = Grid.ColumnCount - 1 To 0 Step -1
                    For intRow = 0 To Grid.RowCount - 1
                        If GetText(intRow, intColumn) <> "" Then Return intColumn + 1
                    Next
                Next
                Return 0
            End Get
        End Property

        Public ReadOnly Property Cells(intRow As Integer, intColumn As Integer, intRow2 As Integer, intColumn2 As Integer) As Cell
            Get
                Return New Cell(Grid, intRow, intColumn, intRow2, intColumn2)
            End Get
        End Property

        ' The text the grid shows: an enum value gives its name, a Boolean or a check box "True"/"False".
        Public Function GetText(intRow As Integer, intColumn As Integer) As String
            Dim objCell = Grid(intColumn, intRow)
            Return TextOf(objCell, objCell.Value)
        End Function

        Public Sub SetText(intRow As Integer, intColumn As Integer, strText As String)
            SetValue(intRow, intColumn, strText)
        End Sub

        ' Writes the array from the given cell on, adding rows when it needs them.
        Public Sub SetArray(intRow As Integer, intColumn As Integer, arrValues As Object(,))
            If Grid.RowCount < intRow + arrValues.GetLength(0) Then Grid.RowCount = intRow + arrValues.GetLength(0)
            For intR = 0 To arrValues.GetUpperBound(0)
                For intC = 0 To arrValues.GetUpperBound(1)
                    SetValue(intRow + intR, intColumn + intC, arrValues(intR, intC))
                Next
            Next
        End Sub

        ''' <summary>
        ''' blnShowIndicator is ignored here; FarPoint Spread uses it to decide whether the column
        ''' header shows a sort indicator.
        ''' </summary>
        Public Sub SortRows(intColumn As Integer, blnAscending As Boolean, blnShowIndicator As Boolean)
            Grid.Sort(Grid.Columns(intColumn), If(blnAscending, ListSortDirection.Ascending, ListSortDirection.Descending))
        End Sub

        ' A cell's Tag keeps the text the sheet knows, so a write from the code raises no Change. An
        ' open edit is ended first, else its end would write the edited value over this one.
        Private Sub SetValue(intRow As Integer, intColumn As Integer, objValue As Object)
            If Grid.IsCurrentCellInEditMode Then Grid.EndEdit()
            Dim objCell = Grid(intColumn, intRow)
            If objValue IsNot Nothing AndAlso TypeOf objCell Is DataGridViewCheckBoxCell Then objValue = Ticked(objValue)
            objCell.Tag = TextOf(objCell, objValue)
            objCell.Value = objValue
        End Sub

        Private Shared Function TextOf(objCell As DataGridViewCell, objValue As Object) As String
            If objValue Is Nothing Then Return ""
            If TypeOf objCell Is DataGridViewCheckBoxCell Then Return Ticked(objValue).ToString()
            Return objValue.ToString()
        End Function

        ' A check box reads True, -1 and 1 as ticked.
        Private Shared Function Ticked(objValue As Object) As Boolean
            Return {"TRUE", "-1", "1"}.Contains(UCase(CStr(objValue)))
        End Function

        ' Mono's grid keeps a clicked tick in the editor until the user leaves the cell: commit it at once.
        Private Sub Grid_Ticked(sender As Object, e As EventArgs) Handles Grid.CellContentClick, Grid.KeyUp
            If TypeOf Grid.CurrentCell Is DataGridViewCheckBoxCell AndAlso Grid.IsCurrentCellInEditMode Then Grid.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End Sub

        ' Mono's grid writes the value again whenever an edit ends: only a new text is a change.
        Private Sub Grid_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles Grid.CellValueChanged
            If e.RowIndex < 0 Then Return
            Dim objCell = Grid(e.ColumnIndex, e.RowIndex)
            If GetText(e.RowIndex, e.ColumnIndex) = CStr(objCell.Tag) Then Return
            objCell.Tag = GetText(e.RowIndex, e.ColumnIndex)
            RaiseEvent UserChange(e.RowIndex, e.ColumnIndex)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class ColumnHeader
        Private ReadOnly objGrid As DataGridView

        Friend Sub New(objGrid As DataGridView)
            Me.objGrid = objGrid
        End Sub

        Public ReadOnly Property Cells(intRow As Integer, intColumn As Integer) As HeaderCell
            Get
                Return New HeaderCell(objGrid.Columns(intColumn).HeaderCell)
            End Get
        End Property
    End Class

    Public Class HeaderCell
        Private ReadOnly objHeader As DataGridViewColumnHeaderCell

        Friend Sub New(objHeader As DataGridViewColumnHeaderCell)
            Me.objHeader = objHeader
        End Sub

        Public WriteOnly Property Text As String
            Set(value As String)
                objHeader.Value = value
            End Set
        End Property

        Public WriteOnly Property HorizontalAlignment As CellHorizontalAlignment
            Set(value As CellHorizontalAlignment)
                objHeader.Style.Alignment = Alignment(value)
            End Set
        End Property
    End Class

    Public Class ColumnCollection
        Private ReadOnly objGrid As DataGridView

        Friend Sub New(objGrid As DataGridView)
            Me.objGrid = objGrid
        End Sub

        Default Public ReadOnly Property Item(intIndex As Integer) As Column
            Get
                Return New Column(objGrid.Columns(intIndex))
            End Get
        End Property
    End Class

    Public Class Column
        Private ReadOnly objColumn As DataGridViewColumn

        Friend Sub New(objColumn As DataGridViewColumn)
            Me.objColumn = objColumn
        End Sub

        Public Property Width As Integer
            Get
                Return objColumn.Width
            End Get
            Set(value As Integer)
                objColumn.Width = value
            End Set
        End Property

        Public WriteOnly Property Visible As Boolean
            Set(value As Boolean)
                objColumn.Visible = value
            End Set
        End Property

        ' Rows made after this get check boxes (fMain sets it on the empty sheet).
        Public WriteOnly Property CellType As CheckBoxCellType
            Set(value As CheckBoxCellType)
                ' The CheckBoxCellType passed in is not read, and cells already made keep their
                ' old type; in FarPoint Spread a column's cell type also applies to its existing
                ' cells.
                objColumn.CellTemplate = New DataGridViewCheckBoxCell
            End Set
        End Property

        Public WriteOnly Property HorizontalAlignment As CellHorizontalAlignment
            Set(value As CellHorizontalAlignment)
                objColumn.DefaultCellStyle.Alignment = Alignment(value)
            End Set
        End Property

        Public WriteOnly Property AllowAutoSort As Boolean
            Set(value As Boolean)
                objColumn.SortMode = If(value, DataGridViewColumnSortMode.Automatic, DataGridViewColumnSortMode.NotSortable)
            End Set
        End Property
    End Class

    ' A block of cells, from (row, column) to (row2, column2).
    Public Class Cell
        Private ReadOnly lstCells As New List(Of DataGridViewCell)

        Friend Sub New(objGrid As DataGridView, intRow As Integer, intColumn As Integer, intRow2 As Integer, intColumn2 As Integer)
            For intR = intRow To intRow2
                For intC = intColumn To intColumn2
                    lstCells.Add(objGrid(intC, intR))
                Next
            Next
        End Sub

        Public WriteOnly Property Locked As Boolean
            Set(value As Boolean)
                lstCells.ForEach(Sub(objCell) objCell.ReadOnly = value)
            End Set
        End Property

        ' Mono's grid does not repaint a cell whose style changes: invalidate it here.
        Public WriteOnly Property BackColor As Color
            Set(value As Color)
                lstCells.ForEach(Sub(objCell)
                                     objCell.Style.BackColor = value
                                     objCell.DataGridView.InvalidateCell(objCell)
                                 End Sub)
            End Set
        End Property
    End Class

    Module mAlignment
        Friend Function Alignment(enAlignment As CellHorizontalAlignment) As DataGridViewContentAlignment
            Return If(enAlignment = CellHorizontalAlignment.Center, DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.NotSet)
        End Function
    End Module

End Namespace

Namespace FarPoint.Win.Spread.CellType

    Public Class CheckBoxCellType
    End Class

End Namespace
