Imports System.Text.RegularExpressions

''' <summary>
''' Each job as the program runs it, against the stand-ins, on Monday 14 December 2026 unless a
''' test says otherwise. One class, so that the tests take the stand-ins' ports in turn.
''' </summary>
Public Class JobTests

    ''' <summary>
    ''' Rows are Symbol,Date,Open,High,Low,Close,Volume,TRI. AGL, SOL and STX40 each have Friday the
    ''' 11th and Monday the 14th, so "today" and "the previous trading day" both exist. ETF has only
    ''' an old row from March.
    ''' </summary>
    Private Const Prices As String =
        "AGL,2026-12-11,100,120,95,115,2000,2" & vbLf & "AGL,2026-12-14,115,130,110,125,3000,3" & vbLf &
        "SOL,2026-12-11,500,510,490,505,700,1" & vbLf & "SOL,2026-12-14,505,520,500,515,800,2" & vbLf &
        "STX40,2026-12-11,700,710,690,700,10,1" & vbLf & "STX40,2026-12-14,700,720,690,710,10,1" & vbLf &
        "ETF,2026-03-05,40,45,39,42,50,1"
    ' Window points of the controls that have no setting, and of the "Do Timer Tick Right Now!" button.
    Private Const UpdateUsingChart As String = "22,166"
    Private Const ExitAfterRunningOnce As String = "20,240"
    Private Const TickNow As String = "148,68"

    <Fact>
    Public Sub StartRestoresOptionsListsSharesAndRunsOneTick()
        Using world As New Harness(Prices)
            ' The web page and maps are off, so the run only starts up, lists the shares and ticks
            ' once before exiting.
            Dim log As String = world.Run("2026-12-14 10:00", "cbVerbose=True cbExitAfterRunOnce=True CBWebpage=False cbUpdateMaps=False")
            Assert.Matches("^10:00:\d\d Starting up\.\.\.\n", log)
            For Each code As String In {"AGL", "ETF", "SOL", "STX40"}
                Assert.Contains("Adding " & code, log)
            Next
            ' Harness gives XYZ company type X and DEL listing status D, and neither may be added.
            Assert.DoesNotContain("Adding XYZ", log)
            Assert.DoesNotContain("Adding DEL", log)
            ' Exactly one tick line shows that cbExitAfterRunOnce stops the program after its
            ' first tick.
            Assert.Single(Regex.Matches(log, " tick\n"))
            Assert.Contains("CBWebpage not checked", log)
        End Using
    End Sub

    <Theory>
    <InlineData("2026-12-14 19:30")>
    <InlineData("2026-12-14 23:30")>
    Public Sub StartOutsideTheDayAndHistoricalWindowsExits(ByVal time As String)
        Using world As New Harness(Prices)
            Dim log As String = world.Run(time, "")
            ' Unlike 20:30 in the historical test, these times start no job, so the exit line is
            ' the last line of the log and nothing is refreshed.
            Assert.EndsWith(" After 1900 - exiting application" & vbLf, log)
            Assert.DoesNotContain("Refreshing", log)
        End Using
    End Sub

    <Fact>
    Public Sub WebPageWritesIntradayValuesToWatchlistAndDevWhenTicked()
        Using world As New Harness(Prices)
            Dim columns As String = "select LastTradePrice || ' ' || HighPrice || ' ' || LowPrice || ' ' || TotalVolume || ' ' || LastTradeTime from "
            ' With cbDev=False only Watchlist is written, as the empty WatchlistDev result below
            ' shows. The second run keeps the default and fills both databases.
            world.Run("2026-12-14 10:00", "cbExitAfterRunOnce=True cbUpdateMaps=False cbDev=False")
            ' AGL's newest row, 2026-12-14, gives close 125, high 130, low 110 and volume 3000.
            ' The site sends only the date, so the time reads 00:00.
            Assert.Equal("125 130 110 3000 20261214 00:00", world.Query("Watchlist", columns & "JSEWatchlist where Symbol = 'AGL'"))
            Assert.Equal("", world.Query("WatchlistDev", columns & "JSEWatchlist where Symbol = 'AGL'"))
            world.Run("2026-12-14 10:00", "cbExitAfterRunOnce=True cbUpdateMaps=False")
            For Each database As String In {"Watchlist", "WatchlistDev"}
                Assert.Equal("515 520 500 800 20261214 00:00", world.Query(database, columns & "JSEWatchlistdelayed15 where Symbol = 'SOL'"))
                ' ETF's newest row is from March, yet it is still written, because the intraday
                ' page gives each share's newest row whatever its date.
                Assert.Equal("42 45 39 50 20260305 00:00", world.Query(database, columns & "JSEWatchlist where Symbol = 'ETF'"))
            Next
        End Using
    End Sub

    <Theory>
    <InlineData("2026-12-12 10:00", "Weekend - not updating with webpage")>
    <InlineData("2026-12-14 08:30", "Before 0900 - not updating with webpage")>
    <InlineData("2026-12-14 18:30", "After 1800 - not updating with webpage")>
    Public Sub WebPageIsReadOnlyOnWeekdaysFromNineToSix(ByVal time As String, ByVal message As String)
        Using world As New Harness(Prices)
            ' 2026-12-12 is a Saturday, and each case must leave AGL's price unwritten.
            Assert.Contains(message, world.Run(time, "cbExitAfterRunOnce=True cbUpdateMaps=False"))
            Assert.Equal("", world.Query("Watchlist", "select LastTradePrice from JSEWatchlist where Symbol = 'AGL'"))
        End Using
    End Sub

    <Fact>
    Public Sub ChartWritesTodaysAndYesterdaysCloseAndSkipsIndices()
        Using world As New Harness(Prices)
            ' The tick click comes last, so chart mode and exit-after-once are already set when
            ' the single tick runs.
            Dim log As String = world.Run("2026-12-14 10:00", "cbVerbose=True CBWebpage=False cbUpdateMaps=False", String.Join(" ", UpdateUsingChart, ExitAfterRunningOnce, TickNow))
            For Each table As String In {"JSEWatchlist", "JSEWatchlistdelayed15"}
                ' Last trade 125 comes from AGL's row of the 14th and close 115 from the 11th, the
                ' previous trading day.
                Assert.Equal("125 115", world.Query("Watchlist", "select LastTradePrice || ' ' || ClosePrice from " & table & " where Symbol = 'AGL'"))
                Assert.Equal("", world.Query("Watchlist", "select LastTradePrice from " & table & " where Symbol = 'STX40'"))
            Next
            ' STX40's company has type L, and the chart update leaves it unwritten in both tables.
            Assert.DoesNotContain("Updating STX40", log)
        End Using
    End Sub

    <Theory>
    <InlineData("2026-12-14 08:00", "115")>
    <InlineData("2026-12-15 08:00", "125")>
    Public Sub ClosingAndSpotBeforeNineTakesThePreviousTradingDay(ByVal time As String, ByVal close As String)
        Using world As New Harness(Prices)
            ' Before nine the close of the previous trading day is used. At 08:00 on Monday the
            ' 14th that is Friday's 115, and on the 15th it is Monday's 125.
            world.Run(time, "chkClosingPricesUpdate=True cbExitAfterRunOnce=True CBWebpage=False")
            For Each table As String In {"JSEWatchlist", "JSEWatchlistdelayed15"}
                Assert.Equal(close & " " & close, world.Query("Watchlist", "select ClosePrice || ' ' || LastTradePrice from " & table & " where Symbol = 'AGL'"))
                ' In WatchlistDev the value may stand in either column, so coalesce accepts both.
                Assert.Equal(close, world.Query("WatchlistDev", "select coalesce(LastTradePrice, ClosePrice) from " & table & " where Symbol = 'AGL'"))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ClosingIntradayWritesYesterdaysCloseWhateverTheCulture()
        ' A fractional close shows the parsing: under de_DE the decimal separator is a comma, so
        ' 115.5 must still be read and stored as 115.5.
        Using world As New Harness(Prices.Replace("AGL,2026-12-11,100,120,95,115,", "AGL,2026-12-11,100,120,95,115.5,"))
            world.Run("2026-12-14 10:00", "cbClosePricesIntraday=True cbExitAfterRunOnce=True CBWebpage=False cbUpdateMaps=False", culture:="de_DE.UTF-8")
            For Each database As String In {"Watchlist", "WatchlistDev"}
                Assert.Equal("115.5", world.Query(database, "select coalesce(LastTradePrice, ClosePrice) from JSEWatchlistdelayed15 where Symbol = 'AGL'"))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub MapsRunsEveryScriptAndLogsAFailingOne()
        Using world As New Harness(Prices)
            ' GO splits a.sql into two batches, and the insert depends on the table the first
            ' batch creates.
            File.WriteAllText(Path.Combine(world.Folder, "Maps", "a.sql"), "create table maps (code nvarchar(10))" & vbLf & "GO" & vbLf & "insert into maps values ('AGL')" & vbLf & "GO" & vbLf)
            ' SQLite rejects this script, and its message must appear in the log without stopping
            ' the later "Done!" line.
            File.WriteAllText(Path.Combine(world.Folder, "Maps", "b.sql"), "insert into missing values (1)")
            Dim log As String = world.Run("2026-12-14 10:00", "cbExitAfterRunOnce=True CBWebpage=False")
            ' The scripts run in prideDorAdmin, a database the harness never creates.
            Assert.Equal("AGL", world.Query("prideDorAdmin", "select code from maps"))
            Assert.Contains("no such table: missing", log)
            Assert.Contains("Done! Updating Maps tables", log)
        End Using
    End Sub

    <Fact>
    Public Sub HistoricalInsertsEveryRowInTheEveningAndExits()
        ' Sixty more days of AGL, and the clock at sixty times its speed, so that the 60-second timer
        ' comes due while the run is still inserting.
        Dim autumn As String = String.Concat(Enumerable.Range(0, 60).Select(Function(day) vbLf & "AGL," & New Date(2026, 10, 1).AddDays(day).ToString("yyyy-MM-dd") & ",100,120,95,100,2000,2"))
        Using world As New Harness(Prices & autumn)
            ' At 20:30 the historical job runs, and its finishing line ends the program without
            ' cbExitAfterRunOnce mattering.
            Dim log As String = world.Run("2026-12-14 20:30", "cbExitAfterRunOnce=True", speed:=60)
            ' 67 is the seven rows of Prices (AGL 2, SOL 2, STX40 2, ETF 1) plus the sixty autumn
            ' rows of AGL.
            Assert.Equal("67", world.Query("HistoricalWatchlist", "select count(*) from HistoricalPrice"))
            ' AGL's close on the 11th is 115, so Price holds the close column.
            Assert.Equal("115", world.Query("HistoricalWatchlist", "select Price from HistoricalPrice where SecCde = 'AGL' and [Date] like '2026-12-11%'"))
            Assert.Contains("Finished updating historical prices, exiting application", log)
        End Using
    End Sub

End Class
