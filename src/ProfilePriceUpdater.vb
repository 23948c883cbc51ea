' Fetches share prices over HTTP on a form timer and writes them into SQL Server watchlist tables,
' with the time of day and a set of checkboxes choosing what each run does. RefreshShareCodes
' fills the shared ShareCodes list from a database, and the per-symbol chart methods walk that
' list, request a short price feed for each code and update rows matched by symbol. A separate
' intraday page covers all symbols in one response and is passed line by line to a stored
' procedure through UpdateData. The timer handler disables itself while a run pumps events and
' re-enables afterwards. The form-level connection field is reassigned by every database step and
' closed on errors and when the form closes. LogEvent writes each message both to the log box and
' to a dated file.
Imports System.IO
Imports System.Net
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Environment
Imports System.Windows.Forms.MainMenu
Imports System.Globalization
Imports Microsoft.SqlServer.Management.Common

Public Class ProfilePriceUpdater

    ''' <summary>
    ''' Prefix of the per-symbol chart feed; callers append the trimmed code and a numprices count,
    ''' 2 for current and closing prices and 260 for history.
    ''' </summary>
    Dim srcURLChart As String = "http://prices.example/pmchart/prices/GetPricesTRI.asp?Shortname="
    ''' <summary>
    ''' Requested whole by UpdateCurrentPricesWebpage; one response carries lines for many symbols,
    ''' unlike the chart feed.
    ''' </summary>
    Dim srcURL As String = "http://prices.example/scripts/intraday/"
    Dim sConnectionStringWatchlist As String = My.Settings.SQLconnectionStringWatchlist
    Dim sConnectionStringHistoricalWatchlist As String = My.Settings.SQLconnectionStringHistoricalWatchlist
    ''' <summary>
    ''' Used only when CBDev is checked, as a second target that receives the same writes as the
    ''' main watchlist database.
    ''' </summary>
    Dim sConnectionStringWatchlistDev = My.Settings.SQLconnectionStringWatchlistDev
    ''' <summary>
    ''' Source database for the share code list loaded by RefreshShareCodes.
    ''' </summary>
    Dim sConnectionStringBelnoRex As String = My.Settings.SQLconnectionStringBelnoRex

    Dim symbolDataSet As DataSet
    ''' <summary>
    ''' Kept at form level and assigned only in RefreshShareCodes; closing that method's connection
    ''' ends the reader as well.
    ''' </summary>
    Dim rdr As SqlDataReader
    ''' <summary>
    ''' Shared by every database step: each one assigns a new SqlConnection here, so the catch
    ''' blocks and FormClosing close whichever connection was assigned last.
    ''' </summary>
    Dim connection As SqlConnection
    ''' <summary>
    ''' Holds the codes in query order. Each update loop reads it; RefreshShareCodes clears it only
    ''' after the query has run, so a failed open or query keeps the previous list.
    ''' </summary>
    Dim ShareCodes As New ArrayList
    ''' <summary>
    ''' Set at load and by btnStart_Click, and read only in btnStart_Click.
    ''' </summary>
    Dim ClosingPricesUpdate As Boolean
    ''' <summary>
    ''' Chooses the work by minutes since midnight. Example: 20:30 gives 1230, which falls in the
    ''' historical window above 1199 and below 1380. 19:30 gives 1170, which is above 1140, so the
    ''' app exits. 10:00 gives 600, which starts a normal run.
    ''' </summary>
    Private Sub chkTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTimer.Tick
        ' This test must come before the 1140 exit test, because the whole window lies above 1140
        ' and would otherwise always exit.
        If Now.TimeOfDay.TotalMinutes > 1199 And Now.TimeOfDay.TotalMinutes < 1380 Then
            ' As below, the timer is off while the run pumps events. The run ends by exiting.
            chkTimer.Enabled = False
            txtLog.Text &= "Updating historical prices using chart." & vbCrLf
            txtLog.ScrollToCaret()
            UpdateHistoricalPricesChart()
        Else

            ' Reached from 19:00 up to the start of the historical window, and again from 23:00 to
            ' midnight.
            If Now.TimeOfDay.TotalMinutes > 1140 Then
                LogEvent("After 1900 - exiting application")
                Application.Exit()
            Else
                ' Disabled first because the update loops call Application.DoEvents, which could
                ' otherwise deliver another Tick and re-enter this handler in the middle of a run.
                chkTimer.Enabled = False
                LogEvent("tick")
                ' The web page and chart updates both run when both boxes are checked; each method
                ' applies its own weekend and time-of-day guards.
                If CBWebpage.Checked Then
                    LogEvent("CBWebpage checked, updating with Web page")
                    UpdateCurrentPricesWebpage()
                Else
                    LogEvent("CBWebpage not checked")
                End If
                If CBChart.Checked Then
                    UpdateCurrentPricesChart()
                Else
                    LogEvent("CBChart not checked")
                End If

                ' Before 09:00, a checked closing-price box runs the combined close-and-spot
                ' update instead of the intraday close and maps steps. This branch also skips the
                ' exit-once check. Example: 08:30 gives Now.Hour 8, so this branch runs.
                If chkClosingPricesUpdate.Checked And Now.Hour < 9 Then
                    txtLog.Text &= "Updating closeprices." & vbCrLf
                    txtLog.ScrollToCaret()
                    UpdateClosingAndSpotPrices()
                    chkTimer.Enabled = True
                Else
                    ' From 09:00 on, or when the closing-price box is unchecked, the intraday
                    ' close and maps steps run, each only if its box is checked.
                    If cbClosePricesIntraday.Checked Then
                        txtLog.Text &= "Updating closeprices intraday." & vbCrLf
                        txtLog.ScrollToCaret()
                        UpdateClosingPrices()
                    End If
                    If cbMaps.Checked Then
                        UpdateMaps()
                    End If
                    chkTimer.Enabled = True
                    ' Lets queued UI messages run before a possible exit, so the log box shows the
                    ' run's last lines.
                    Application.DoEvents()
                    ' In exit-once mode, the first normal tick ends the application here.
                    If CBExitOnce.Checked Then
                        LogEvent("CBExitOnce is checked, exiting")
                        Application.Exit()
                    End If
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Restores the checkbox and proxy fields from settings, applies the 19:00 exit rule, starts
    ''' the timer with an interval taken from the text box, and loads the share codes before any
    ''' tick can run. In exit-once mode it runs one tick directly and then exits, so the app does a
    ''' single pass without waiting for the timer.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LogEvent("Starting up...")


        chkClosingPricesUpdate.Checked = My.Settings.chkClosingPricesUpdate
        cbClosePricesIntraday.Checked = My.Settings.cbClosePricesIntraday
        CBWebpage.Checked = My.Settings.CBWebpage
        cbUpdateHistoricalPrices.Checked = My.Settings.cbUpdateHistoricalPrices
        CBUseProxy.Checked = My.Settings.CBUseProxy
        TBProxyServer.Text = My.Settings.TBProxyServer
        TBDomain.Text = My.Settings.TBDomain
        TBUsername.Text = My.Settings.TBUsername
        TBPassword.Text = My.Settings.TBPassword
        CBExitOnce.Checked = My.Settings.cbExitAfterRunOnce
        CBVerbose.Checked = My.Settings.cbVerbose
        CBDev.Checked = My.Settings.cbDev
        cbMaps.Checked = My.Settings.cbUpdateMaps

        ' The historical window (see chkTimer_Tick) is left out of the 19:00 exit, so that a start
        ' inside it reaches the tick.
        If Now.TimeOfDay.TotalMinutes > 1140 And Not (Now.TimeOfDay.TotalMinutes > 1199 And Now.TimeOfDay.TotalMinutes < 1380) Then
            ' Same threshold as the exit test in chkTimer_Tick, so starting the app in this period
            ' does nothing.
            LogEvent("After 1900 - exiting application")
            Application.Exit()
        Else

            chkTimer.Enabled = True
            Try
                ' The text box holds seconds. Example: "30" becomes 30000 ms. Empty or non-numeric
                ' text, "0" (an interval below 1 is rejected by the timer), or a value large
                ' enough to overflow Integer when multiplied by 1000 all throw, and the catch
                ' falls back to 10000 ms.
                chkTimer.Interval = Integer.Parse(txtInterval.Text) * 1000
            Catch ex As Exception
                chkTimer.Interval = 10000
                LogEvent(ex.Message)
            End Try
            ClosingPricesUpdate = True
            ' Loads the codes now so that the first tick, or the direct call below, has a list to
            ' iterate.
            RefreshShareCodes()
            If CBExitOnce.Checked = True Then
                ' Runs one tick synchronously inside Load; the time-of-day branches in the handler
                ' decide what this pass does.
                chkTimer_Tick(New Object, New EventArgs)
            End If

            ' Exits even if the tick took the historical branch, which calls Application.Exit on
            ' its own as well.
            If CBExitOnce.Checked Then
                LogEvent("CBExitOnce is checked, exiting")
                Application.Exit()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Every *.sql file in sScriptDirectory is run against the prideDorAdmin database. No sorting
    ''' is applied, so scripts must not depend on running in a particular order. Each file has its
    ''' own Try, so one failing script does not stop the others.
    ''' </summary>
    Private Sub UpdateMaps()

        ' The outer Try catches failures before the loop starts, such as a missing or unreadable
        ' script directory, so the whole step is skipped with one log line.
        Try
            Dim sScriptDir As String = My.Settings.sScriptDirectory
            Dim sConnectionStringiTradeAdmin As String = My.Settings.SQLconnectionStringiTradeAdmin
            Dim di As New IO.DirectoryInfo(sScriptDir)
            Dim aryFi As IO.FileInfo() = di.GetFiles("*.sql")
            Dim fi As IO.FileInfo
            ' Logs the number of scripts found; zero means the loop does nothing and only the two
            ' progress lines appear.
            LogEvent(aryFi.Length)
            LogEvent("Updating Maps tables")
            Dim connection As SqlConnection
            For Each fi In aryFi
                Try
                    Dim strScript As String = File.ReadAllText(fi.FullName)
                    ' Each script gets a fresh connection wrapped in a ServerConnection, and the
                    ' full file text is passed in a single call.
                    connection = New SqlConnection(sConnectionStringiTradeAdmin)
                    Dim serverconn As ServerConnection = New ServerConnection(connection)
                    serverconn.ExecuteNonQuery(strScript)
                Catch ex As Exception
                    ' The null-conditional operator gives an empty inner message when there is no
                    ' inner exception, so the log line never throws here.
                    LogEvent(ex.Message & " " & ex.InnerException?.Message)
                End Try
            Next
            LogEvent("Done! Updating Maps tables")
        Catch ex As Exception
            LogEvent(ex.Message)
        End Try


    End Sub
    ''' <summary>
    ''' Reloads ShareCodes from the share database. It selects listed shares (Status 'L') whose
    ''' company type is F, S or L, or whose share type code is EXTF or EXTN, ordered by code. Errors
    ''' are logged and leave the list as far as the read got.
    ''' </summary>
    Private Sub RefreshShareCodes()
        Try

            LogEvent("Refreshing Share Code List")
            Dim dtStartDate As DateTime = DateAdd(DateInterval.Hour, -72, Now)
            Dim sDate As String = YYYYMMDDHHMM(dtStartDate)
            ' The WHERE clause also requires s.MainID = c.MainID, so shares without a matching
            ' company row are dropped even though the join is a left join.
            Dim sSQL As String = "select s.JSECode,c.Fullname,s.ShareType from shares s left join company c on c.MainID=s.MainID where ( c.type in('F','S','L') or s.ShareTypeCode in ('EXTF','EXTN') ) and s.MainID = c.MainID and s.Status = 'L' order by s.JSECode"
            connection = New SqlConnection(sConnectionStringBelnoRex)
            connection.Open()
            Dim command As SqlCommand = New SqlCommand(sSQL, connection)
            command.CommandType = CommandType.Text
            rdr = command.ExecuteReader()
            ' Cleared after ExecuteReader succeeds, so a connection or query failure keeps the old
            ' list, while a failure during the read leaves it partly filled.
            ShareCodes.Clear()
            While rdr.Read()
                If CBVerbose.Checked Then
                    LogEvent("Adding " & rdr(0).ToString)
                End If
                ' Stores the first column as an object; the update loops convert each item to
                ' String through their String loop variable.
                ShareCodes.Add(rdr(0))
            End While
            connection.Close()
        Catch ex As Exception
            LogEvent(ex.Message)
            ' Closes the form-level connection, which at this point may still be an earlier
            ' method's connection if the failure happened before the assignment above.
            If Not connection Is Nothing Then connection.Close()
        End Try
        ' Logged whether or not the refresh succeeded.
        LogEvent("Done Refreshing Share Code List")
    End Sub

    Private Sub RefreshShareCodesOld()
    End Sub

    ''' <summary>
    ''' Runs either one closing-price pass or one web-page pass, depending on the closing checkbox,
    ''' then clears that checkbox after a closing pass and restarts the timer.
    ''' </summary>
    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ClosingPricesUpdate = chkClosingPricesUpdate.Checked
        If ClosingPricesUpdate Then
            UpdateClosingPrices()
            ClosingPricesUpdate = False
            chkClosingPricesUpdate.Checked = False
        Else
            UpdateCurrentPricesWebpage()
        End If
        ' Multiplies the text by 10000 rather than 1000, so "3" gives 30000 ms; a non-numeric
        ' value throws out of the handler before the timer is re-enabled.
        chkTimer.Interval = Convert.ToInt32(txtInterval.Text) * (10000)
        chkTimer.Enabled = True

    End Sub

    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        chkTimer.Enabled = False
    End Sub

    ''' <summary>
    ''' For each code, it fetches a two-price chart feed and picks the row dated on the previous
    ''' trading day. It writes that row's fifth field as ClosePrice into the main watchlist table
    ''' and its delayed15 counterpart, and into the same two tables in the dev database when CBDev
    ''' is checked.
    ''' </summary>
    Private Sub UpdateClosingPrices()

        Dim DateYesterday As DateTime
        ' "1" is the marker for no price found. A feed value that is literally "1" is therefore
        ' treated as not found as well.
        Dim LastTradePrice As String = "1"
        Dim symbol As String
        Dim sSQL As String
        For Each symbol In ShareCodes
            Try
                ' Reset for each symbol so that a match from the previous code is never written
                ' under this one.
                LastTradePrice = "1"
                Dim srcThisURL As String = srcURLChart & symbol.Trim & "&numprices=2"
                Dim objWebRequest As WebRequest = WebRequest.Create(srcThisURL)
                If CBUseProxy.Checked Then
                    ' The port text is parsed for every request; a non-numeric port throws into
                    ' the per-symbol catch, so every symbol is skipped and logged.
                    Dim prxInternet As New WebProxy(TBProxyServer.Text, Integer.Parse(TBProxyPort.Text))
                    prxInternet.Credentials = New NetworkCredential(TBUsername.Text, TBPassword.Text, TBDomain.Text)
                    objWebRequest.Proxy = prxInternet
                End If
                Dim myWebResponse As HttpWebResponse = objWebRequest.GetResponse
                Console.WriteLine(myWebResponse.StatusDescription)
                Dim webStream As Stream = myWebResponse.GetResponseStream
                Dim reader As New StreamReader(webStream)

                Dim Data As String = reader.ReadToEnd
                myWebResponse.Close()
                Dim Lines As String()
                ' Splits on CR only. A following LF stays at the start of the next line, where
                ' Trim on the date field and the whitespace allowed by ToPrice absorb it.
                Lines = Data.Split(New Char() {Chr(13)})
                For Each Line As String In Lines
                    ' Any line containing '#' is skipped without parsing.
                    If InStr(Line, "#") > 0 Then
                    Else

                        Dim Values As String()
                        Values = Line.Split(New Char() {","})

                        ' Only more than one field is checked, but the close is read from
                        ' Values(4). A line with two to four fields throws, and the rest of this
                        ' symbol is skipped through the catch.
                        If Values.Length > 1 Then
                            DateYesterday = DateTime.Parse(Values(0).Trim)

                            ' DateDiff by day counts calendar-day boundaries, so the time in Now
                            ' does not matter. On Monday only a row three days old (the Friday) is
                            ' taken; on Tuesday to Friday only a row one day old; on weekends
                            ' nothing is taken. Example: on a Tuesday, a row dated Monday gives 1
                            ' and is used.
                            If (Now.DayOfWeek.ToString.Equals("Monday")) Then
                                If DateDiff(DateInterval.Day, DateYesterday, Now) = 3 Then
                                    LastTradePrice = Values(4)
                                End If
                            Else
                                If Now.DayOfWeek.ToString.Equals("Saturday") Then
                                    ' No update for Sat
                                ElseIf Now.DayOfWeek.ToString.Equals("Sunday") Then
                                    'No update for sundays
                                ElseIf DateDiff(DateInterval.Day, DateYesterday, Now) = 1 Then
                                    LastTradePrice = Values(4)
                                End If
                            End If
                        End If
                    End If
                Next
                ' Only symbols with a matched row touch the databases; the rest are skipped
                ' silently.
                If Not LastTradePrice.Equals("1") Then
                    LogEvent("Updating yesterday's closing price for : " & symbol & " = " & LastTradePrice & " - " & vbCrLf)

                    connection = New SqlConnection(sConnectionStringWatchlist)
                    connection.Open()

                    ' LIKE with the bare trimmed code and no wildcards matches only that exact
                    ' symbol, unless the code itself contains % or _.
                    sSQL = "UPDATE JSEWatchlist SET ClosePrice  = @ClosePrice, lastUpdated = @LastUpdated WHERE Symbol LIKE @Symbol;"
                    Dim sSqlDelayed As String = "UPDATE JSEWatchlistdelayed15 SET ClosePrice  = @ClosePrice, lastUpdated = @LastUpdated WHERE Symbol LIKE @Symbol;"
                    Dim command As SqlCommand = New SqlCommand(sSQL, connection)
                    command.CommandType = CommandType.Text
                    ' ToPrice parses with the invariant culture, so a '.' decimal feed value
                    ' converts the same way on any machine locale.
                    command.Parameters.AddWithValue("@ClosePrice", ToPrice(LastTradePrice))
                    ' lastUpdated receives the current time as a string in the machine's current
                    ' culture format, not as a DateTime parameter.
                    command.Parameters.AddWithValue("@LastUpdated", CStr(Now))
                    command.Parameters.AddWithValue("@Symbol", symbol.Trim)
                    command.ExecuteNonQuery()
                    Dim command2 As SqlCommand = New SqlCommand(sSqlDelayed, connection)
                    command2.CommandType = CommandType.Text
                    command2.Parameters.AddWithValue("@ClosePrice", ToPrice(LastTradePrice))
                    command2.Parameters.AddWithValue("@LastUpdated", CStr(Now))
                    command2.Parameters.AddWithValue("@Symbol", symbol.Trim)
                    command2.ExecuteNonQuery()
                    connection.Close()

                    ' The dev database receives the same two close-only updates on a separate
                    ' connection, opened after the main one is closed.
                    If CBDev.Checked Then
                        connection = New SqlConnection(sConnectionStringWatchlistDev)
                        connection.Open()
                        Dim sSQLDev As String = "UPDATE JSEWatchlist SET ClosePrice  = @ClosePrice, lastUpdated = @LastUpdated WHERE Symbol LIKE @Symbol;"
                        Dim sSqlDelayedDev As String = "UPDATE JSEWatchlistdelayed15 SET ClosePrice  = @ClosePrice, lastUpdated = @LastUpdated WHERE Symbol LIKE @Symbol;"
                        Dim commandDev As SqlCommand = New SqlCommand(sSQLDev, connection)
                        commandDev.CommandType = CommandType.Text
                        commandDev.Parameters.AddWithValue("@ClosePrice", ToPrice(LastTradePrice))
                        commandDev.Parameters.AddWithValue("@LastUpdated", CStr(Now))
                        commandDev.Parameters.AddWithValue("@Symbol", symbol.Trim)
                        commandDev.ExecuteNonQuery()
                        Dim command2Dev As SqlCommand = New SqlCommand(sSqlDelayedDev, connection)
                        command2Dev.CommandType = CommandType.Text
                        command2Dev.Parameters.AddWithValue("@ClosePrice", ToPrice(LastTradePrice))
                        command2Dev.Parameters.AddWithValue("@LastUpdated", CStr(Now))
                        command2Dev.Parameters.AddWithValue("@Symbol", symbol.Trim)
                        command2Dev.ExecuteNonQuery()
                        connection.Close()
                    End If

                    reader.Close()
                    webStream.Close()
                    myWebResponse.Close()
                    ' Keeps the form responsive between symbols; the timer is already disabled by
                    ' the caller, so no tick re-enters here.
                    Application.DoEvents()
                End If
            Catch ex As Exception
                LogEvent(ex.Message)
                ' A failure in any step, whether web, parse or either database, abandons just this
                ' symbol and moves on to the next code.
                If Not connection Is Nothing Then connection.Close()
            End Try
        Next
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Same feed, row selection and skip rules as UpdateClosingPrices, but in the main database
    ''' both tables also set LastTradePrice to the close, so the previous close becomes the spot
    ''' price as well. The dev database still gets only ClosePrice. It is run by the timer before
    ''' 09:00.
    ''' </summary>
    Private Sub UpdateClosingAndSpotPrices()

        Dim DateYesterday As DateTime
        Dim LastTradePrice As String = "1"
        Dim symbol As String
        Dim sSQL As String
        For Each symbol In ShareCodes
            Try
                LastTradePrice = "1"
                Dim srcThisURL As String = srcURLChart & symbol.Trim & "&numprices=2"
                Dim objWebRequest As WebRequest = WebRequest.Create(srcThisURL)
                If CBUseProxy.Checked Then
                    Dim prxInternet As New WebProxy(TBProxyServer.Text, Integer.Parse(TBProxyPort.Text))
                    prxInternet.Credentials = New NetworkCredential(TBUsername.Text, TBPassword.Text, TBDomain.Text)
                    objWebRequest.Proxy = prxInternet
                End If
                Dim myWebResponse As HttpWebResponse = objWebRequest.GetResponse
                Console.WriteLine(myWebResponse.StatusDescription)
                Dim webStream As Stream = myWebResponse.GetResponseStream
                Dim reader As New StreamReader(webStream)

                Dim Data As String = reader.ReadToEnd
                myWebResponse.Close()
                Dim Lines As String()
                Lines = Data.Split(New Char() {Chr(13)})
                For Each Line As String In Lines
                    If InStr(Line, "#") > 0 Then
                    Else

                        Dim Values As String()
                        Values = Line.Split(New Char() {","})

                        If Values.Length > 1 Then
                            DateYesterday = DateTime.Parse(Values(0).Trim)

                            If (Now.DayOfWeek.ToString.Equals("Monday")) Then
                                If DateDiff(DateInterval.Day, DateYesterday, Now) = 3 Then
                                    LastTradePrice = Values(4)
                                End If
                            Else
                                If Now.DayOfWeek.ToString.Equals("Saturday") Then
                                    ' No update for Sat
                                ElseIf Now.DayOfWeek.ToString.Equals("Sunday") Then
                                    'No update for sundays
                                ElseIf DateDiff(DateInterval.Day, DateYesterday, Now) = 1 Then
                                    LastTradePrice = Values(4)
                                End If
                            End If
                        End If
                    End If
                Next
                If Not LastTradePrice.Equals("1") Then
                    LogEvent("Updating yesterday's closing price for : " & symbol & " = " & LastTradePrice & " - " & vbCrLf)

                    connection = New SqlConnection(sConnectionStringWatchlist)
                    connection.Open()
                    ' Sets ClosePrice and LastTradePrice from the same @ClosePrice parameter.
                    sSQL = "UPDATE JSEWatchlist SET ClosePrice  = @ClosePrice, [LastTradePrice] = @ClosePrice , " & "lastUpdated = @LastUpdated WHERE Symbol LIKE @Symbol;"
                    Dim sSqlDelayed As String = "UPDATE JSEWatchlistdelayed15 SET ClosePrice  = @ClosePrice, lastUpdated = @LastUpdated WHERE Symbol LIKE @Symbol;"
                    Dim sSqlDelayed2 As String = "UPDATE JSEWatchlistdelayed15 SET ClosePrice  = @ClosePrice, [LastTradePrice] = @ClosePrice , " & "lastUpdated = @LastUpdated WHERE Symbol LIKE @Symbol;"
                    Dim command As SqlCommand = New SqlCommand(sSQL, connection)
                    command.CommandType = CommandType.Text
                    command.Parameters.AddWithValue("@ClosePrice", ToPrice(LastTradePrice))
                    command.Parameters.AddWithValue("@LastUpdated", CStr(Now))
                    command.Parameters.AddWithValue("@Symbol", symbol.Trim)
                    command.ExecuteNonQuery()
                    ' The delayed15 update here uses the statement that also sets LastTradePrice,
                    ' matching the main table update above.
                    Dim command2 As SqlCommand = New SqlCommand(sSqlDelayed2, connection)
                    command2.CommandType = CommandType.Text
                    command2.Parameters.AddWithValue("@ClosePrice", ToPrice(LastTradePrice))
                    command2.Parameters.AddWithValue("@LastUpdated", CStr(Now))
                    command2.Parameters.AddWithValue("@Symbol", symbol.Trim)
                    command2.ExecuteNonQuery()
                    connection.Close()

                    If CBDev.Checked Then
                        connection = New SqlConnection(sConnectionStringWatchlistDev)
                        connection.Open()
                        Dim sSQLDev As String = "UPDATE JSEWatchlist SET ClosePrice  = @ClosePrice, lastUpdated = @LastUpdated WHERE Symbol LIKE @Symbol;"
                        Dim sSqlDelayedDev As String = "UPDATE JSEWatchlistdelayed15 SET ClosePrice  = @ClosePrice, lastUpdated = @LastUpdated WHERE Symbol LIKE @Symbol;"
                        Dim commandDev As SqlCommand = New SqlCommand(sSQLDev, connection)
                        commandDev.CommandType = CommandType.Text
                        commandDev.Parameters.AddWithValue("@ClosePrice", ToPrice(LastTradePrice))
                        commandDev.Parameters.AddWithValue("@LastUpdated", CStr(Now))
                        commandDev.Parameters.AddWithValue("@Symbol", symbol.Trim)
                        commandDev.ExecuteNonQuery()
                        Dim command2Dev As SqlCommand = New SqlCommand(sSqlDelayedDev, connection)
                        command2Dev.CommandType = CommandType.Text
                        command2Dev.Parameters.AddWithValue("@ClosePrice", ToPrice(LastTradePrice))
                        command2Dev.Parameters.AddWithValue("@LastUpdated", CStr(Now))
                        command2Dev.Parameters.AddWithValue("@Symbol", symbol.Trim)
                        command2Dev.ExecuteNonQuery()
                        connection.Close()
                    End If

                    reader.Close()
                    webStream.Close()
                    myWebResponse.Close()
                    Application.DoEvents()
                End If
            Catch ex As Exception
                LogEvent(ex.Message)
                If Not connection Is Nothing Then connection.Close()
            End Try
        Next
        Application.DoEvents()
    End Sub


    Private Sub UpdateClosingPricesIntraday()
    End Sub

    ''' <summary>
    ''' Updates the current and previous prices of every code from the two-price chart feed. It does
    ''' nothing on weekends or after 18:00 (1080 minutes), and it reloads the code list on every
    ''' run. Both main tables are written, and the dev database is not touched.
    ''' </summary>
    Private Sub UpdateCurrentPricesChart()
        Dim LastPrice As String
        Dim commaPosition As Short
        Dim sCurrentPrice, symbol As String

        If (Now.DayOfWeek = DayOfWeek.Saturday) Or (Now.DayOfWeek = DayOfWeek.Sunday) Then
            txtLog.Text &= "Weekend - not updating using Chart." & vbCrLf
            Return
        End If

        If Now.TimeOfDay.TotalMinutes > 1080 Then
            txtLog.Text &= "After 1800 - not updating using Chart" & vbCrLf
            Return
        End If
        RefreshShareCodes()

        For Each symbol In ShareCodes
            Try
                ' InStr checks whether the lowercased code occurs anywhere inside the literal
                ' list, so the three listed codes and any code that is a substring of that text,
                ' such as "stx", jump to the Skip label without a request.
                If InStr("bgreen,stx40,stxfin", symbol.ToLower) > 0 Then GoTo Skip
                If CBVerbose.Checked Then
                    LogEvent("Updating " & symbol)
                End If
                ' Asks for two prices, the most recent two rows of the feed.
                Dim srcThisURL As String = srcURLChart & symbol.Trim & "&numprices=2"

                Dim objWebRequest As WebRequest = WebRequest.Create(srcThisURL)
                If CBUseProxy.Checked Then
                    Dim prxInternet As New WebProxy(TBProxyServer.Text, Integer.Parse(TBProxyPort.Text))
                    prxInternet.Credentials = New NetworkCredential(TBUsername.Text, TBPassword.Text, TBDomain.Text)
                    objWebRequest.Proxy = prxInternet
                End If

                Dim myWebResponse As HttpWebResponse = objWebRequest.GetResponse
                Console.WriteLine(myWebResponse.StatusDescription)
                Dim webStream As Stream = myWebResponse.GetResponseStream
                Dim reader As New StreamReader(webStream)

                Dim Data As String = reader.ReadToEnd
                myWebResponse.Close()
                ' Values are taken by counting commas back from the end of the whole response,
                ' across line breaks. Example: for text ending "a,b,c,d,e,f,g,h,i,j", two removals
                ' leave "…h", so LastPrice is "h". Six more removals leave "…b", so sCurrentPrice
                ' is "b". The order in which fields appear in the feed's rows is what gives these
                ' positions their meaning.
                commaPosition = Data.LastIndexOf(",")
                ' A response with no comma skips the update. One with too few commas makes a later
                ' Remove(-1) throw, and a response longer than 32767 characters overflows the
                ' Short position; both cases are caught and logged for this symbol.
                If Not commaPosition = -1 Then
                    Data = Data.Remove(commaPosition)
                    commaPosition = Data.LastIndexOf(",")
                    Data = Data.Remove(commaPosition)
                    commaPosition = Data.LastIndexOf(",")
                    LastPrice = Data.Substring(commaPosition + 1)

                    Data = Data.Remove(commaPosition)
                    commaPosition = Data.LastIndexOf(",")
                    Data = Data.Remove(commaPosition)
                    commaPosition = Data.LastIndexOf(",")
                    Data = Data.Remove(commaPosition)
                    commaPosition = Data.LastIndexOf(",")
                    Data = Data.Remove(commaPosition)
                    commaPosition = Data.LastIndexOf(",")
                    Data = Data.Remove(commaPosition)
                    commaPosition = Data.LastIndexOf(",")

                    Data = Data.Remove(commaPosition)
                    commaPosition = Data.LastIndexOf(",")
                    sCurrentPrice = Data.Substring(commaPosition + 1)
                    If CBVerbose.Checked Then
                        LogEvent(symbol & " = " & LastPrice & " - " & sCurrentPrice)
                    End If

                    connection = New SqlConnection(sConnectionStringWatchlist)
                    connection.Open()
                    ' The delayed15 table is updated before the main table, both on one
                    ' connection; LastTradePrice comes from the earlier field and ClosePrice from
                    ' the later one.
                    Dim sSqlDelayed As String = "UPDATE JSEWatchlistdelayed15 SET LastTradePrice = @LastTradePrice, ClosePrice  = @ClosePrice, lastUpdated = @LastUpdated WHERE Symbol LIKE @Symbol;"
                    Dim command2 As SqlCommand = New SqlCommand(sSqlDelayed, connection)
                    command2.CommandType = CommandType.Text
                    command2.Parameters.AddWithValue("@LastTradePrice", ToPrice(sCurrentPrice))
                    command2.Parameters.AddWithValue("@ClosePrice", ToPrice(LastPrice))
                    command2.Parameters.AddWithValue("@LastUpdated", CStr(Now))
                    command2.Parameters.AddWithValue("@Symbol", symbol.Trim)
                    If CBVerbose.Checked Then
                        LogEvent(command2.CommandText)
                    End If
                    command2.ExecuteNonQuery()
                    Dim sSQL As String = "UPDATE JSEWatchlist SET LastTradePrice = @LastTradePrice, ClosePrice  = @ClosePrice, lastUpdated = @LastUpdated WHERE Symbol LIKE @Symbol;"
                    Dim command As SqlCommand = New SqlCommand(sSQL, connection)
                    command.CommandType = CommandType.Text
                    command.Parameters.AddWithValue("@LastTradePrice", ToPrice(sCurrentPrice))
                    command.Parameters.AddWithValue("@ClosePrice", ToPrice(LastPrice))
                    command.Parameters.AddWithValue("@LastUpdated", CStr(Now))
                    command.Parameters.AddWithValue("@Symbol", symbol.Trim)
                    If CBVerbose.Checked Then
                        LogEvent(command.CommandText)
                    End If
                    command.ExecuteNonQuery()
                    connection.Close()

                End If
                reader.Close()
                webStream.Close()
                myWebResponse.Close()
                Application.DoEvents()
Skip:
            Catch ex As Exception
                LogEvent(ex.Message)
                If Not connection Is Nothing Then connection.Close()
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Fetches up to 260 prices per code and passes each row from the fifth line onward to
    ''' InsertHistoricalPrice. It reloads the code list first and ends the application when all
    ''' symbols have been tried, even if every one failed.
    ''' </summary>
    Private Sub UpdateHistoricalPricesChart()
        Dim symbol As String

        Dim Lines As String()
        Dim Values As String()
        RefreshShareCodes()
        For Each symbol In Me.ShareCodes
            Try
                ' The loop variable is reassigned to the trimmed code, so the log lines and the
                ' stored procedure get the trimmed form.
                symbol = symbol.Trim
                If CBVerbose.Checked Then
                    LogEvent("Updating " & symbol)
                End If
                Dim srcThisURL As String = srcURLChart & symbol.Trim & "&numprices=260"

                Dim objWebRequest As WebRequest = WebRequest.Create(srcThisURL)
                If CBUseProxy.Checked Then
                    Dim prxInternet As New WebProxy(TBProxyServer.Text, Integer.Parse(TBProxyPort.Text))
                    prxInternet.Credentials = New NetworkCredential(TBUsername.Text, TBPassword.Text, TBDomain.Text)
                    objWebRequest.Proxy = prxInternet
                End If

                Dim myWebResponse As HttpWebResponse = objWebRequest.GetResponse
                Dim webStream As Stream = myWebResponse.GetResponseStream
                Dim reader As New StreamReader(webStream)


                Dim Data As String = reader.ReadToEnd
                myWebResponse.Close()
                ' Splits on CR with a binary compare; the first four lines (indexes 0 to 3) are
                ' never parsed.
                Lines = Split(Data, Chr(13), , vbBinaryCompare)
                For iCounter As Integer = 4 To UBound(Lines)
                    Values = Lines(iCounter).Split(",")
                    ' Only four fields are required, but the price is Values(4). A four-field row,
                    ' or a price that is not an integer, throws and abandons the rest of this
                    ' symbol's rows, because the catch is outside the row loop.
                    If Values.Length > 3 Then
                        InsertHistoricalPrice(symbol, Values(0), Integer.Parse(Values(4)))
                    End If

                Next
                Application.DoEvents()
            Catch ex As Exception
                LogEvent(ex.Message)
            End Try
        Next
        LogEvent("Finished updating historical prices, exiting application")
        Application.Exit()
    End Sub
    ''' <summary>
    ''' Writes one row through the usp_InsertHistoricalPrice procedure, opening a new connection for
    ''' each row. A date that does not parse skips the row silently.
    ''' </summary>
    Private Sub InsertHistoricalPrice(ByVal Symbol As String, ByVal sDate As String, ByVal iLastTradePrice As Integer)
        Dim dtDate As DateTime
        ' TryParse uses the current culture, so the feed's date text must be parseable in the
        ' machine's locale; a leading LF from the CR split is tolerated as whitespace.
        If DateTime.TryParse(sDate, dtDate) Then
        Else
            Return
        End If
        txtLog.Text &= "Updating " & Symbol & " " & sDate & vbCrLf
        connection = New SqlConnection(sConnectionStringHistoricalWatchlist)
        Dim command As SqlCommand = New SqlCommand
        command.CommandText = "usp_InsertHistoricalPrice"
        command.Connection = connection
        command.CommandType = CommandType.StoredProcedure


        ' Add Parameters to SPROC
        command.Parameters.AddWithValue("@SecCde", Symbol)
        command.Parameters.AddWithValue("@Date", dtDate)
        command.Parameters.AddWithValue("@Price", iLastTradePrice)

        connection.Open()
        Try
            ' The reader is not read; closing the connection in Finally releases it, even when the
            ' procedure throws.
            command.ExecuteReader()
        Finally
            connection.Close()
        End Try
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Parses the intraday page into one stored-procedure call per symbol, for the main database
    ''' and the dev database when CBDev is checked. It runs only on weekdays from 09:00 (540
    ''' minutes) to 18:00 (1080 minutes). Example: 08:59 gives 539, so it returns without a request.
    ''' </summary>
    Private Sub UpdateCurrentPricesWebpage()
        If CBVerbose.Checked Then
            LogEvent("Updating current prices with Webpage.")
        End If

        If (Now.DayOfWeek = DayOfWeek.Saturday) Or (Now.DayOfWeek = DayOfWeek.Sunday) Then
            LogEvent("Weekend - not updating with webpage" & vbCrLf)
            Return
        End If
        If Now.TimeOfDay.TotalMinutes > 1080 Then
            LogEvent("After 1800 - not updating with webpage" & vbCrLf)
            Return
        End If

        If Now.TimeOfDay.TotalMinutes < 540 Then
            LogEvent("Before 0900 - not updating with webpage" & vbCrLf)
            Return
        End If

        Try

            Dim objWebRequest As WebRequest = WebRequest.Create(srcURL)
            If CBUseProxy.Checked Then
                Dim prxInternet As New WebProxy(TBProxyServer.Text, Integer.Parse(TBProxyPort.Text))
                prxInternet.Credentials = New NetworkCredential(TBUsername.Text, TBPassword.Text, TBDomain.Text)
                objWebRequest.Proxy = prxInternet
            End If

            Dim myWebResponse As HttpWebResponse = objWebRequest.GetResponse
            If CBVerbose.Checked Then
                LogEvent("Web response: " & myWebResponse.StatusDescription)
            End If
            Dim webStream As Stream = myWebResponse.GetResponseStream
            Dim reader As New StreamReader(webStream)

            Dim Data As String = reader.ReadToEnd
            myWebResponse.Close()
            Dim Lines As String()
            Dim Values As String()
            Dim LastTradePrice, LastTradeVolume, HighPrice, LowPrice As Integer
            Dim symbol As String
            Dim LastTradeDateTime As DateTime
            ' Splits on CR; each later line except the first keeps a leading LF in its first
            ' field.
            Lines = Data.Split(New Char() {Chr(13)})
            For Each Line As String In Lines
                Values = Line.Split(New Char() {","})
                symbol = Values(0).Trim
                ' The length test is on the untrimmed field, so a line holding only a leading LF
                ' (length 1) counts as a dummy entry, while a short code plus LF can pass.
                If Values(0).Length < 3 Then
                    ' dummy entry
                    GoTo LoopEnd
                End If

                ' The header row has "Symbol" as its first field and is skipped.
                If symbol.Equals("Symbol") Then Continue For
                ' Relies on implicit string-to-Integer conversion. A non-numeric value, or a line
                ' with fewer than six fields, throws into the outer catch, which ends the whole
                ' page run, not just this line.
                LastTradePrice = Values(1)

                LastTradeDateTime = Now

                ' A time that does not parse falls back to the current time, so the row is still
                ' written.
                If DateTime.TryParse(Values(2), LastTradeDateTime) Then
                Else
                    LastTradeDateTime = Now
                End If
                LastTradeVolume = Values(3)
                HighPrice = Values(4)
                LowPrice = Values(5)
                If CBVerbose.Checked Then
                    LogEvent("Updating " & symbol & " " & LastTradeDateTime & " " & LastTradePrice & " " & LastTradeVolume & " " & HighPrice & " " & LowPrice)
                End If
                UpdateData(sConnectionStringWatchlist, symbol, LastTradeDateTime, LastTradePrice, LastTradeVolume, HighPrice, LowPrice)
                If CBDev.Checked Then
                    UpdateData(sConnectionStringWatchlistDev, symbol, LastTradeDateTime, LastTradePrice, LastTradeVolume, HighPrice, LowPrice)
                End If

LoopEnd:
            Next

            reader.Close()
            webStream.Close()
            myWebResponse.Close()
            Application.DoEvents()
        Catch ex As Exception
            LogEvent(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Calls the prideDorUpdateJSEWatchlistAndDelayed procedure on the given connection string with
    ''' one symbol's values. The last trade time is sent as a "yyyyMMdd HH:mm" string from
    ''' YYYYMMDDHHMM; for example, hour 9 and minute 5 end in "09:05".
    ''' </summary>
    Private Sub UpdateData(ByVal connectionstring As String, ByVal Symbol As String, ByVal LastTradeTime As DateTime, ByVal LastTradePrice As Integer, ByVal TotalVolume As Integer, ByVal HighPrice As Integer, ByVal LowPrice As Integer)
        connection = New SqlConnection(connectionstring)
        Dim command As SqlCommand = New SqlCommand
        command.CommandText = "prideDorUpdateJSEWatchlistAndDelayed"
        command.Connection = connection
        command.CommandType = CommandType.StoredProcedure


        ' Add Parameters to SPROC
        command.Parameters.AddWithValue("@Symbol", Symbol)
        command.Parameters.AddWithValue("@LastTradeTime", YYYYMMDDHHMM(LastTradeTime))
        command.Parameters.AddWithValue("@LastTradePrice", LastTradePrice)
        command.Parameters.AddWithValue("@HighPrice", HighPrice)
        command.Parameters.AddWithValue("@LowPrice", LowPrice)
        command.Parameters.AddWithValue("@TotalVolume", TotalVolume)


        connection.Open()
        Try
            ' The reader result is not read; the Finally block closes the connection on both
            ' success and failure, and the exception still reaches the caller.
            command.ExecuteReader()
        Finally
            connection.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Uses the invariant culture with NumberStyles.Float: a sign, a '.' decimal point, an exponent
    ''' and surrounding whitespace (including CR and LF) are accepted. A thousands separator is not,
    ''' so "1,234" throws.
    ''' </summary>
    Private Function ToPrice(ByVal sPrice As String) As Decimal
        Return Decimal.Parse(sPrice, NumberStyles.Float, CultureInfo.InvariantCulture)
    End Function

    Private Sub GetUpdatesWorker_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles GetUpdatesWorker.DoWork

    End Sub

    ''' <summary>
    ''' Closes only the connection assigned last to the shared field; each update step has already
    ''' closed its own connections on its normal path.
    ''' </summary>
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If Not connection Is Nothing Then
            connection.Close()
        End If

    End Sub

    ''' <summary>
    ''' Writes the same timestamped line to the log box as LogEvent, but does not write to the log
    ''' file.
    ''' </summary>
    Public Sub DisplayFeedback(ByVal strData As String)
        txtLog.AppendText(Now.ToString & ": " & strData & ControlChars.NewLine)
        txtLog.SelectionStart = txtLog.TextLength
        txtLog.ScrollToCaret()
    End Sub

    ''' <summary>
    ''' Writes to the log box first, then appends "HH:mm:ss message" to a file named from the
    ''' settings base, today's YYYYMMDD and ".log", so a new file begins each day. It returns False
    ''' if the file write fails and echoes that error to the box.
    ''' </summary>
    Public Function LogEvent(ByVal strData As String, Optional ByVal ErrInfo As String = "") As Boolean

        txtLog.AppendText(Now.ToString & ": " & strData & ControlChars.NewLine)
        txtLog.SelectionStart = txtLog.TextLength
        txtLog.ScrollToCaret()


        Dim success As Boolean = False

        Dim Filename As String = My.Settings.LogfileNameBase & YYYYMMDD() & ".log"
        Try
            ' The writer is opened in append mode and closed on every call, so no file handle
            ' stays open between messages.
            Dim ClosePricesLog = New StreamWriter(Filename, True)
            strData = HHMMSS() & " " & strData
            ClosePricesLog.WriteLine(strData)
            ClosePricesLog.Close()
            success = True
        Catch ex As Exception
            success = False
            txtLog.AppendText(Now.ToString & ": " & ex.Message & ControlChars.NewLine)
        End Try
        Return success
    End Function

    ''' <summary>
    ''' Builds the current time as zero-padded "HH:mm:ss" by padding each part below 10 with a
    ''' leading "0"; for example, hour 7, minute 4 and second 9 give "07:04:09".
    ''' </summary>
    Function HHMMSS()

        Dim sTime As String = ""

        If Hour(Now) < 10 Then
            sTime = "0" & Hour(Now)
        Else
            sTime = Hour(Now)
        End If


        sTime = sTime & ":"

        If Minute(Now) < 10 Then
            sTime = sTime & "0" & Minute(Now)
        Else
            sTime = sTime & Minute(Now)
        End If


        sTime = sTime & ":"
        If Second(Now) < 10 Then
            sTime = sTime & "0" & Second(Now)
        Else
            sTime = sTime & Second(Now)
        End If

        Return (sTime)
    End Function

    ''' <summary>
    ''' Builds a "yyyyMMdd" stamp for today with zero-padded month and day, used in the log file
    ''' name; month 3 and day 7 give the year followed by "0307".
    ''' </summary>
    Function YYYYMMDD()

        Dim sDate As String = Year(Now)

        If Now.Month < 10 Then
            sDate = sDate & "0" & Now.Month
        Else
            sDate = sDate & Now.Month
        End If
        If Now.Day < 10 Then
            sDate = sDate & "0" & DateAndTime.Day(Now)
        Else
            sDate = sDate & Now.Day
        End If

        Return (sDate)

    End Function
    ''' <summary>
    ''' Current time as "yyyyMMdd HH:mm", with each part below 10 zero-padded.
    ''' </summary>
    Function YYYYMMDDHHMM()
        Dim YYYYMMDD As String = Year(Now)
        If Now.Month < 10 Then
            YYYYMMDD = YYYYMMDD & "0" & Now.Month
        Else
            YYYYMMDD = YYYYMMDD & Now.Month
        End If
        If DateAndTime.Day(Now) < 10 Then
            YYYYMMDD = YYYYMMDD & "0" & DateAndTime.Day(Now)
        Else
            YYYYMMDD = YYYYMMDD & Now.Day
        End If
        YYYYMMDD = YYYYMMDD & " "

        If DateAndTime.Hour(Now) < 10 Then
            YYYYMMDD = YYYYMMDD & "0" & Now.Hour
        Else
            YYYYMMDD = YYYYMMDD & Now.Hour
        End If


        YYYYMMDD = YYYYMMDD & ":"

        If DateAndTime.Minute(Now) < 10 Then
            YYYYMMDD = YYYYMMDD & "0" & Now.Minute
        Else
            YYYYMMDD = YYYYMMDD & Now.Minute
        End If

        Return (YYYYMMDD)

    End Function
    ''' <summary>
    ''' The parameter has no declared type, so calls such as dtDate.month are late-bound. It
    ''' produces the same "yyyyMMdd HH:mm" layout as the parameterless overload, but for the given
    ''' time.
    ''' </summary>
    Function YYYYMMDDHHMM(ByVal dtDate)
        Dim YYYYMMDD As String = Year(dtDate)
        If dtDate.month < 10 Then
            YYYYMMDD = YYYYMMDD & "0" & dtDate.month
        Else
            YYYYMMDD = YYYYMMDD & dtDate.month
        End If
        If DateAndTime.Day(dtDate) < 10 Then
            YYYYMMDD = YYYYMMDD & "0" & DateAndTime.Day(dtDate)
        Else
            YYYYMMDD = YYYYMMDD & DateAndTime.Day(dtDate)
        End If
        YYYYMMDD = YYYYMMDD & " "

        If DateAndTime.Hour(dtDate) < 10 Then
            YYYYMMDD = YYYYMMDD & "0" & DateAndTime.Hour(dtDate)
        Else
            YYYYMMDD = YYYYMMDD & DateAndTime.Hour(dtDate)
        End If

        YYYYMMDD = YYYYMMDD & ":"

        If DateAndTime.Minute(dtDate) < 10 Then
            YYYYMMDD = YYYYMMDD & "0" & DateAndTime.Minute(dtDate)
        Else
            YYYYMMDD = YYYYMMDD & DateAndTime.Minute(dtDate)
        End If
        Return (YYYYMMDD)

    End Function

    ''' <summary>
    ''' Runs one tick by hand with the same time-of-day branches; the handler itself disables and
    ''' re-enables the timer around the run.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        chkTimer_Tick(New Object, New EventArgs)
    End Sub
End Class
