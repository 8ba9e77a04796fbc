Imports System.Configuration
Imports System.Net
Imports System.Web.Script.Serialization

''' <summary>The page as the started site serves it (the README's start command).</summary>
Public Class SiteTests

    <Fact>
    Public Sub PageHoldsTheChartsAndItsPageMethodsAnswerJson()
        ' This class has no constructor that resets, so the test empties the tables itself.
        Reset()
        Book(0, "V") : Book(0, "N")
        ' SiteUrl must end with a slash for this path to join.
        Dim page As String = ConfigurationManager.AppSettings("SiteUrl") & "Dietary/DietaryQuickview.aspx"
        Using client As New WebClient()
            Dim html As String = client.DownloadString(page)
            For Each method As String In {"LoadTodayDietBooking", "DietBookingChart", "DietBookingCancelChart", "DietBookingVsCancelChart", "DietApprovalChart", "LoadDailyDiet"}
                Assert.Contains("<div id=""" & method & """>", html)
                Assert.Contains("PageMethods." & method & "=", html)
            Next
            ' A page method is called by POSTing JSON to the page path plus the method name; the
            ' reply wraps the string in a "d" field, which must equal the direct call's result.
            client.Headers(HttpRequestHeader.ContentType) = "application/json"
            Dim answer = New JavaScriptSerializer().Deserialize(Of Dictionary(Of String, String))(client.UploadString(page & "/LoadTodayDietBooking", "{}"))
            Assert.Equal(Dietary_DietaryQuickview.LoadTodayDietBooking(), answer("d"))
            Assert.Contains("name='Veg'  value='1'", answer("d"))
        End Using
    End Sub

End Class
