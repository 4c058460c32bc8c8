' Stand-in for the ComponentOne C1FlexGrid grid, which no package registry here serves: only the
' members that this program calls, on Windows Forms' DataGridView. It binds the DataTable itself,
' since Mono's DataGridView binding misplaces the rows and the current cell once the new-row line is
' entered, and shows a column's Editor control over a cell of that column while it is edited.
Namespace Global.C1.Win.C1FlexGrid

    Public Enum KeyActionEnum
        MoveAcross = 1
    End Enum

    Public Enum AllowResizingEnum
        Both
    End Enum

    Public Enum TextAlignEnum
        RightCenter = 7
    End Enum

    Public Class C1FlexGrid
        Inherits DataGridView

        Private Table As DataTable
        Private EditorCell As DataGridViewCell
        Private ReadOnly StyleList As New Dictionary(Of String, DataGridViewCellStyle)

        Public Property ColumnInfo As String
        Public Property StyleInfo As String
        Public Property KeyActionEnter As KeyActionEnum
        Public Property KeyActionTab As KeyActionEnum
        Public Shadows ReadOnly Property Rows As New RowCollection With {.Grid = Me}

        ''' <summary>
        ''' The bound DataTable: a column for each of its columns, named as they are, and a row for
        ''' each of its rows. Each line entered is written to the table as its row.
        ''' </summary>
        Public Shadows Property DataSource As DataTable
            Get
                Return Table
            End Get
            Set(value As DataTable)
                Table = Nothing
                Columns.Clear()
                Table = value
                For Each dc As DataColumn In Table.Columns
                    Columns.Add(New Column With {.Name = dc.ColumnName, .HeaderText = dc.ColumnName, .ValueType = dc.DataType})
                Next
                For Each dr As DataRow In Table.Rows
                    MyBase.Rows(MyBase.Rows.Add(dr.ItemArray)).Tag = dr
                Next
            End Set
        End Property

        Public ReadOnly Property Cols(name As String) As Column
            Get
                Return DirectCast(Columns(name), Column)
            End Get
        End Property

        ''' <summary>
        ''' "Normal" is the cells' style, "Focus" colours the current cell and "EmptyArea" the
        ''' space where there are no cells.
        ''' </summary>
        Public ReadOnly Property Styles(name As String) As DataGridViewCellStyle
            Get
                If name = "Normal" Then Return DefaultCellStyle
                If Not StyleList.ContainsKey(name) Then StyleList(name) = New DataGridViewCellStyle
                Return StyleList(name)
            End Get
        End Property

        Public Property AllowAddNew As Boolean
            Get
                Return AllowUserToAddRows
            End Get
            Set(value As Boolean)
                AllowUserToAddRows = value
            End Set
        End Property

        Public Property AllowDelete As Boolean
            Get
                Return AllowUserToDeleteRows
            End Get
            Set(value As Boolean)
                AllowUserToDeleteRows = value
            End Set
        End Property

        Public Property AllowEditing As Boolean
            Get
                Return Not [ReadOnly]
            End Get
            Set(value As Boolean)
                [ReadOnly] = Not value
            End Set
        End Property

        Public WriteOnly Property AllowResizing As AllowResizingEnum
            Set(value As AllowResizingEnum)
                AllowUserToResizeColumns = True
                AllowUserToResizeRows = True
            End Set
        End Property

        Public Property ShowCursor As Boolean
            Get
                Return RowHeadersVisible
            End Get
            Set(value As Boolean)
                RowHeadersVisible = value
            End Set
        End Property

        Friend Sub AttachEditor(editor As Control)
            editor.Visible = False
            AddHandler editor.Leave, Sub() CommitEditor()
            AddHandler editor.PreviewKeyDown, Sub(sender, e) e.IsInputKey = e.IsInputKey OrElse e.KeyCode = Keys.Tab
            AddHandler editor.KeyDown, Sub(sender, e) e.Handled = (e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Tab) AndAlso MoveAcross(e.KeyCode)
        End Sub

        ' A cell of a column with an Editor is edited in that control, laid over the cell.
        Protected Overrides Sub OnCellBeginEdit(e As DataGridViewCellCancelEventArgs)
            Dim editor = DirectCast(Columns(e.ColumnIndex), Column).Editor
            If editor Is Nothing Then
                MyBase.OnCellBeginEdit(e)
                Return
            End If
            e.Cancel = True
            EditorCell = MyBase.Rows(e.RowIndex).Cells(e.ColumnIndex)
            editor.Bounds = editor.Parent.RectangleToClient(RectangleToScreen(GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, False)))
            editor.Text = CStr(EditorCell.FormattedValue)
            editor.Visible = True
            editor.BringToFront()
            editor.Focus()
        End Sub

        ' The key typed on a cell that opened its editor goes on into the editor.
        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            Dim editor = If(EditorCell Is Nothing, Nothing, TryCast(DirectCast(Columns(EditorCell.ColumnIndex), Column).Editor, ComboBox))
            If editor Is Nothing OrElse Char.IsControl(e.KeyChar) Then
                MyBase.OnKeyPress(e)
                Return
            End If
            editor.Text = e.KeyChar
            If editor.SelectionLength = 0 Then editor.SelectionStart = 1
            e.Handled = True
        End Sub

        ' Writes the editor's text to its cell; on the new-row line, that line first becomes a row.
        Private Sub CommitEditor()
            Dim cell = EditorCell
            If cell Is Nothing Then Return
            EditorCell = Nothing
            Dim editor = DirectCast(Columns(cell.ColumnIndex), Column).Editor
            Dim r = cell.RowIndex, text = editor.Text
            editor.Visible = False
            If text = CStr(cell.FormattedValue) Then Return
            If cell.OwningRow.IsNewRow Then MyBase.Rows.Add()
            MyBase.Rows(r).Cells(cell.ColumnIndex).Value = text
            CurrentCell = MyBase.Rows(r).Cells(cell.ColumnIndex)
        End Sub

        ' Each value entered is written to the table; what its column refuses, such as too long a
        ' text, is put back as the table holds it.
        Protected Overrides Sub OnCellValueChanged(e As DataGridViewCellEventArgs)
            MyBase.OnCellValueChanged(e)
            If Table Is Nothing OrElse e.RowIndex < 0 Then Return
            Dim row = MyBase.Rows(e.RowIndex), name = Columns(e.ColumnIndex).Name
            Dim dr = TryCast(row.Tag, DataRow)
            If dr Is Nothing Then
                dr = Table.NewRow()
                Table.Rows.Add(dr)
                row.Tag = dr
            End If
            Try
                dr(name) = If(row.Cells(e.ColumnIndex).Value, DBNull.Value)
            Catch ex As ArgumentException
            End Try
            If Not dr(name).Equals(row.Cells(e.ColumnIndex).Value) Then row.Cells(e.ColumnIndex).Value = dr(name)
        End Sub

        ' Lines deleted from the grid are deleted from the table.
        Protected Overrides Sub OnRowsRemoved(e As DataGridViewRowsRemovedEventArgs)
            MyBase.OnRowsRemoved(e)
            If Table Is Nothing Then Return
            Dim shown = MyBase.Rows.Cast(Of DataGridViewRow).Select(Function(row) row.Tag).ToList()
            For Each dr In Table.Rows.Cast(Of DataRow).Where(Function(line) line.RowState <> DataRowState.Deleted AndAlso Not shown.Contains(line)).ToList()
                dr.Delete()
            Next
        End Sub

        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
            Return MoveAcross(keyData) OrElse MyBase.ProcessCmdKey(msg, keyData)
        End Function

        ' Enter and Tab, where their KeyAction is MoveAcross, end the edit and go to the next cell on
        ' the right, then on to the first cell of the next row.
        Private Function MoveAcross(key As Keys) As Boolean
            If CurrentCell Is Nothing OrElse Not ((key = Keys.Enter AndAlso KeyActionEnter = KeyActionEnum.MoveAcross) OrElse
                                                 (key = Keys.Tab AndAlso KeyActionTab = KeyActionEnum.MoveAcross)) Then Return False
            Dim cell = If(EditorCell, CurrentCell)
            Dim visible = Columns.Cast(Of DataGridViewColumn).Where(Function(column) column.Visible).ToList()
            Dim r = cell.RowIndex, c = visible.IndexOf(Columns(cell.ColumnIndex)) + 1
            CommitEditor()
            EndEdit()
            Focus()
            If c = visible.Count Then
                c = 0
                r += 1
            End If
            If r < MyBase.Rows.Count Then CurrentCell = MyBase.Rows(r).Cells(visible(c).Index)
            Return True
        End Function

        Protected Overrides Sub OnCellFormatting(e As DataGridViewCellFormattingEventArgs)
            MyBase.OnCellFormatting(e)
            If CurrentCell IsNot Nothing AndAlso CurrentCell.RowIndex = e.RowIndex AndAlso CurrentCell.ColumnIndex = e.ColumnIndex AndAlso
               Not Styles("Focus").BackColor.IsEmpty Then
                e.CellStyle.SelectionBackColor = Styles("Focus").BackColor
                e.CellStyle.SelectionForeColor = e.CellStyle.ForeColor
            End If
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            If Not Styles("EmptyArea").BackColor.IsEmpty Then BackgroundColor = Styles("EmptyArea").BackColor
            MyBase.OnPaint(e)
        End Sub

    End Class

    Public Class RowCollection
        Friend Grid As DataGridView

        ' The rows' height.
        Public Property DefaultSize As Integer
            Get
                Return Grid.RowTemplate.Height
            End Get
            Set(value As Integer)
                Grid.RowTemplate.Height = value
            End Set
        End Property
    End Class

    Public Class Column
        Inherits DataGridViewTextBoxColumn

        Public Property Caption As String
            Get
                Return HeaderText
            End Get
            Set(value As String)
                HeaderText = value
            End Set
        End Property

        Public Property Format As String
            Get
                Return DefaultCellStyle.Format
            End Get
            Set(value As String)
                DefaultCellStyle.Format = value
            End Set
        End Property

        ' The header's alignment: left, centre or right is the value \ 3, top, middle or bottom the
        ' value Mod 3.
        Public WriteOnly Property TextAlignFixed As TextAlignEnum
            Set(value As TextAlignEnum)
                HeaderCell.Style.Alignment = CType(1 << (4 * (value Mod 3) + value \ 3), DataGridViewContentAlignment)
            End Set
        End Property

        Private EditorControl As Control

        ' A control that edits the column's cells in place of the grid's own text box.
        Public Property Editor As Control
            Get
                Return EditorControl
            End Get
            Set(value As Control)
                EditorControl = value
                DirectCast(DataGridView, C1FlexGrid).AttachEditor(value)
            End Set
        End Property
    End Class

End Namespace
