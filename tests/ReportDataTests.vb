''' <summary>
''' Checks the figures that the yearly, comparison and monthly report classes build from seeded
''' budgets and actuals, and also the licence digest. Ratios are percentages of sales. In the target
''' month, department 01 has sales 200, positive costs 50 and 300 and a negative cost of 20, giving
''' the 175 and 10 seen throughout.
''' </summary>
Public Class ReportDataTests
    Inherits ProgramTest

    Private Shared Function Amounts(ByVal tbl As DataTable) As String()
        Return tbl.Rows.Cast(Of DataRow)().Select(Function(r) r("金額").ToString).ToArray()
    End Function

    Public Sub New()
        SaveMasters()
        SaveYosan("2025", "2025/04", "01,00,500", "02,00,300")
        SaveYosan("2025", "2025/06", "01,00,500", "01,10,600")
        SaveJisseki("2025/06", "01,00,200", "01,10,50", "01,20,300", "01,30,-20", "01,99,-130",
                    "02,00,100", "02,10,40", "999,00,300", "999,10,90")
        SaveJisseki("2025/05", "01,00,100", "01,10,30")
        SaveJisseki("2024/06", "01,00,100", "01,10,130")
    End Sub

    <Fact>
    Public Sub YearFiguresHoldTheYearsBudgetAndEachMonthFromTheFirst()
        Dim obj As New cls年度別実績("01", "2025", #4/1/2025#, #6/1/2025#)
        ' Index 0 is the year's budget, 500 plus 500. Indexes 1 to 3 hold each month's sales from
        ' the start month, with 0 where none was saved.
        Assert.Equal({1000, 0, 100, 200}, {obj(0), obj(1), obj(2), obj(3)})
        Assert.Equal(175.0, obj.MaxPlusY)
        Assert.Equal(10.0, obj.MaxMinusY)
        Assert.Equal({"50", "300"}, Amounts(obj.DataForGraph(3, "+")))
        Assert.Equal({"20"}, Amounts(obj.DataForGraph(3, "-")))
    End Sub

    <Fact>
    Public Sub ComparisonFiguresHoldBudgetActualAndTheYearBefore()
        Dim obj As New cls比較実績("01", "当月", "2025", #4/1/2025#, #6/1/2025#)
        Assert.Equal({500, 200, 100}, {obj(0), obj(1), obj(2)})
        Assert.Equal(175.0, obj.MaxPlusY)
        Assert.Equal({"600"}, Amounts(obj.DataForGraph(0, "+")))
        Dim objTotal As New cls比較実績("01", "期累計", "2025", #4/1/2025#, #6/1/2025#)
        ' Over the period, the budget is 1000 and the actual is 100 plus 200. The top ratio is
        ' last year's 130 over 100, and the negative one is 20 over 300.
        Assert.Equal({1000, 300, 100}, {objTotal(0), objTotal(1), objTotal(2)})
        Dim objCompany As New cls比較実績("999", "当月", "2025", #4/1/2025#, #4/1/2025#)
        ' With no budget saved under 999, the company budget is both departments summed: 500 plus
        ' 300.
        Assert.Equal(800, objCompany(0))
        Assert.Equal(130.0, objTotal.MaxPlusY)
        Assert.Equal(20.0 / 3, objTotal.MaxMinusY, 6)
    End Sub

    <Fact>
    Public Sub MonthFiguresHoldEachDepartmentAndTheCompanyTotal()
        Dim obj As New cls月別実績("2025", "06")
        Assert.Equal({200, 100, 300}, {obj("01"), obj("02"), obj("999")})
        Assert.Equal(175.0, obj.MaxPlusY)
        Assert.Equal(10.0, obj.MaxMinusY)
        ' The company graph takes the saved 999 row, 90, not the department sums.
        Assert.Equal({"90"}, Amounts(obj.DataForGraph("999", "+")))
    End Sub

    <Fact>
    Public Sub LicenceKeyIsTheMD5OfNameCopyrightAndCompany()
        Assert.Equal("b8bf6f15b765f3f6340cec5831ae4ee7", gfstrMakeMD5Hash("CalbeTo", "(c) 2026 Test", "ABC"))
    End Sub
End Class
