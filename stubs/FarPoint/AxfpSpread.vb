' Stand-in for the FarPoint Spread ActiveX wrapper AxFPUSpreadADO.AxfpSpread (FPS in fMappings
' and fCommonMappings): a DataGridView inside a Control, with only the members the two forms use.
' Cells are 1-based and row 0 is the column header. Col/Row address one cell; while BlockMode is
' True, Col..Col2 x Row..Row2 is the block that Lock, BackColor and TypeComboBoxList act on.
Imports System.ComponentModel
Imports System.Linq

Namespace AxFPUSpreadADO

    ''' <summary>
    ''' The cell in which the user picked a combo entry.
    ''' </summary>
    Public Class _DSpreadEvents_ComboSelChangeEvent
        Public col As Integer
        Public row As Integer

        Public Sub New(ByVal col As Integer, ByVal row As Integer)
            Me.col = col
            Me.row = row
        End Sub
    End Class

    Public Class AxfpSpread
        Inherits Control
        Implements ISupportInitialize

        ''' <summary>
        ''' Widths are in twips (UnitTypeTwips, the only unit the forms set): 15 twips a pixel.
        ''' </summary>
        Const TWIPS_PER_PIXEL As Double = 15

        Private WithEvents dgvGrid As New DataGridView
        Private WithEvents cboEdit As New ComboBox
        Private lstComboCols As New List(Of Integer)
        Private blnUserSort As Boolean
        Private intEditCol As Integer
        Private intEditRow As Integer

        ''' <summary>
        ''' Raised only when the user picks an entry in a combo cell, never on SetText.
        ''' </summary>
        Public Event ComboSelChange(ByVal sender As Object, ByVal e As _DSpreadEvents_ComboSelChangeEvent)

        Public Col As Integer
        Public Row As Integer
        Public Col2 As Integer
        Public Row2 As Integer
        Public BlockMode As Boolean
        Public DataSource As Object
        ''' <summary>
        ''' The saved ActiveX state is not used; Nothing is accepted.
        ''' </summary>
        Public OcxState As AxHost.State
        Public UnitType As FPUSpreadADO.UnitTypeConstants
        ''' <summary>
        ''' Visual only: the DataGridView draws its grid lines as usual.
        ''' </summary>
        Public BackColorStyle As FPUSpreadADO.BackColorStyleConstants

        Public Sub New()
            With dgvGrid
                .Dock = DockStyle.Fill
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToResizeRows = False
                .RowHeadersVisible = False
                .MultiSelect = False
            End With
            cboEdit.DropDownStyle = ComboBoxStyle.DropDownList
            cboEdit.Visible = False
            Controls.Add(cboEdit)
            Controls.Add(dgvGrid)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public Property MaxCols() As Integer
            Get
                Return dgvGrid.ColumnCount
            End Get
            Set(ByVal value As Integer)
                dgvGrid.ColumnCount = value
                For Each objColumn As DataGridViewColumn In dgvGrid.Columns
                    objColumn.SortMode = DataGridViewColumnSortMode.NotSortable
                Next
            End Set
        End Property

        Public Property MaxRows() As Integer
            Get
                Return dgvGrid.RowCount
            End Get
            Set(ByVal value As Integer)
                dgvGrid.RowCount = value
            End Set
        End Property

        ''' <summary>
        ''' The last row holding any text; 0 when every row is empty.
        ''' </summary>
        Public ReadOnly Property DataRowCnt() As Integer
            Get
                Dim intRow As Integer
                For intRow = MaxRows To 1 Step -1
                    For Each objCell As DataGridViewCell In dgvGrid.Rows(intRow - 1).Cells
                        If CStr(objCell.Value) <> "" Then Return intRow
                    Next
                Next
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' Row 0 writes the column header. Cells outside the grid are ignored.
        ''' </summary>
        Public Sub SetText(ByVal lCol As Integer, ByVal lRow As Integer, ByVal Var As Object)
            If lCol < 1 Or lCol > MaxCols Or lRow < 0 Or lRow > MaxRows Then Exit Sub
            If lRow = 0 Then
                dgvGrid.Columns(lCol - 1).HeaderText = CStr(Var)
            Else
                dgvGrid(lCol - 1, lRow - 1).Value = CStr(Var)
            End If
        End Sub

        ''' <summary>
        ''' False, with Var left as it was, for an empty cell or one outside the grid.
        ''' </summary>
        Public Function GetText(ByVal lCol As Integer, ByVal lRow As Integer, ByRef Var As Object) As Boolean
            Dim strText As String

            If lCol < 1 Or lCol > MaxCols Or lRow < 0 Or lRow > MaxRows Then Return False
            If lRow = 0 Then
                strText = dgvGrid.Columns(lCol - 1).HeaderText
            Else
                strText = CStr(dgvGrid(lCol - 1, lRow - 1).Value)
            End If
            If strText = "" Then Return False

            Var = strText
            Return True
        End Function

        ''' <summary>
        ''' arr(r, c) goes to cell (lColLeft + c, lRowTop + r). MaxRows grows to hold the array.
        ''' </summary>
        Public Function SetArray(ByVal lColLeft As Integer, ByVal lRowTop As Integer, ByVal VarArray As Object) As Boolean
            Dim arrValues(,) As Object = VarArray
            Dim intRow, intCol As Integer

            If lRowTop + arrValues.GetUpperBound(0) > MaxRows Then MaxRows = lRowTop + arrValues.GetUpperBound(0)
            For intRow = 0 To arrValues.GetUpperBound(0)
                For intCol = 0 To arrValues.GetUpperBound(1)
                    SetText(lColLeft + intCol, lRowTop + intRow, arrValues(intRow, intCol))
                Next
            Next
            Return True
        End Function

        ''' <summary>
        ''' The cell (Col, Row), or the block while BlockMode is True.
        ''' </summary>
        Private Function SelectedCells() As List(Of DataGridViewCell)
            Dim lstCells As New List(Of DataGridViewCell)
            Dim intRow, intCol As Integer
            Dim intLastCol As Integer = IIf(BlockMode, Col2, Col)
            Dim intLastRow As Integer = IIf(BlockMode, Row2, Row)

            For intRow = Math.Max(Row, 1) To Math.Min(intLastRow, MaxRows)
                For intCol = Math.Max(Col, 1) To Math.Min(intLastCol, MaxCols)
                    lstCells.Add(dgvGrid(intCol - 1, intRow - 1))
                Next
            Next
            Return lstCells
        End Function

        ''' <summary>
        ''' Col, or Col..Col2 in block mode: CellType and TypeHAlign act on whole columns.
        ''' </summary>
        Private Function SelectedCols() As List(Of Integer)
            Dim lstCols As New List(Of Integer)
            Dim intCol As Integer

            For intCol = Math.Max(Col, 1) To Math.Min(IIf(BlockMode, Col2, Col), MaxCols)
                lstCols.Add(intCol)
            Next
            Return lstCols
        End Function

        ''' <summary>
        ''' A locked cell cannot be edited or have its combo opened.
        ''' </summary>
        Public WriteOnly Property Lock() As Boolean
            Set(ByVal value As Boolean)
                For Each objCell As DataGridViewCell In SelectedCells()
                    objCell.ReadOnly = value
                Next
            End Set
        End Property

        ''' <summary>
        ''' Colours the selected cells, not the control.
        ''' </summary>
        Public Shadows WriteOnly Property BackColor() As Color
            Set(ByVal value As Color)
                For Each objCell As DataGridViewCell In SelectedCells()
                    objCell.Style.BackColor = value
                Next
            End Set
        End Property

        ''' <summary>
        ''' The combo entries of the selected cells, separated by Chr(9). The cell text is kept.
        ''' </summary>
        Public WriteOnly Property TypeComboBoxList() As String
            Set(ByVal value As String)
                For Each objCell As DataGridViewCell In SelectedCells()
                    objCell.Tag = Split(value, vbTab)
                Next
            End Set
        End Property

        Public WriteOnly Property CellType() As FPUSpreadADO.CellTypeConstants
            Set(ByVal value As FPUSpreadADO.CellTypeConstants)
                For Each intCol As Integer In SelectedCols()
                    lstComboCols.Remove(intCol)
                    If value = FPUSpreadADO.CellTypeConstants.CellTypeComboBox Then lstComboCols.Add(intCol)
                Next
                dgvGrid.Invalidate()
            End Set
        End Property

        Public WriteOnly Property TypeHAlign() As FPUSpreadADO.TypeHAlignConstants
            Set(ByVal value As FPUSpreadADO.TypeHAlignConstants)
                For Each intCol As Integer In SelectedCols()
                    dgvGrid.Columns(intCol - 1).DefaultCellStyle.Alignment = IIf(value = FPUSpreadADO.TypeHAlignConstants.TypeHAlignCenter, DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.MiddleLeft)
                Next
            End Set
        End Property

        ''' <summary>
        ''' UserColActionSort: clicking a column header sorts the data rows by that column.
        ''' </summary>
        Public WriteOnly Property UserColAction() As FPUSpreadADO.UserColActionConstants
            Set(ByVal value As FPUSpreadADO.UserColActionConstants)
                blnUserSort = (value = FPUSpreadADO.UserColActionConstants.UserColActionSort)
            End Set
        End Property

        Public WriteOnly Property FontName() As String
            Set(ByVal value As String)
                Font = New Font(value, Font.Size)
            End Set
        End Property

        Public WriteOnly Property ColWidth(ByVal lCol As Integer) As Double
            Set(ByVal value As Double)
                dgvGrid.Columns(lCol - 1).Width = CInt(value / TWIPS_PER_PIXEL)
            End Set
        End Property

        ''' <summary>
        ''' Moves whole rows lRow..lRow2 into the order of the key column's text, ascending and
        ''' without regard to case (SortByRow with one key and order 1 is all the forms pass).
        ''' </summary>
        Public Function Sort(ByVal lCol As Integer, ByVal lRow As Integer, ByVal lCol2 As Integer, ByVal lRow2 As Integer, _
                             ByVal SortBy As FPUSpreadADO.SortByConstants, ByVal SortKeys As Object, ByVal SortKeyOrders As Object) As Boolean
            Dim intKey As Integer = CInt(SortKeys) - 1
            Dim lstRows As New List(Of DataGridViewRow)
            Dim intRow As Integer

            For intRow = lRow2 To lRow Step -1
                lstRows.Insert(0, dgvGrid.Rows(intRow - 1))
                dgvGrid.Rows.RemoveAt(intRow - 1)
            Next
            intRow = lRow - 1
            For Each objRow As DataGridViewRow In lstRows.OrderBy(Function(r) CStr(r.Cells(intKey).Value), StringComparer.CurrentCultureIgnoreCase)
                dgvGrid.Rows.Insert(intRow, objRow)
                intRow += 1
            Next
            Return True
        End Function

        Private Sub dgvGrid_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles dgvGrid.ColumnHeaderMouseClick
            If blnUserSort Then Sort(1, 1, MaxCols, DataRowCnt, FPUSpreadADO.SortByConstants.SortByRow, e.ColumnIndex + 1, 1)
        End Sub

        ''' <summary>
        ''' Combo cells are not typed into; a click on an unlocked one opens its list.
        ''' </summary>
        Private Sub dgvGrid_CellBeginEdit(ByVal sender As Object, ByVal e As DataGridViewCellCancelEventArgs) Handles dgvGrid.CellBeginEdit
            If lstComboCols.Contains(e.ColumnIndex + 1) Then e.Cancel = True
        End Sub

        Private Sub dgvGrid_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgvGrid.CellClick
            If e.RowIndex < 0 OrElse Not lstComboCols.Contains(e.ColumnIndex + 1) Then Exit Sub
            If dgvGrid(e.ColumnIndex, e.RowIndex).ReadOnly Then Exit Sub

            intEditCol = e.ColumnIndex + 1
            intEditRow = e.RowIndex + 1
            cboEdit.Items.Clear()
            If dgvGrid(e.ColumnIndex, e.RowIndex).Tag IsNot Nothing Then cboEdit.Items.AddRange(dgvGrid(e.ColumnIndex, e.RowIndex).Tag)
            cboEdit.SelectedIndex = cboEdit.Items.IndexOf(CStr(dgvGrid(e.ColumnIndex, e.RowIndex).Value))
            cboEdit.Bounds = dgvGrid.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, False)
            cboEdit.Visible = True
            cboEdit.BringToFront()
            cboEdit.Focus()
            cboEdit.DroppedDown = True
        End Sub

        Private Sub cboEdit_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles cboEdit.SelectionChangeCommitted
            dgvGrid(intEditCol - 1, intEditRow - 1).Value = cboEdit.Text
            cboEdit.Visible = False
            RaiseEvent ComboSelChange(Me, New _DSpreadEvents_ComboSelChangeEvent(intEditCol, intEditRow))
        End Sub

        Private Sub cboEdit_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles cboEdit.Leave, cboEdit.DropDownClosed
            cboEdit.Visible = False
        End Sub

        Private Sub dgvGrid_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles dgvGrid.Scroll
            cboEdit.Visible = False
        End Sub

        ''' <summary>
        ''' Unlocked combo cells show a drop-down button.
        ''' </summary>
        Private Sub dgvGrid_CellPainting(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs) Handles dgvGrid.CellPainting
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 OrElse Not lstComboCols.Contains(e.ColumnIndex + 1) Then Exit Sub
            If dgvGrid(e.ColumnIndex, e.RowIndex).ReadOnly Then Exit Sub

            e.Paint(e.CellBounds, DataGridViewPaintParts.All)
            ControlPaint.DrawComboButton(e.Graphics, New Rectangle(e.CellBounds.Right - 17, e.CellBounds.Top + 1, 16, e.CellBounds.Height - 3), ButtonState.Flat)
            e.Handled = True
        End Sub

    End Class

End Namespace
