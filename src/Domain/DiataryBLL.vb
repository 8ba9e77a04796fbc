Imports System.Configuration
Imports System.Data
Imports Npgsql
Imports NpgsqlTypes

Namespace Cylaza.Sysatro.CAS.Domain
    ''' <summary>
    ''' Data layer of the dietary quick view: each member returns the rows of one chart from the
    ''' PostgreSQL database named by the "Dietary" connection string (schema: Schema.sql).
    ''' A period type is TODAY, YESTER, WEEKLY (7 days back to today) or MONTHLY (30 days back to
    ''' today); any other type counts no rows.
    ''' </summary>
    Public Class DiataryBLL

        ''' <summary>The DPC code of a cancelled booking.</summary>
        Private Const Cancelled As String = "C"

        Public Function LoadTodayDietBooking() As DataTable
            Return Query("SELECT dbc_diettype, count(*) AS cnt FROM dbc WHERE dbc_date BETWEEN @from AND @to GROUP BY dbc_diettype ORDER BY dbc_diettype", "TODAY")
        End Function

        Public Function DietBookingChart(ByVal type As String) As DataTable
            Return Query("SELECT csc_desc, count(*) AS cnt FROM dbc JOIN csc ON csc_code = dbc_csc_code WHERE dbc_date BETWEEN @from AND @to GROUP BY csc_code, csc_desc ORDER BY csc_desc", type)
        End Function

        Public Function DietBookingCancelChart(ByVal type As String) As DataTable
            Return Query("SELECT dtc_desc, count(*) AS cnt FROM dbc JOIN dtc ON dtc_code = dbc_dtc_code WHERE dbc_date BETWEEN @from AND @to AND dbc_dpc_code = @cancelled GROUP BY dtc_code, dtc_desc ORDER BY dtc_desc", type)
        End Function

        Public Function DietBookingVsCancelChart(ByVal type As String) As DataTable
            Return Query("SELECT dpc_desc, count(*) AS cnt FROM dbc JOIN dpc ON dpc_code = dbc_dpc_code WHERE dbc_date BETWEEN @from AND @to GROUP BY dpc_code, dpc_desc ORDER BY dpc_desc", type)
        End Function

        Public Function DietApprovalChart(ByVal type As String) As DataTable
            Return Query("SELECT dbc_approval, count(*) AS cnt FROM dbc WHERE dbc_date BETWEEN @from AND @to GROUP BY dbc_approval ORDER BY dbc_approval", type)
        End Function

        Public Function DietApprovalChartDetl(ByVal type As String) As DataTable
            Return Query("SELECT dbc_id, dbc_billed FROM dbc WHERE dbc_date BETWEEN @from AND @to ORDER BY dbc_id", type)
        End Function

        Public Function LoadDailyDietChart() As DataTable
            Return Query("SELECT ddc_description FROM ddc ORDER BY ddc_order", Nothing)
        End Function

        ''' <summary>Runs a query over the period of the given type, as @from and @to.</summary>
        Private Shared Function Query(ByVal sql As String, ByVal type As String) As DataTable
            Dim fromDate As Date = Date.Today
            Dim toDate As Date = Date.Today
            Select Case type
                Case "TODAY"
                Case "YESTER"
                    fromDate = Date.Today.AddDays(-1)
                    toDate = fromDate
                Case "WEEKLY"
                    fromDate = Date.Today.AddDays(-7)
                Case "MONTHLY"
                    fromDate = Date.Today.AddDays(-30)
                Case Else
                    toDate = fromDate.AddDays(-1) ' an empty period
            End Select
            Dim table As New DataTable
            Using connection As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("Dietary").ConnectionString)
                Using command As New NpgsqlCommand(sql, connection)
                    command.Parameters.AddWithValue("from", NpgsqlDbType.Date, fromDate)
                    command.Parameters.AddWithValue("to", NpgsqlDbType.Date, toDate)
                    command.Parameters.AddWithValue("cancelled", Cancelled)
                    Using adapter As New NpgsqlDataAdapter(command)
                        adapter.Fill(table)
                    End Using
                End Using
            End Using
            Return table
        End Function

    End Class
End Namespace
