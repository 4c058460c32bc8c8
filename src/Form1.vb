''' <summary>
''' Sets up an entry grid for the lines of one GL transaction, with drop-down editors for picking
''' the account. On load it binds the grid to a new GLTransaction's line table and reads the account
''' chart through GetGLSubAcList. It keeps only the accounts that may be posted here and feeds two
''' C1Combo editors from separate copies of that list: one is in number order and the other is
''' sorted by name. GLAcComboSetup gives both combos the same layout and matching rules.
''' </summary>
Public Class Form1
    Private GLTran As New GLTransaction
    Private _GLTranNo As Integer = 0
    Private dtGLTranLines As New DataTable

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim cboGLAcNoFull, cboGLName As C1.Win.C1List.C1Combo
        Dim lstGLAcNo As GLAcNoListing
        Dim lstGLAcNo_filtered, lstGLAcNo_fortabno, lstGLAcNo_forname As GLAcNoListing

        ' The grid binds to this instance's GLLines table, so rows typed into the grid land there;
        ' the column names used below come from GLTranLines_dt.
        GLTran = New GLTransaction()

        lstGLAcNo = GetGLSubAcList()

        With c1fgGLLines
            .DataSource = GLTran.GLLines
            ' tID, GLTranNo and CrAmt stay in the table but are hidden, so only the account
            ' number, the name and the debit amount (shown as Amount) are edited.
            .Cols("tID").Visible = False
            .Cols("GLTranNo").Visible = False
            .Cols("CrAmt").Visible = False


            .Cols("GLAcNo").Width = 100
            .Cols("GLAcNo").Format = "######-##"
            .Cols("GLAcName").Width = 350

            .Cols("DrAmt").Caption = "Amount"
            .Cols("DrAmt").Width = 100
            .Cols("DrAmt").Format = "###,##0.00"
            .Cols("DrAmt").TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter

            .Styles("Normal").Font = New Font("Arial", 9)
            .Styles("Focus").BackColor = Color.Honeydew
            .Styles("EmptyArea").BackColor = Me.BackColor

            .KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcross
            .KeyActionTab = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcross


            .AllowAddNew = True

            .AllowDelete = True
            .AllowEditing = True
            .AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
            .ShowCursor = True

        End With

        ' =======================================================================
        ' Creating Combobox for GLAcNo with Name appended
        ' =======================================================================
        ' Drop down shows GL Account No and Name
        ' First filter only bank, income, expense accounts and then create the combobox

        cboGLAcNoFull = New C1.Win.C1List.C1Combo
        cboGLName = New C1.Win.C1List.C1Combo
        lstGLAcNo_filtered = New GLAcNoListing

        With lstGLAcNo_filtered

            ' Clone copies item references, and FindAll returns a new list of those same objects;
            ' a row is kept only if it is active and its subtype is P or R, or J with IsBankAc
            ' set.
            .DataSource = _
                lstGLAcNo.Clone.DataSource.FindAll(Function(x) (x.Active) And
                                                     (x.GLSubType = "P" Or x.GLSubType = "R" Or (x.GLSubType = "J" And x.IsBankAc)))

            ' Rewrites each kept item's GLAcNo in place, e.g. '12345678' becomes '123456-78', nine
            ' characters to fit the column's MaxLength; because the objects are shared, the items
            ' in lstGLAcNo change too.
            .FormatGLAcNo()

        End With

        ' A separate list object, so the in-place sort further down does not reorder this combo's
        ' rows.
        lstGLAcNo_fortabno = lstGLAcNo_filtered.Clone

        Controls.Add(cboGLAcNoFull)

        With cboGLAcNoFull
            .DataSource = lstGLAcNo_fortabno.DataSource
            .DisplayMember = "GLAcNo"
            .DataMember = "GLAcNo"

        End With

        GLAcComboSetup(cboGLAcNoFull)

        c1fgGLLines.Cols("GLAcNo").Editor = cboGLAcNoFull


        ' =======================================================================
        ' Creating combobox for search by partial name
        ' =======================================================================

        lstGLAcNo_filtered.SortByGLName()

        ' Taken after the name sort, so this combo lists accounts in GLName-GLSubName order while
        ' the number combo keeps the chart's GLAcNo order.
        lstGLAcNo_forname = lstGLAcNo_filtered.Clone

        Controls.Add(cboGLName)

        With cboGLName
            .DataSource = lstGLAcNo_forname.DataSource
            .DisplayMember = "GLAcName"
            .DataMember = "GLAcName"

        End With

        GLAcComboSetup(cboGLName)

        c1fgGLLines.Cols("GLAcName").Editor = cboGLName

    End Sub
    ''' <summary>
    ''' Shared layout for both account combos; the column names used below must match GLAcNoListItem
    ''' property names, because the combo's columns come from the bound items.
    ''' </summary>
    Private Sub GLAcComboSetup(ByVal cbo As C1.Win.C1List.C1Combo)
        With cbo
            .DefColWidth = 50
            .DropDownWidth = 470
            .DropdownPosition = C1.Win.C1List.DropdownPositionEnum.AbsoluteRight
            .ComboStyle = C1.Win.C1List.ComboStyleEnum.DropdownCombo
            .AutoCompletion = True
            .MatchEntry = C1.Win.C1List.MatchEntryEnum.Extended
            .MatchCompare = C1.Win.C1List.MatchCompareEnum.BeginningExtended
            .AutoDropDown = True
            .AutoSize = True
            .MaxDropDownItems = 10
            .EmptyRows = True
            .DeadAreaBackColor = Color.White
            .FlatStyle = C1.Win.C1List.FlatModeEnum.Popup

            .Columns.Item("GLAcNo").Caption = "Ac No"
            .Columns.Item("GLAcName").Caption = "GL Ac Name"
            .Columns.Item("GLType").Caption = "Type"
            .Columns.Item("GLSubType").Caption = "SubType"

            ' Hides the properties not needed for picking, leaving number, name, type and subtype;
            ' their widths below add up to 420, within the 470 drop-down.
            .Splits(0).DisplayColumns("GLName").Visible = False
            .Splits(0).DisplayColumns("GLSubName").Visible = False
            .Splits(0).DisplayColumns("Sumry").Visible = False
            .Splits(0).DisplayColumns("SumryCode").Visible = False
            .Splits(0).DisplayColumns("Active").Visible = False
            .Splits(0).DisplayColumns("IsBankAc").Visible = False
            .Splits(0).DisplayColumns("GLUserLevel").Visible = False

            .Splits(0).DisplayColumns("GLAcNo").Width = 70
            .Splits(0).DisplayColumns("GLAcName").Width = 280
            .Splits(0).DisplayColumns("GLType").Width = 35
            .Splits(0).DisplayColumns("GLSubType").Width = 35


            .VisualStyle = C1.Win.C1List.VisualStyle.Custom
            .HeadingStyle.Font = New Font("Arial", 8)

            .Style.Font = New Font("Arial", 9)
            .Styles("Selected").ForeColor = Color.Black
            .Styles("Selected").BackColor = Color.Honeydew
            .Styles("Selected").Font = New Font("Arial", 9)

            .Styles("HighlightRow").BackColor = Color.Honeydew
            .Styles("HighlightRow").ForeColor = Color.Black

            .SelectedIndex = -1

        End With

    End Sub

End Class
