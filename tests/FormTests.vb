Imports C1ComboTest
Imports C1.Win.C1List

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Form1 as the program opens it: Show runs Form1_Load, which reads DemoDb.xml through OleDb.
Public Class FormTests

    ''' <summary>
    ''' Sends a key-down message through the control's message preprocessing, which on the grid
    ''' reaches ProcessCmdKey and so MoveAcross.
    ''' </summary>
    Private Shared Sub Press(control As Control, key As Keys)
        control.PreProcessMessage(Message.Create(control.Handle, &H100, New IntPtr(key), IntPtr.Zero))
    End Sub

    ' Opens the editor of the current cell, which is in that column, types the text and leaves it.
    Private Shared Sub Pick(grid As C1.Win.C1FlexGrid.C1FlexGrid, column As String, text As String)
        Dim editor = DirectCast(grid.Cols(column).Editor, C1Combo)
        Assert.Equal(column, grid.CurrentCell.OwningColumn.Name)
        ' OnCellBeginEdit cancels the grid's own edit and lays the column's combo over the cell
        ' instead, so the combo must now be visible.
        grid.BeginEdit(True)
        Assert.True(editor.Visible)
        ' Runs the combo's completion: text that begins an item becomes that item's text.
        editor.Text = text
        ' Focus leaving the editor fires its Leave handler, which writes the text to the cell and,
        ' through OnCellValueChanged, to the table; on the new-row line a row is added first.
        grid.Focus()
    End Sub

    <Fact>
    Public Sub StartShowsTheLinesOfANewTransaction()
        Using form As New Form1
            form.Show()
            Dim lines = form.c1fgGLLines.DataSource
            Assert.Equal({"tID", "GLTranNo", "GLAcNo", "GLAcName", "DrAmt", "CrAmt"}, lines.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
            Assert.Equal(0, lines.Rows.Count)
            Dim columns = DirectCast(form.c1fgGLLines, DataGridView).Columns
            ' tID, GLTranNo and CrAmt stay in the table but are hidden in the grid.
            Assert.Equal({"GLAcNo", "GLAcName", "DrAmt"}, columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).Select(Function(c) c.Name))
            Assert.Equal("Amount", columns("DrAmt").HeaderText)
            Assert.Equal("###,##0.00", columns("DrAmt").DefaultCellStyle.Format)
            Assert.Equal("######-##", columns("GLAcNo").DefaultCellStyle.Format)
        End Using
    End Sub

    <Fact>
    Public Sub AccountNumberComboListsPostingAndBankAccountsInNumberOrder()
        Using form As New Form1
            form.Show()
            Dim combo = DirectCast(form.c1fgGLLines.Cols("GLAcNo").Editor, C1Combo)
            ' Seven of the chart's accounts, in number order and formatted with a dash before the
            ' last two digits.
            Assert.Equal({"101000-00", "400000-00", "410000-00", "600000-00", "610000-00", "630000-00", "650000-00"},
                         combo.Items.Cast(Of GLAcNoListItem).Select(Function(i) i.GLAcNo))
            Assert.Equal({"GLAcNo", "GLAcName", "GLType", "GLSubType"}, combo.Splits(0).DisplayColumns.Where(Function(c) c.Value.Visible).Select(Function(c) c.Key))
            Assert.Equal("Ac No", combo.Columns("GLAcNo").Caption)
            ' With no lines yet, row 0 is the new-row line; "6" completes to 600000-00, the first
            ' account beginning with it.
            form.c1fgGLLines.CurrentCell = DirectCast(form.c1fgGLLines, DataGridView).Rows(0).Cells("GLAcNo")
            Pick(form.c1fgGLLines, "GLAcNo", "6")
            Assert.Equal("600000-00", form.c1fgGLLines.DataSource.Rows(0)("GLAcNo"))
        End Using
    End Sub

    <Fact>
    Public Sub NameComboCompletesTypedBeginningToFirstNameInNameOrder()
        Using form As New Form1
            form.Show()
            Dim combo = DirectCast(form.c1fgGLLines.Cols("GLAcName").Editor, C1Combo)
            Assert.Equal({"Advertising Press", "Bank Charges Fees", "Cash at Bank Main", "Interest Received ", "Rent Office", "Rent Shop", "Sales Goods"},
                         combo.Items.Cast(Of GLAcNoListItem).Select(Function(i) i.GLAcName))
            form.c1fgGLLines.CurrentCell = DirectCast(form.c1fgGLLines, DataGridView).Rows(0).Cells("GLAcName")
            ' "ren" matches regardless of case and completes to "Rent Office", the first of the
            ' two names beginning with it.
            Pick(form.c1fgGLLines, "GLAcName", "ren")
            Assert.Equal("Rent Office", form.c1fgGLLines.DataSource.Rows(0)("GLAcName"))
            ' The commit left the current cell on row 0, now a real row, so this overwrites the
            ' same table row; "xyz" begins no name and is stored as typed.
            Pick(form.c1fgGLLines, "GLAcName", "xyz")
            Assert.Equal("xyz", form.c1fgGLLines.DataSource.Rows(0)("GLAcName"))
        End Using
    End Sub

    <Fact>
    Public Sub LinesEnteredInTheGridBecomeRowsOfTheTransaction()
        Using form As New Form1
            form.Show()
            Dim grid = form.c1fgGLLines, view = DirectCast(form.c1fgGLLines, DataGridView)
            view.CurrentCell = view.Rows(0).Cells("GLAcNo")
            ' Enter moves from account number to name to amount, and after the amount wraps to the
            ' first visible column of the new-row line.
            For Each line In {"4", "10"}
                Pick(grid, "GLAcNo", line)
                Press(grid, Keys.Enter)
                Pick(grid, "GLAcName", "Sales")
                Press(grid, Keys.Enter)
                grid.BeginEdit(True)
                view.EditingControl.Text = "1234.5"
                Press(grid, Keys.Enter)
            Next
            Dim lines = grid.DataSource
            ' "10" completed to 101000-00, the only listed account beginning with it.
            Assert.Equal({1, 2}, lines.Rows.Cast(Of DataRow).Select(Function(r) r("tID")))
            Assert.Equal({"400000-00", "101000-00"}, lines.Rows.Cast(Of DataRow).Select(Function(r) r("GLAcNo")))
            ' GLTranNo is converted because it holds an Integer, while the amounts are Decimal.
            Assert.All(lines.Rows.Cast(Of DataRow), Sub(r) Assert.Equal({0D, 1234.5D, 0D}, {CDec(r("GLTranNo")), r("DrAmt"), r("CrAmt")}))
            Assert.Equal("1,234.50", view.Rows(1).Cells("DrAmt").FormattedValue)
            view.Rows(0).Selected = True
            ' Runs the grid's Delete-key handling on the selected row; OnRowsRemoved then deletes
            ' the table row no grid row holds, and since that row was only added, never accepted,
            ' it leaves Rows outright.
            GetType(DataGridView).GetMethod("ProcessDataGridViewKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid, {New KeyEventArgs(Keys.Delete)})
            Assert.Equal({2}, lines.Rows.Cast(Of DataRow).Select(Function(r) r("tID")))
        End Using
    End Sub

End Class
