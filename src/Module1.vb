' Supplies the data for the transaction form: an empty DataTable shaped for transaction lines, and
' the chart of accounts read from a database over OLE DB into a GLAcNoListing. The form binds its
' grid to the first and filters the second to feed its account combos.
Imports System.Data.OleDb

Module Module1


    Function GLTranLines_dt() As DataTable

        Dim dtGLTranLines = New DataTable

        With dtGLTranLines

            ' tID numbers new rows 1, 2, 3 and so on within this table.
            .Columns.Add(New DataColumn With {
                         .ColumnName = "tID",
                         .AllowDBNull = True,
                         .DataType = GetType(Integer),
                         .AutoIncrement = True,
                         .AutoIncrementSeed = 1,
                         .AutoIncrementStep = 1})

            .Columns.Add(New DataColumn With {.ColumnName = "GLTranNo",
                             .AllowDBNull = True,
                             .DataType = GetType(Integer),
                             .DefaultValue = 0})

            ' MaxLength 9 fits an account number formatted as six digits, a hyphen and two digits.
            .Columns.Add(New DataColumn With {.ColumnName = "GLAcNo",
                             .AllowDBNull = True,
                             .DataType = GetType(String),
                             .MaxLength = 9})

            .Columns.Add(New DataColumn With {.ColumnName = "GLAcName",
                             .AllowDBNull = True,
                             .DataType = GetType(String),
                             .MaxLength = 70})

            .Columns.Add(New DataColumn With {.ColumnName = "DrAmt",
                             .AllowDBNull = True,
                             .DataType = GetType(Decimal),
                             .DefaultValue = 0})

            .Columns.Add(New DataColumn With {.ColumnName = "CrAmt",
                             .AllowDBNull = True,
                             .DataType = GetType(Decimal),
                             .DefaultValue = 0})


        End With

        GLTranLines_dt = dtGLTranLines


    End Function


    Function GetGLSubAcList() As GLAcNoListing

        Dim dg As OleDbDataReader
        Dim cmd As New OleDbCommand
        Dim lstGLAccount As New GLAcNoListing
        Dim connOleDb As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=D:\BRISABEX\VBTesting\C1ComboTest\DemoDb.accdb;Persist Security Info=False;")

        Using connOleDb

            Dim gl_item As GLAcNoListItem

            With cmd
                .Connection = connOleDb
                .CommandType = CommandType.Text

                ' Rows come back in GLAcNo order; the computed GLAcName column is not read,
                ' because the item constructor rebuilds GLAcName from GLName and GLSubName.
                .CommandText = "SELECT GLAcNo, GLName, GLSubName, TRIM(GLName + ' ' + IIF(ISNULL(GLSubName), '',GLSubName)) AS GLAcName, Sumry, SumryCode, GLType, GLSubType, Active, IsBankAc, GLUserLevel FROM tblChart ORDER BY GLAcNo;"
            End With

            connOleDb.Open()
            dg = cmd.ExecuteReader()

            ' With no rows, the listing is returned empty.
            If dg.HasRows Then

                While dg.Read
                    If dg.Item("GLSubType") IsNot Nothing Then

                        ' NULL GLSubName and GLSubType become empty strings; the other reader
                        ' values are passed as Object and rely on implicit conversion to the
                        ' constructor's parameter types.
                        gl_item = New GLAcNoListItem(dg.Item("GLAcNo"), dg.Item("GLName"),
                                       IIf(IsDBNull(dg.Item("GLSubName")), "", dg.Item("GLSubName")), dg.Item("Sumry"), dg.Item("SumryCode"), dg.Item("GLType"),
                                       IIf(IsDBNull(dg.Item("GLSubType")), "", dg.Item("GLSubType")),
                                       dg.Item("Active"), dg.Item("IsBankAc"), dg.Item("GLUserLevel"))

                        lstGLAccount.Add(gl_item)

                    End If
                End While

            End If

            ' Using disposes the connection on exit, also when a read throws.
            connOleDb.Close()

        End Using

        Return lstGLAccount

    End Function


End Module
