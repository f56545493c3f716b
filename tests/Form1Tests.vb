Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading
Imports OfficeOpenXml
Imports OfficeOpenXml.Drawing.Chart
Imports Xunit

' Form1 is not shown, since Form1_Load's message boxes would wait for a click: its handlers are
' called as the designer wires them.
Public Class Form1Tests

    ''' <summary>
    ''' Calls a private handler the way its event would. MethodInfo.Invoke wraps any exception the
    ''' handler throws in a TargetInvocationException.
    ''' </summary>
    Private Shared Sub CallPrivate(ByVal form As Form1, ByVal name As String, ByVal ParamArray args() As Object)
        GetType(Form1).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, args)
    End Sub

    ' Runs エクセル出力 on the given odds lines in a new working folder and returns the saved sheet.
    Private Shared Function ExportOdds(ByVal place As String, ByVal race As String, ByVal ParamArray lines() As String) As ExcelWorksheet
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        ' Each call gets a fresh folder. On Unix, "c:\..." names have no drive or separator, so
        ' the input file and the saved workbook land here, and runs never share files.
        Environment.CurrentDirectory = folder
        File.WriteAllLines("c:\a_yatterkeba.txt", lines)
        Dim form As New Form1
        form.txtPlace.Text = place
        form.txtRace.Text = race
        ' Passes Button3 as sender, as the designer's wiring would.
        CallPrivate(form, "Button3_Click", form.Button3, EventArgs.Empty)
        ' Opens the saved ".xls" with EPPlus. This works because the workbook was written as
        ' Office Open XML.
        Return New ExcelPackage(New FileInfo("c:\hansin_060416_P" & place & "_R" & race & ".xls")).Workbook.Worksheets(1)
    End Function

    <Fact>
    Public Sub ExcelExportTabulatesOddsAndDrawsTheChart()
        Dim sheet As ExcelWorksheet = ExportOdds("2", "3",
            "10:00:00,1,3,1,3.5,2,5.0",
            "10:00:30,1,4,1,9.9,2,9.9",
            "10:01:15,1,3,1,3.0,2,6.5")

        ' Row 1 holds each kept snapshot's time in seconds from 08:00, so 10:01:15 gives 7275. The
        ' 10:00:30 line is absent from the expected values.
        Assert.Equal(New Object() {7200.0, 7275.0, Nothing}, New Object() {sheet.Cells("A1").Value, sheet.Cells("B1").Value, sheet.Cells("C1").Value})
        ' Rows 2 and 3 hold the two odds times ten, so 3.5 gives 35 and 6.5 gives 65.
        Assert.Equal(New Object() {35.0, 30.0, 50.0, 65.0}, New Object() {sheet.Cells("A2").Value, sheet.Cells("B2").Value, sheet.Cells("A3").Value, sheet.Cells("B3").Value})

        Dim chart As ExcelChart = sheet.Drawings(0)
        Assert.Equal("オッズの波の上の魔法使い(hansin_060416_P2_R3)", chart.Title.Text)
        Assert.Equal(eChartType.XYScatterLinesNoMarkers, chart.ChartType)
        Dim ns As New Xml.XmlNamespaceManager(chart.ChartXml.NameTable)
        ns.AddNamespace("c", "http://schemas.openxmlformats.org/drawingml/2006/chart")
        Dim series As Xml.XmlNodeList = chart.ChartXml.SelectNodes("//c:ser", ns)
        ' Chart.SetSourceData makes one series per source row after the first, so 20 series means
        ' the source spans 21 rows.
        Assert.Equal(20, series.Count)
        ' Series(1) is the second series. Chart.Write takes its X values from the source's top row
        ' and its Y values from row top+n+1, here row 3.
        Assert.Equal("'Sheet1'!A1:IG1", series(1).SelectSingleNode("c:xVal//c:f", ns).InnerText)
        Assert.Equal("'Sheet1'!A3:IG3", series(1).SelectSingleNode("c:yVal//c:f", ns).InnerText)
        Assert.Equal(New Double?() {20, 1000}, New Double?() {chart.YAxis.MajorUnit, chart.YAxis.MaxValue})
    End Sub

    <Fact>
    Public Sub ExcelExportKeepsOnlyNewValidSnapshotsOfTheRace()
        Dim sheet As ExcelWorksheet = ExportOdds("1", "1",
            "08:59:50,0,1",
            "09:00:00,0,1,1,2.0,2,4.0",
            "09:00:10,1,1,1,7.0,2,7.0",
            "09:00:20,0,1,1,2.0,2,4.0",
            "09:00:30,0,1,1,2.5,2,0",
            "09:00:40,0,1,1,2.2,2,4.4",
            "09:00:50,0,2,1,8.0,2,8.0",
            "09:01:00,0,1")

        ' Only the 09:00:00 and 09:00:40 snapshots appear. The test drops the incomplete,
        ' repeated, zero-odds, other-race and second-field-1 lines.
        Assert.Equal(New Object() {3600.0, 3640.0, Nothing}, New Object() {sheet.Cells("A1").Value, sheet.Cells("B1").Value, sheet.Cells("C1").Value})
        Assert.Equal(New Object() {20.0, 22.0, 40.0, 44.0}, New Object() {sheet.Cells("A2").Value, sheet.Cells("B2").Value, sheet.Cells("A3").Value, sheet.Cells("B3").Value})

        ' 302 new snapshots: the table keeps the first 301 of them.
        Dim lines(301) As String
        For n As Integer = 0 To 301
            lines(n) = String.Format("09:{0:00}:{1:00},0,1,1,{2}", n \ 60, n Mod 60, n + 1)
        Next
        sheet = ExportOdds("1", "1", lines)
        ' IG is column 241, so it holds n=240. Its time is 09:04:00, which is 3840 seconds, and
        ' its odds are 241, which gives 2410.
        Assert.Equal(New Object() {3840.0, 2410.0}, New Object() {sheet.Cells("IG1").Value, sheet.Cells("IG2").Value})
    End Sub

    ' Stands in for mail.odds.example, which /etc/hosts points at this machine, and takes one message.
    <Fact>
    Public Sub StartNoticeReachesTheMailServer()
        Dim listener As New TcpListener(IPAddress.Loopback, 25)
        listener.Start()
        Try
            Dim form As New Form1
            ' JsendMail blocks until the SMTP exchange ends, so it runs on its own thread while
            ' this thread plays the server. Marking it background keeps a stuck send from holding
            ' the process open.
            Dim sending As New Thread(Sub() CallPrivate(form, "JsendMail", "波の上の魔法使い", "システム起動"))
            sending.IsBackground = True
            sending.Start()
            Dim accepting = listener.AcceptTcpClientAsync()
            Assert.True(accepting.Wait(10000), "no connection")
            Dim received As New List(Of String)
            Using client As TcpClient = accepting.Result
                ' A client that stops talking makes ReadLine throw after 10 seconds instead of
                ' hanging the test.
                client.ReceiveTimeout = 10000
                Dim reader As New StreamReader(client.GetStream())
                Dim writer As New StreamWriter(client.GetStream()) With {.AutoFlush = True, .NewLine = vbCrLf}
                ' An SMTP client waits for this greeting before its first command.
                writer.WriteLine("220 ready")
                Do
                    Dim line As String = reader.ReadLine()
                    received.Add(line)
                    If line = "DATA" Then
                        writer.WriteLine("354 go on")
                    ElseIf line = "QUIT" Then
                        writer.WriteLine("221 bye")
                        Exit Do
                    Else
                        ' Every other line, including the message's header and body lines after
                        ' DATA, is answered and kept in received. That lets the Subject and body
                        ' text be checked below.
                        writer.WriteLine("250 ok")
                    End If
                Loop
            End Using
            Assert.Contains("MAIL FROM: <sender@odds.example>", received)
            Assert.Contains("RCPT TO: <notify@odds.example>", received)
            ' The Japanese subject must arrive as an RFC 2047 B-encoded UTF-8 word.
            Assert.Contains("Subject: =?utf-8?B?" & Convert.ToBase64String(Text.Encoding.UTF8.GetBytes("波の上の魔法使い")) & "?=", received)
            Assert.Contains("システム起動", received)
        Finally
            ' Frees port 25 even when an assertion fails.
            listener.Stop()
        End Try
    End Sub

End Class
