Imports System.Configuration
Imports Npgsql

''' <summary>
''' The tests' rows in the database that the start command sets up. Every test empties the tables
''' and inserts its own, so the tests run one at a time.
''' </summary>
Module TestData

    ''' <summary>Empties the tables and adds two CSC, two DTC and the two DPC codes.</summary>
    Sub Reset()
        Exec("TRUNCATE dbc, csc, dtc, dpc, ddc RESTART IDENTITY; " &
             "INSERT INTO csc VALUES ('W1', 'Ward 1'), ('W2', 'Ward 2'); " &
             "INSERT INTO dtc VALUES ('SD', 'Soft diet'), ('DB', 'Diabetic'); " &
             "INSERT INTO dpc VALUES ('B', 'Booked'), ('C', 'Cancelled')")
    End Sub

    ''' <summary>Inserts a booking dated daysAgo days before today.</summary>
    Sub Book(ByVal daysAgo As Integer, Optional ByVal dietType As String = "V", Optional ByVal approval As String = "N",
             Optional ByVal billed As String = "N", Optional ByVal csc As String = "W1", Optional ByVal dtc As String = "SD",
             Optional ByVal dpc As String = "B")
        Exec("INSERT INTO dbc (dbc_date, dbc_diettype, dbc_approval, dbc_billed, dbc_csc_code, dbc_dtc_code, dbc_dpc_code) " &
             "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)", Date.Today.AddDays(-daysAgo), dietType, approval, billed, csc, dtc, dpc)
    End Sub

    Sub Exec(ByVal sql As String, ByVal ParamArray values() As Object)
        Using connection As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("Dietary").ConnectionString)
            connection.Open()
            Using command As New NpgsqlCommand(sql, connection)
                For i As Integer = 0 To values.Length - 1
                    command.Parameters.AddWithValue("p" & i, values(i))
                Next
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

End Module
