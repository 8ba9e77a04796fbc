' Builds chart markup for dietary booking statistics and returns it to client script through
' shared web methods. Each method creates a new DiataryBLL, takes one DataTable from it, and when
' rows come back wraps them in a graph element: its xAxisName labels the period and it holds
' colour-coded set elements. A table that is Nothing or empty gives an empty string, so the caller
' must handle the no-data case. The methods share no state, since each call builds its own
' StringBuilder, so they can be called in any order. Period-based methods read their period key
' from paramData("type").
Imports System.Data
Imports System.Web.UI
Imports Cylaza.Sysatro.CAS.Domain
Imports System.Web.Services

''' <summary>
''' Marking the page with IRequiresSessionState gives its handler read-write session state, while
''' all the work is done by the shared web methods below.
''' </summary>
Public Class Dietary_DietaryQuickview
    Inherits Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Declared to match controls in the page markup; the methods in this class never touch them.
    ''' </summary>
    Protected WithEvents divLoadMessage As Global.System.Web.UI.UpdateProgress

    Protected WithEvents UpdatePanel1 As Global.System.Web.UI.UpdatePanel

    ''' <summary>
    ''' CType throws InvalidCastException if the context profile is not a DefaultProfile.
    ''' </summary>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    ''' <summary>
    ''' As with Profile, the cast throws if the running application instance is not the global_asax
    ''' type.
    ''' </summary>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

#Region "Page Events"

