Imports C1ComboTest

Public Class ListTests

    ''' <summary>
    ''' Account numbers of the listing's items, in list order.
    ''' </summary>
    Private Shared Function Accounts(list As GLAcNoListing) As String()
        Return list.DataSource.Select(Function(i) i.GLAcNo).ToArray()
    End Function

    <Fact>
    Public Sub ChartIsReadFromTheDatabaseInAccountNumberOrder()
        ' Eleven unformatted eight-digit account numbers, in number order; index 3 is 20000000 and
        ' index 5 is 41000000.
        Dim chart = GetGLSubAcList()
        Assert.Equal({"10100000", "10200000", "12000000", "20000000", "40000000", "41000000", "60000000", "61000000", "62000000", "63000000", "65000000"}, Accounts(chart))
        Dim interest = chart.DataSource(5), creditors = chart.DataSource(3)
        Assert.Equal({"Interest Received ", "", "R"}, {interest.GLAcName, interest.GLSubName, interest.GLSubType})
        Assert.Equal("", creditors.GLSubType)
        Assert.True(chart.DataSource(0).IsBankAc)
        Assert.Equal(2, creditors.GLUserLevel)
    End Sub

    <Fact>
    Public Sub LinesTableNumbersRowsAndRefusesLongAccountNumbers()
        Dim lines = GLTranLines_dt()
        lines.Rows.Add(lines.NewRow())
        lines.Rows.Add(lines.NewRow())
        ' Added rows are numbered in tID from 1, and GLTranNo and CrAmt start at an Integer 0 and
        ' a Decimal 0.
        Assert.Equal({1, 2}, lines.Rows.Cast(Of DataRow).Select(Function(r) r("tID")))
        Assert.Equal({0, 0D}, {lines.Rows(0)("GLTranNo"), lines.Rows(0)("CrAmt")})
        lines.Rows(0)("GLAcNo") = "123456-78"
        ' GLAcNo takes nine characters and refuses a tenth with an ArgumentException, the
        ' exception the grid's OnCellValueChanged catches before putting the table's value back.
        Assert.Throws(Of ArgumentException)(Sub() lines.Rows(0)("GLAcNo") = "123456-789")
    End Sub

    <Fact>
    Public Sub ListingFiltersOnEveryConditionGiven()
        Dim chart = GetGLSubAcList()
        Assert.Equal(Accounts(chart), Accounts(chart.Filter({}, {})))
        ' Fields and values pair by position, and an account stays only if it meets every pair.
        Assert.Equal({"60000000", "61000000", "63000000", "65000000"},
                     Accounts(chart.Filter({GLAcNoListing.Fieldname.GLSubType, GLAcNoListing.Fieldname.Active}, {"P", True})))
        Assert.Equal({"10100000"}, Accounts(chart.Filter({GLAcNoListing.Fieldname.IsBankAc, GLAcNoListing.Fieldname.GLType}, {True, "A"})))
        Assert.Equal({"12000000", "20000000", "62000000"}, Accounts(chart.Filter({GLAcNoListing.Fieldname.GLUserLevel}, {2})))
    End Sub

    <Fact>
    Public Sub ListingSortsAndFormatsAndClonesTheList()
        Dim chart = GetGLSubAcList().Filter({GLAcNoListing.Fieldname.GLType}, {"E"})
        ' The clone keeps number order after the chart is sorted, so it has a list of its own.
        Dim copy = chart.Clone()
        chart.SortByGLName()
        Assert.Equal({"61000000", "63000000", "65000000", "60000000", "62000000"}, Accounts(chart))
        Assert.Equal({"60000000", "61000000", "62000000", "63000000", "65000000"}, Accounts(copy))
        chart.SortByGLAcNo()
        Assert.Equal(Accounts(copy), Accounts(chart))
        ' Formatting the copy changes the chart's numbers too, since both lists hold the same
        ' items; each becomes six digits, a dash and two.
        copy.FormatGLAcNo()
        Assert.Equal({"600000-00", "610000-00", "620000-00", "630000-00", "650000-00"}, Accounts(chart))
    End Sub

    <Fact>
    Public Sub LookupTableSortsByCodeAsTextAndByDescAndClonesTheList()
        Dim table As New LookupTable
        table.Add("9", "Nine")
        table.Add("10", "Ten")
        table.Add(New LookUpTableItem("1", "One"))
        Dim copy = table.Clone()
        table.SortByCode()
        ' Codes compare as text, so "10" comes before "9".
        Assert.Equal({"1", "10", "9"}, table.DataSource.Select(Function(i) i.Code))
        table.SortByDesc()
        Assert.Equal({"Nine", "One", "Ten"}, table.DataSource.Select(Function(i) i.Desc))
        ' The clone keeps the order of adding, yet holds the same item objects.
        Assert.Equal({"9", "10", "1"}, copy.DataSource.Select(Function(i) i.Code))
        Assert.Same(table.DataSource(0), copy.DataSource(0))
    End Sub

End Class
