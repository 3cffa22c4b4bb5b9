Imports System.Globalization
Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Npgsql
Imports NpgsqlTypes
Imports OpenQA.Selenium
Imports OpenQA.Selenium.Chrome
Imports OpenQA.Selenium.Support.UI

''' <summary>Reaches the site that site.sh started: its database, the page over HTTP and in Chromium.</summary>
Public Module Site
    Public Const Root As String = "http://127.0.0.1:8080/"
    Public Const PageUrl As String = Root & "src/PatientAuditLog.aspx"
    Private ReadOnly Numbers As New Random()

    Public Function Day(value As Date) As String
        Return value.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Eight digits that no other row holds, for a test's own patient ID or IP #.</summary>
    Public Function NewNumber() As String
        Return Numbers.Next(10000000, 99999999).ToString()
    End Function

    ''' <summary>Writes an audit row, and its module "Test XX", as the hospital system would.</summary>
    Public Sub AddRow(moduleCode As String, at As Date, ptNo As String, Optional ipNo As String = "", Optional action As String = "M")
        Using connection As New NpgsqlConnection("Host=127.0.0.1;Database=auditlog;Username=auditlog;Password=auditlog")
            connection.Open()
            Using command As New NpgsqlCommand("INSERT INTO AUDIT_MODULE VALUES (@m, 'Test ' || @m) ON CONFLICT DO NOTHING;" &
                    " INSERT INTO PATIENT_AUDIT VALUES (@d, @m, 'DOC/1', @p, @i, 'Bill', @a, 'old', 'new', 'clerk')", connection)
                command.Parameters.AddWithValue("m", moduleCode)
                command.Parameters.AddWithValue("d", NpgsqlDbType.Timestamp, at)
                command.Parameters.AddWithValue("p", ptNo)
                command.Parameters.AddWithValue("i", ipNo)
                command.Parameters.AddWithValue("a", action)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Function SignedIn() As HttpClient
        Dim client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()})
        client.PostAsync(Root & "stubs/Login.aspx", New FormUrlEncodedContent(New Dictionary(Of String, String) From {
            {"UserName", "tester"}, {"HoCode", "HO"}})).Result.EnsureSuccessStatusCode()
        Return client
    End Function

    ''' <summary>Opens the page, then posts it back as its form does: today's dates, module All, activity All, then the given fields.</summary>
    Public Function PostBack(client As HttpClient, target As String, ParamArray fields() As String) As HttpResponseMessage
        Dim page As String = client.GetStringAsync(PageUrl).Result
        Dim form As New Dictionary(Of String, String) From {
            {"__EVENTTARGET", target}, {"__VIEWSTATE", Regex.Match(page, "id=""__VIEWSTATE"" value=""([^""]*)""").Groups(1).Value},
            {"ddlModule", "ALL"}, {"ddlActivity", ""}, {"txtFrom", Day(Date.Today)}, {"txtTo", Day(Date.Today)}}
        For i As Integer = 0 To fields.Length - 1 Step 2
            form(fields(i)) = fields(i + 1)
        Next
        Return client.PostAsync(PageUrl, New FormUrlEncodedContent(form)).Result
    End Function

    ''' <summary>Headless Chromium, signed in as "tester" of hospital HO at the page (with the query given), once the page has loaded.</summary>
    Public Function Browser(Optional query As String = "") As ChromeDriver
        Dim options As New ChromeOptions With {.BinaryLocation = "/usr/bin/chromium"}
        options.AddArguments("--headless", "--no-sandbox", "--disable-gpu", "--disable-background-networking",
                             "--disable-component-update", "--disable-sync", "--no-first-run")
        Dim driver As New ChromeDriver(ChromeDriverService.CreateDefaultService("/usr/bin", "chromedriver"), options)
        driver.Navigate().GoToUrl(PageUrl & query)
        driver.FindElement(By.Name("UserName")).SendKeys("tester")
        driver.FindElement(By.Name("HoCode")).SendKeys("HO")
        driver.FindElement(By.Id("btnSignIn")).Click()
        Wait(driver).Until(Function(d) d.FindElement(By.Id("txtFrom")))
        Return driver
    End Function

    Public Function Wait(driver As IWebDriver) As WebDriverWait
        Dim result As New WebDriverWait(driver, TimeSpan.FromSeconds(15))
        result.IgnoreExceptionTypes(GetType(NoAlertPresentException), GetType(NoSuchElementException))
        Return result
    End Function

    ''' <summary>Clicks a button in the update panel and waits until the panel's content is replaced.</summary>
    Public Sub ClickAndWait(driver As IWebDriver, id As String)
        Dim before As IWebElement = driver.FindElement(By.Id("txtFrom"))
        driver.FindElement(By.Id(id)).Click()
        Wait(driver).Until(Function(d) IsStale(before))
    End Sub

    Private Function IsStale(element As IWebElement) As Boolean
        Try
            element.GetAttribute("id")
            Return False
        Catch ex As StaleElementReferenceException
            Return True
        End Try
    End Function

    ''' <summary>The text of the result grid, hidden rows included.</summary>
    Public Function Rows(driver As IWebDriver) As String
        Return driver.FindElement(By.Id("divrptAuditLog")).GetAttribute("textContent")
    End Function
End Module