#End Region

    ''' <summary>
    ''' Emits one set per row, with the count taken from the cnt column. For example, rows (V, 12)
    ''' and (N, 5) give a green Veg bar of 12 and an amber Non-Veg bar of 5.
    ''' </summary>
    <WebMethod()> Public Shared Function LoadTodayDietBooking() As String
        Dim dTodayBooking As New DataTable
        Dim GraphString As New System.Text.StringBuilder
        dTodayBooking = New DiataryBLL().LoadTodayDietBooking
        If Not IsNothing(dTodayBooking) AndAlso dTodayBooking.Rows.Count > 0 Then
            ' Formatting with InvariantCulture and an explicit pattern keeps the label as
            ' dd/MM/yyyy whatever the server culture is.
            GraphString.Append("<graph xAxisName='Today(" & Date.Today.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & ")' yAxisName='Count'>")
            For Each r As DataRow In dTodayBooking.Rows
                ' Only the exact value "V" is labelled Veg; every other diet type value falls
                ' through to the Non-Veg bar.
                If r("DBC_DIETTYPE") = "V" Then
                    GraphString.Append("<set color='339900' name='Veg'  value='" & r("cnt") & "' toolText='' showName='0' />")
                Else
                    GraphString.Append("<set color='FFCC33' name='Non-Veg'  value='" & r("cnt") & "' toolText='' showName='0' />")
                End If
            Next
            GraphString.Append("</graph>")
        End If
        Return GraphString.ToString()
    End Function

    ''' <summary>
    ''' Looking up "type" with the Dictionary indexer throws KeyNotFoundException if the client
    ''' omits that key. The same value picks both the data query and the axis label.
    ''' </summary>
    <WebMethod()> Public Shared Function DietBookingChart(ByVal paramData As Dictionary(Of String, String)) As String

        Dim dBookingchart As New DataTable
        Dim GraphString As New System.Text.StringBuilder
        dBookingchart = New DiataryBLL().DietBookingChart(paramData("type"))
        If Not IsNothing(dBookingchart) AndAlso dBookingchart.Rows.Count > 0 Then
            ' YESTER, WEEKLY and MONTHLY are the only keys that write the opening graph tag here.
            If paramData("type") = "YESTER" Then
                GraphString.Append("<graph xAxisName='Yesterday(" & Date.Today.AddDays(-1).ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & ")' yAxisName='Count'>")
            ElseIf paramData("type") = "WEEKLY" Then
                ' The label runs from seven days ago through today. For example, if today is the
                ' 10th, it reads from the 3rd to the 10th.
                GraphString.Append("<graph xAxisName='" & Date.Today.AddDays(-7).ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & " - " & Date.Today.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "' yAxisName='Count'>")
            ElseIf paramData("type") = "MONTHLY" Then
                GraphString.Append("<graph xAxisName='" & Date.Today.AddDays(-30).ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & " - " & Date.Today.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "' yAxisName='Count'>")
            End If

            ' Every row gets the same green colour, so rows are told apart only by their csc_desc
            ' name.
            For Each r As DataRow In dBookingchart.Rows
                GraphString.Append("<set color='339900' name='" & r("csc_desc") & "'  value='" & r("cnt") & "' toolText='' showName='0' />")
            Next
            GraphString.Append("</graph>")
        End If
        Return GraphString.ToString()
    End Function

    ''' <summary>
    ''' Same layout as the booking chart, but it recognises TODAY rather than YESTER, and it draws
    ''' red bars named from DTC_DESC.
    ''' </summary>
    <WebMethod()> Public Shared Function DietBookingCancelChart(ByVal paramData As Dictionary(Of String, String)) As String
        Dim dBookingcancelchart As New DataTable
        Dim GraphString As New System.Text.StringBuilder
        dBookingcancelchart = New DiataryBLL().DietBookingCancelChart(paramData("type"))
        If Not IsNothing(dBookingcancelchart) AndAlso dBookingcancelchart.Rows.Count > 0 Then
            If paramData("type") = "TODAY" Then
                GraphString.Append("<graph xAxisName='Today(" & Date.Today.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & ")' yAxisName='Count'>")
            ElseIf paramData("type") = "WEEKLY" Then
                GraphString.Append("<graph xAxisName='" & Date.Today.AddDays(-7).ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & " - " & Date.Today.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "' yAxisName='Count'>")
            ElseIf paramData("type") = "MONTHLY" Then
                GraphString.Append("<graph xAxisName='" & Date.Today.AddDays(-30).ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & " - " & Date.Today.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "' yAxisName='Count'>")
            End If
            For Each r As DataRow In dBookingcancelchart.Rows
                GraphString.Append("<set color='A10303' name='" & r("DTC_DESC") & "'  value='" & r("cnt") & "' toolText='' showName='0' />")
            Next
            GraphString.Append("</graph>")
        End If
        Return GraphString.ToString()
    End Function

    ''' <summary>
    ''' Same layout again, with TODAY, WEEKLY and MONTHLY periods and purple bars named from
    ''' DPC_DESC.
    ''' </summary>
    <WebMethod()> Public Shared Function DietBookingVsCancelChart(ByVal paramData As Dictionary(Of String, String)) As String
        Dim dBookingVsCancelchart As New DataTable
        Dim GraphString As New System.Text.StringBuilder
        dBookingVsCancelchart = New DiataryBLL().DietBookingVsCancelChart(paramData("type"))
        If Not IsNothing(dBookingVsCancelchart) AndAlso dBookingVsCancelchart.Rows.Count > 0 Then
            If paramData("type") = "TODAY" Then
                GraphString.Append("<graph xAxisName='Today(" & Date.Today.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & ")' yAxisName='Count'>")
            ElseIf paramData("type") = "WEEKLY" Then
                GraphString.Append("<graph xAxisName='" & Date.Today.AddDays(-7).ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & " - " & Date.Today.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "' yAxisName='Count'>")
            ElseIf paramData("type") = "MONTHLY" Then
                GraphString.Append("<graph xAxisName='" & Date.Today.AddDays(-30).ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & " - " & Date.Today.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "' yAxisName='Count'>")
            End If
            For Each r As DataRow In dBookingVsCancelchart.Rows
                GraphString.Append("<set color='9B72CF' name='" & r("DPC_DESC") & "'  value='" & r("cnt") & "' toolText='' showName='0' />")
            Next
            GraphString.Append("</graph>")
        End If
        Return GraphString.ToString()
    End Function

    ''' <summary>
    ''' Reduces two tables to exactly three bars. Booking is the sum of cnt over all summary rows.
    ''' Approved is the sum of cnt over summary rows with DBC_Approval='Y'. Billed is the number of
    ''' detail rows with DBC_Billed='Y'. Example: summary rows (Y,4) and (N,3) with five detail
    ''' rows, two of them billed, give 7, 4 and 2.
    ''' </summary>
    <WebMethod()> Public Shared Function DietApprovalChart(ByVal paramData As Dictionary(Of String, String)) As String
        Dim dApprovalChart As New DataTable
        Dim dApprovalChartDetl As New DataTable
        Dim GraphString As New System.Text.StringBuilder
        Dim dApproved As Long
        dApprovalChart = New DiataryBLL().DietApprovalChart(paramData("type"))
        ' Both queries run before any check, so the detail query is issued even when the summary
        ' turns out empty.
        dApprovalChartDetl = New DiataryBLL().DietApprovalChartDetl(paramData("type"))

        If Not IsNothing(dApprovalChart) AndAlso dApprovalChart.Rows.Count > 0 Then
            Dim sbilled As String
            If paramData("type") = "TODAY" Then
                GraphString.Append("<graph xAxisName='Today(" & Date.Today.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & ")' yAxisName='Count'>")
            ElseIf paramData("type") = "WEEKLY" Then
                GraphString.Append("<graph xAxisName='" & Date.Today.AddDays(-7).ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & " - " & Date.Today.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "' yAxisName='Count'>")
            ElseIf paramData("type") = "MONTHLY" Then
                GraphString.Append("<graph xAxisName='" & Date.Today.AddDays(-30).ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & " - " & Date.Today.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "' yAxisName='Count'>")
            End If

            ' The empty filter string makes the sum cover every row. Option Strict off lets the
            ' Object result convert to Long.
            Dim dbooking As Long = dApprovalChart.Compute("sum(cnt)", "")
            Dim ssFilterData As Integer = dApprovalChart.Select("DBC_Approval='Y'", "").Count()
            ' Compute over a filter that matches nothing returns DBNull, which cannot convert to
            ' Long. So the sum is taken only when approved rows exist; otherwise dApproved keeps
            ' its default of 0.
            If ssFilterData > 0 Then
                dApproved = dApprovalChart.Compute("sum(cnt)", "DBC_Approval='Y'")
            End If
            ' This counts rows rather than summing cnt. The detail table is used without a Nothing
            ' check, so the line relies on the second query returning a table whenever the summary
            ' has rows.
            sbilled = dApprovalChartDetl.Select("DBC_Billed='Y'", "").Count()
            GraphString.Append("<set color='0066CC' name='Booking'  value='" & dbooking & "' toolText='' showName='0' />")
            GraphString.Append("<set color='D95000' name='Approved'  value='" & dApproved & "' toolText='' showName='0' />")
            GraphString.Append("<set color='339900' name='Billed'  value='" & sbilled & "' toolText='' showName='0' />")
            GraphString.Append("</graph>")
        End If
        Return GraphString.ToString()
    End Function

    ''' <summary>
    ''' Builds a pyramid-style graph in which every segment has value 1 and hides its value, so
    ''' segments are the same size and show only their DDC_DESCRIPTION text.
    ''' </summary>
    <WebMethod()> Public Shared Function LoadDailyDiet() As String
        Dim dDailyDiet As New DataTable
        Dim GraphString As New System.Text.StringBuilder
        Dim counter As Integer
        Dim cnt As Integer = 101
        dDailyDiet = New DiataryBLL().LoadDailyDietChart()

        If Not IsNothing(dDailyDiet) AndAlso dDailyDiet.Rows.Count > 0 Then
            GraphString.Append("<graph pyramidyscale='40' yAxisName='Desc'>")
            For Each r As DataRow In dDailyDiet.Rows
                ' counter starts at 0 by default, so only the first six rows are emitted. For
                ' example, nine rows give six sets, and the remaining rows are still counted but
                ' skipped.
                If counter < 6 Then
                    GraphString.Append("<set color='339900' name='" & r("DDC_DESCRIPTION") & "'  value='1' toolText='' showName='0' showValue='0' />")
                    cnt = cnt + 100
                End If
                counter = counter + 1
            Next
            GraphString.Append("</graph>")
        End If
        Return GraphString.ToString()
    End Function
End Class
