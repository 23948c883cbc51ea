' Stand-in for the price site prices.example, reached as the program's HTTP proxy: answers the
' chart page (GetPricesTRI.asp) and the intraday page from a CSV file of daily prices, one row a
' share and day: Symbol,Date,Open,High,Low,Close,Volume,TRI (whole cents, dates yyyy-MM-dd).
Public Class PriceSite

    Private Shared pricesFile As String

    Public Shared Sub Start(ByVal file As String)
        pricesFile = file
        Listen(8080, AddressOf Serve)
    End Sub

    Private Shared Sub Serve(ByVal client As TcpClient)
        Try
            Using stream As NetworkStream = client.GetStream()
                Dim reader As New StreamReader(stream, Encoding.ASCII)
                Dim target As String = reader.ReadLine().Split(" "c)(1)
                Dim header As String = reader.ReadLine()
                While Not String.IsNullOrEmpty(header)
                    header = reader.ReadLine()
                End While
                Dim url As New Uri(New Uri("http://prices.example/"), target)
                Dim query As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                For Each pair As String In url.Query.TrimStart("?"c).Split("&"c)
                    Dim parts As String() = pair.Split({"="c}, 2)
                    If parts.Length = 2 Then query(parts(0)) = Uri.UnescapeDataString(parts(1))
                Next
                Dim body As String = Nothing
                If url.Host = "prices.example" And url.AbsolutePath = "/pmchart/prices/GetPricesTRI.asp" Then
                    body = Chart(query("Shortname"), Integer.Parse(query("numprices")))
                ElseIf url.Host = "prices.example" And url.AbsolutePath = "/scripts/intraday/" Then
                    body = Intraday()
                End If
                Dim status As String = If(body Is Nothing, "404 Not Found", "200 OK")
                Dim content As Byte() = Encoding.ASCII.GetBytes(If(body, ""))
                Dim head As Byte() = Encoding.ASCII.GetBytes("HTTP/1.1 " & status & vbCrLf & "Content-Type: text/plain" & vbCrLf & "Content-Length: " & content.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                stream.Write(head, 0, head.Length)
                stream.Write(content, 0, content.Length)
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        Finally
            client.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The CSV's rows, newest first, each split into its eight fields.
    ''' </summary>
    Private Shared Function Rows() As List(Of String())
        Return File.ReadAllLines(pricesFile).Select(Function(line) line.Split(","c)) _
            .Where(Function(f) f.Length = 8 AndAlso f(0) <> "Symbol") _
            .OrderByDescending(Function(f) f(1)).ToList
    End Function

    ''' <summary>
    ''' Four header lines, then the newest rows of the share: date,open,high,low,close,volume,tri.
    ''' </summary>
    Private Shared Function Chart(ByVal shortname As String, ByVal count As Integer) As String
        Dim text As New StringBuilder
        text.Append("# " & shortname & vbCrLf & "# daily prices" & vbCrLf & "# newest first" & vbCrLf & "# date open high low close volume tri" & vbCrLf)
        For Each f As String() In Rows().Where(Function(r) r(0).Equals(shortname, StringComparison.OrdinalIgnoreCase)).Take(count)
            text.Append(String.Join(",", f.Skip(1)) & vbCrLf)
        Next
        Return text.ToString
    End Function

    ''' <summary>
    ''' A header line, then each share's newest row: symbol,close,date,volume,high,low.
    ''' </summary>
    Private Shared Function Intraday() As String
        Dim text As New StringBuilder("Symbol,LastTradePrice,LastTradeTime,Volume,High,Low" & vbCrLf)
        For Each f As String() In Rows().GroupBy(Function(r) r(0)).Select(Function(g) g.First)
            text.Append(String.Join(",", f(0), f(5), f(1), f(6), f(3), f(4)) & vbCrLf)
        Next
        Return text.ToString
    End Function

End Class
