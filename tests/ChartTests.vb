Imports System.Globalization

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The page methods, called as the page's script calls them, on rows that each test inserts.</summary>
Public Class ChartTests

    ''' <summary>
    ''' xUnit builds a new instance for every test, so this constructor empties the tables and
    ''' reseeds the codes before each test; with parallel runs turned off for the assembly, no two
    ''' tests share rows.
    ''' </summary>
    Public Sub New()
        Reset()
    End Sub

    ''' <summary>
    ''' Formats the day daysAgo days before today as dd/MM/yyyy in the invariant culture, the form
    ''' the expected axis labels use; Day(7) is the first day of a WEEKLY period.
    ''' </summary>
    Private Shared Function Day(ByVal daysAgo As Integer) As String
        Return Date.Today.AddDays(-daysAgo).ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Builds the argument each chart page method takes: a dictionary whose "type" key holds the
    ''' period type.
    ''' </summary>
    Private Shared Function Period(ByVal type As String) As Dictionary(Of String, String)
        Return New Dictionary(Of String, String) From {{"type", type}}
    End Function

    ''' <summary>
    ''' Expected markup of one bar; the two spaces before value must match exactly.
    ''' </summary>
    Private Shared Function Bar(ByVal color As String, ByVal name As String, ByVal value As Integer) As String
        Return "<set color='" & color & "' name='" & name & "'  value='" & value & "' toolText='' showName='0' />"
    End Function

    <Fact>
    Public Sub TodayDietBookingDrawsVegAndEveryOtherTypeAsNonVeg()
        ' Today's rows sort by diet type as N, V, X, so N and X are expected as two separate
        ' Non-Veg bars of 1, with Veg 2 between them; yesterday's Veg row falls outside TODAY.
        Book(0, "V") : Book(0, "V") : Book(0, "N") : Book(0, "X") : Book(1, "V")
        Assert.Equal("<graph xAxisName='Today(" & Day(0) & ")' yAxisName='Count'>" & Bar("FFCC33", "Non-Veg", 1) &
                     Bar("339900", "Veg", 2) & Bar("FFCC33", "Non-Veg", 1) & "</graph>", Dietary_DietaryQuickview.LoadTodayDietBooking())
    End Sub

    <Fact>
    Public Sub DietBookingChartCountsEachServiceCentre()
        ' The rows from today and from 7 days ago lie on the two ends of the WEEKLY range and both
        ' count, giving Ward 1 a count of 2.
        Book(0, csc:="W1") : Book(7, csc:="W1") : Book(3, csc:="W2")
        Assert.Equal("<graph xAxisName='" & Day(7) & " - " & Day(0) & "' yAxisName='Count'>" & Bar("339900", "Ward 1", 2) &
                     Bar("339900", "Ward 2", 1) & "</graph>", Dietary_DietaryQuickview.DietBookingChart(Period("WEEKLY")))
    End Sub

    <Fact>
    Public Sub DietBookingCancelChartCountsCancelledBookingsByDietType()
        ' Only the three rows with status C count, so the booked Diabetic row is left out; the
        ' bars come in description order.
        Book(0, dtc:="SD", dpc:="C") : Book(0, dtc:="SD", dpc:="C") : Book(0, dtc:="DB", dpc:="C") : Book(0, dtc:="DB", dpc:="B")
        Assert.Equal("<graph xAxisName='Today(" & Day(0) & ")' yAxisName='Count'>" & Bar("A10303", "Diabetic", 1) &
                     Bar("A10303", "Soft diet", 2) & "</graph>", Dietary_DietaryQuickview.DietBookingCancelChart(Period("TODAY")))
    End Sub

    <Fact>
    Public Sub DietBookingVsCancelChartCountsEachStatus()
        ' MONTHLY runs from 30 days ago through today, so both booked rows count.
        Book(0, dpc:="B") : Book(30, dpc:="B") : Book(12, dpc:="C")
        Assert.Equal("<graph xAxisName='" & Day(30) & " - " & Day(0) & "' yAxisName='Count'>" & Bar("9B72CF", "Booked", 2) &
                     Bar("9B72CF", "Cancelled", 1) & "</graph>", Dietary_DietaryQuickview.DietBookingVsCancelChart(Period("MONTHLY")))
    End Sub

    <Fact>
    Public Sub DietApprovalChartSumsBookingsAndApprovalsAndCountsBilledRows()
        ' Today's four rows give Booking 4, Approved 2 and Billed 2; yesterday's row adds to none
        ' of them.
        Book(0, approval:="Y", billed:="Y") : Book(0, approval:="Y") : Book(0, billed:="Y") : Book(0) : Book(1, approval:="Y", billed:="Y")
        Assert.Equal("<graph xAxisName='Today(" & Day(0) & ")' yAxisName='Count'>" & Bar("0066CC", "Booking", 4) &
                     Bar("D95000", "Approved", 2) & Bar("339900", "Billed", 2) & "</graph>", Dietary_DietaryQuickview.DietApprovalChart(Period("TODAY")))
    End Sub

    <Fact>
    Public Sub DietApprovalChartGivesNoApprovedWhereNoneIsApproved()
        ' Even with no approved row, an Approved bar with value 0 is expected.
        Book(0) : Book(0, billed:="Y")
        Assert.Contains(Bar("0066CC", "Booking", 2) & Bar("D95000", "Approved", 0) & Bar("339900", "Billed", 1),
                        Dietary_DietaryQuickview.DietApprovalChart(Period("TODAY")))
    End Sub

    <Fact>
    Public Sub LoadDailyDietDrawsTheFirstSixRowsInOrder()
        For i As Integer = 1 To 7
            ' Orders go in from 7 down to 1, so the expected ascending result shows that the order
            ' column sorts the rows, and the seventh row is expected to be dropped.
            Exec("INSERT INTO ddc VALUES (@p0, @p1)", 8 - i, "Meal " & (8 - i))
        Next
        Dim expected As String = String.Concat(Enumerable.Range(1, 6).Select(Function(i) "<set color='339900' name='Meal " & i & "'  value='1' toolText='' showName='0' showValue='0' />"))
        Assert.Equal("<graph pyramidyscale='40' yAxisName='Desc'>" & expected & "</graph>", Dietary_DietaryQuickview.LoadDailyDiet())
    End Sub

    <Theory>
    <InlineData("TODAY", 0, 0)>
    <InlineData("YESTER", 1, 1)>
    <InlineData("WEEKLY", 0, 7)>
    <InlineData("MONTHLY", 0, 30)>
    Public Sub PeriodCountsItsFirstAndLastDayAndNotTheDaysOutside(ByVal type As String, ByVal lastDay As Integer, ByVal firstDay As Integer)
        ' Books the period's last day, its first day, the day after the last and the day before
        ' the first. For TODAY that is today, today, tomorrow and yesterday, so only 2 count.
        Book(lastDay) : Book(firstDay) : Book(lastDay - 1) : Book(firstDay + 1)
        Assert.Contains(Bar("9B72CF", "Booked", 2), Dietary_DietaryQuickview.DietBookingVsCancelChart(Period(type)))
    End Sub

    <Fact>
    Public Sub NoRowsOrAnUnknownPeriodGivesTheEmptyString()
        ' Freshly reset tables are expected to give the empty string, not an empty graph.
        Assert.Equal("", Dietary_DietaryQuickview.LoadTodayDietBooking())
        Assert.Equal("", Dietary_DietaryQuickview.LoadDailyDiet())
        ' One cancelled, approved booking today gives every chart a row under TODAY, while DAILY,
        ' none of the four types, must still give "".
        Book(0, dpc:="C", approval:="Y")
        For Each chart As Func(Of Dictionary(Of String, String), String) In New Func(Of Dictionary(Of String, String), String)() {
                AddressOf Dietary_DietaryQuickview.DietBookingChart, AddressOf Dietary_DietaryQuickview.DietBookingCancelChart,
                AddressOf Dietary_DietaryQuickview.DietBookingVsCancelChart, AddressOf Dietary_DietaryQuickview.DietApprovalChart}
            Assert.Equal("", chart(Period("DAILY")))
            Assert.NotEqual("", chart(Period("TODAY")))
        Next
    End Sub

    <Fact>
    Public Sub RequestWithoutTypeThrows()
        ' A request with no "type" key is expected to raise KeyNotFoundException, as the
        ' Dictionary indexer does.
        Assert.Throws(Of KeyNotFoundException)(Function() Dietary_DietaryQuickview.DietBookingChart(New Dictionary(Of String, String)))
    End Sub

End Class
