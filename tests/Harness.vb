Imports System.Data.SqlClient
Imports System.Diagnostics
Imports System.Text.RegularExpressions

''' <summary>
''' One test's world: the stand-ins on fresh data in a folder of its own, and runs of the program
''' there under faketime, with the options in its .exe.config.
''' </summary>
Public Class Harness
    Implements IDisposable

    Private Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."))
    Private Shared ReadOnly Build As String = New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory).Parent.Name
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "cpu-tests-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly standIns As Process

    ''' <summary>
    ''' Shares: AGL (company type F), SOL (S), STX40 (L) and ETF (share type EXTF) are listed;
    ''' XYZ (company type X) and DEL (delisted) are not. Each has a row in both watchlist tables.
    ''' </summary>
    Public Sub New(ByVal prices As String)
        Directory.CreateDirectory(Path.Combine(Folder, "Maps"))
        File.WriteAllText(Path.Combine(Folder, "prices.csv"), "Symbol,Date,Open,High,Low,Close,Volume,TRI" & vbLf & prices)
        Dim schema As String = Path.Combine(Root, "src", "Database")
        Dim arguments As String = String.Format("""{0}"" . BelnoRex={1}/BelnoRex.sql Watchlist={1}/Watchlist.sql WatchlistDev={1}/Watchlist.sql HistoricalWatchlist={1}/HistoricalWatchlist.sql prices.csv",
                                                Path.Combine(Root, "stubs", "StandIns", "bin", Build, "net48", "StandIns.exe"), schema)
        standIns = Process.Start(New ProcessStartInfo("mono", arguments) With {.WorkingDirectory = Folder, .UseShellExecute = False, .RedirectStandardOutput = True})
        Try
            Assert.Equal("ready", standIns.StandardOutput.ReadLine())
            Query("BelnoRex", "insert into company values (1, 'Anglo', 'F'), (2, 'Sasol', 'S'), (3, 'Other', 'X'), (4, 'Index', 'L');
                insert into shares values ('AGL', 1, 'ORD', 'ORD', 'L'), ('SOL', 2, 'ORD', 'ORD', 'L'), ('STX40', 4, 'ORD', 'ORD', 'L'),
                ('ETF', 3, 'ETF', 'EXTF', 'L'), ('XYZ', 3, 'ORD', 'ORD', 'L'), ('DEL', 1, 'ORD', 'ORD', 'D')")
            For Each database As String In {"Watchlist", "WatchlistDev"}
                For Each table As String In {"JSEWatchlist", "JSEWatchlistdelayed15"}
                    Query(database, "insert into " & table & " (Symbol) values ('AGL'), ('SOL'), ('STX40'), ('ETF')")
                Next
            Next
        Catch
            Dispose()
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The first column of the first row, as text; "" for none or NULL.
    ''' </summary>
    Public Function Query(ByVal database As String, ByVal statement As String) As String
        Using connection As New SqlConnection("Data Source=127.0.0.1;Initial Catalog=" & database & ";User ID=test;Password=test;Pooling=false")
            connection.Open()
            Return If(New SqlCommand(statement, connection).ExecuteScalar(), "").ToString
        End Using
    End Function

    ''' <summary>
    ''' Runs the program at the time (yyyy-MM-dd HH:mm) with the options given as setting=value, waits
    ''' for it to exit and returns that day's log. Clicks are window points: the user's clicks once
    ''' the window is up. The clock runs speed times as fast as real time.
    ''' </summary>
    Public Function Run(ByVal time As String, ByVal options As String, Optional ByVal clicks As String = "", Optional ByVal culture As String = "en_US.UTF-8", Optional ByVal speed As Integer = 1) As String
        Dim program As String = Path.Combine(Root, "src", "bin", Build, "net48")
        For Each file As String In Directory.GetFiles(program)
            IO.File.Copy(file, Path.Combine(Folder, Path.GetFileName(file)), True)
        Next
        Dim config As String = Path.Combine(Folder, "ClosePriceUpdater.exe.config")
        Dim text As String = IO.File.ReadAllText(config)
        For Each pair As String In options.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
            Dim nameValue As String() = pair.Split("="c)
            text = Regex.Replace(text, "(<setting name=""" & nameValue(0) & """ serializeAs=""String"">\s*<value>)[^<]*", "${1}" & nameValue(1))
        Next
        IO.File.WriteAllText(config, text)
        Dim start As New ProcessStartInfo("faketime", "-f ""@" & time & ":00" & If(speed = 1, "", " x" & speed) & """ mono ClosePriceUpdater.exe") With {.WorkingDirectory = Folder, .UseShellExecute = False}
        start.EnvironmentVariables("LANG") = culture
        Using updater As Process = Process.Start(start)
            If clicks <> "" Then
                Dim window As String = ""
                While window = "" And Not updater.HasExited
                    Threading.Thread.Sleep(300)
                    window = Tool("xdotool", "search --onlyvisible --name ""BelnoRex Price Updater""")
                End While
                For Each point As String In clicks.Split(" "c)
                    Tool("xdotool", "mousemove --window " & window.Split(ChrW(10))(0) & " " & point.Replace(",", " ") & " click 1")
                    Threading.Thread.Sleep(300)
                Next
            End If
            If Not updater.WaitForExit(90000) Then
                updater.Kill()
                Assert.True(False, "the program did not exit")
            End If
        End Using
        Return IO.File.ReadAllText(Path.Combine(Folder, "ClosePriceUpdater" & time.Substring(0, 10).Replace("-", "") & ".log"))
    End Function

    Private Shared Function Tool(ByVal name As String, ByVal arguments As String) As String
        Using run As Process = Process.Start(New ProcessStartInfo(name, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim output As String = run.StandardOutput.ReadToEnd.Trim
            run.WaitForExit()
            Return output
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        standIns.Kill()
        standIns.WaitForExit()
        Directory.Delete(Folder, True)
    End Sub

End Class
