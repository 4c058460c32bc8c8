' Stand-in for the ComponentOne C1Combo multi-column combo, which no package registry here serves:
' only the members that this program calls, on Windows Forms' ComboBox. Its drop-down draws each
' item as the visible display columns side by side, and typed text completes to the first item
' that begins with it.
Namespace Global.C1.Win.C1List

    Public Enum DropdownPositionEnum
        AbsoluteRight
    End Enum

    Public Enum ComboStyleEnum
        DropdownCombo = ComboBoxStyle.DropDown
    End Enum

    Public Enum MatchEntryEnum
        Extended
    End Enum

    Public Enum MatchCompareEnum
        BeginningExtended
    End Enum

    Public Enum FlatModeEnum
        Popup = FlatStyle.Popup
    End Enum

    Public Enum VisualStyle
        Custom
    End Enum

    Public Class C1DisplayColumn
        Public Property Caption As String
        Public Property Visible As Boolean = True
        Public Property Width As Integer
    End Class

    Public Class Split
        Public ReadOnly Property DisplayColumns As New Dictionary(Of String, C1DisplayColumn)
    End Class

    Public Class C1Combo
        Inherits ComboBox

        Private Erasing, Completing As Boolean

        Public ReadOnly Property Splits As New List(Of Split) From {New Split}
        Public ReadOnly Property Style As New DataGridViewCellStyle
        Public ReadOnly Property HeadingStyle As New DataGridViewCellStyle
        Public ReadOnly Property Styles As New Dictionary(Of String, DataGridViewCellStyle) From {
            {"Selected", New DataGridViewCellStyle}, {"HighlightRow", New DataGridViewCellStyle}}
        Public Property DataMember As String
        Public Property DefColWidth As Integer
        Public Property DropdownPosition As DropdownPositionEnum
        Public Property AutoCompletion As Boolean
        Public Property MatchEntry As MatchEntryEnum
        Public Property MatchCompare As MatchCompareEnum
        Public Property AutoDropDown As Boolean
        Public Property EmptyRows As Boolean
        Public Property DeadAreaBackColor As Color
        Public Property VisualStyle As VisualStyle

        Public Sub New()
            DrawMode = DrawMode.OwnerDrawFixed
        End Sub

        ' A column for each public property of the items, keyed by the property's name.
        Public ReadOnly Property Columns As Dictionary(Of String, C1DisplayColumn)
            Get
                Return Splits(0).DisplayColumns
            End Get
        End Property

        Public Property ComboStyle As ComboStyleEnum
            Get
                Return CType(DropDownStyle, ComboStyleEnum)
            End Get
            Set(value As ComboStyleEnum)
                DropDownStyle = CType(value, ComboBoxStyle)
            End Set
        End Property

        Public Shadows Property FlatStyle As FlatModeEnum
            Get
                Return CType(MyBase.FlatStyle, FlatModeEnum)
            End Get
            Set(value As FlatModeEnum)
                MyBase.FlatStyle = CType(value, System.Windows.Forms.FlatStyle)
            End Set
        End Property

        Protected Overrides Sub OnDataSourceChanged(e As EventArgs)
            MyBase.OnDataSourceChanged(e)
            Columns.Clear()
            For Each p As PropertyDescriptor In ListBindingHelper.GetListItemProperties(DataSource)
                Columns(p.Name) = New C1DisplayColumn With {.Caption = p.Name}
            Next
        End Sub

        ' An item is drawn as its visible columns side by side, DefColWidth wide where no width is set.
        Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
            If e.Index < 0 Then Return
            Dim look = If((e.State And DrawItemState.Selected) <> 0, Styles("HighlightRow"), If(e.Index = SelectedIndex, Styles("Selected"), Style))
            Using back As New SolidBrush(If(look.BackColor.IsEmpty, e.BackColor, look.BackColor))
                e.Graphics.FillRectangle(back, e.Bounds)
            End Using
            Dim x = e.Bounds.X
            For Each col In Columns.Where(Function(c) c.Value.Visible)
                Dim width = If(col.Value.Width > 0, col.Value.Width, DefColWidth)
                TextRenderer.DrawText(e.Graphics, CStr(FilterItemOnProperty(Items(e.Index), col.Key)), If(look.Font, If(Style.Font, Font)),
                                      New Rectangle(x, e.Bounds.Y, width, e.Bounds.Height), If(look.ForeColor.IsEmpty, e.ForeColor, look.ForeColor),
                                      TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
                x += width
            Next
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            Erasing = e.KeyCode = Keys.Back OrElse e.KeyCode = Keys.Delete
            MyBase.OnKeyDown(e)
        End Sub

        ' Typed text that begins an item, in any case, moves to the first such item and is completed
        ' to its text, the completion selected; text that begins no item stays as typed.
        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            If Not AutoCompletion OrElse Completing OrElse Erasing OrElse Text = "" Then Return
            Dim typed = Text, index = FindString(typed)
            If index < 0 Then Return
            Completing = True
            If AutoDropDown AndAlso Focused Then DroppedDown = True
            Text = GetItemText(Items(index))
            SelectedIndex = index
            SelectionStart = typed.Length
            SelectionLength = Text.Length - typed.Length
            Completing = False
        End Sub

    End Class

End Namespace
