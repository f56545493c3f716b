' A Windows form that stamps itself against a fixed expiry time on load and drives Excel through
' COM to turn an odds log into a chart. Button3 reads a comma-separated log, keeps the lines for
' the entered place and race, and builds a grid with seconds since 08:00 in row 0 and one row of
' scaled odds per horse number. It writes that grid to a new sheet, adds a line chart over it and
' saves the workbook under a name built from the text boxes. Button1 saves an empty workbook, and
' Button2 writes two numbers and a sum formula into an existing book. Each Excel routine hands its
' COM objects to MRComObject from child to parent before quitting Excel.
Imports NPlot


Public Class Form1
    ''' <summary>
    ''' Expiry stamp in yyyyMMddHHmmss form; fixed-width digits make plain string comparison follow
    ''' time order.
    ''' </summary>
    Public LimitDate As String = "20070101000000"

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    <STAThread()> Public Shared Sub Main()
        Application.Run(New Form1)
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Failures inside JsendMail only raise message boxes, so loading goes on either way.
        Call JsendMail("波の上の魔法使い", "システム起動")


        '使用期限チェック
        Dim nowDate As Date = Now()
        Dim limY As String = Format(nowDate, "yyyyMMddHHmmss")
        ' Both sides have 14 digits, so "20070102090000" sorts after "20070101000000" and counts
        ' as expired.
        If limY > LimitDate Then
            MsgBox("使用期限が切れております。")
            Exit Sub
        End If

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim objExcel As New Excel.Application
        Dim objBooks As Excel.Workbooks = objExcel.Workbooks
        Dim objBook As Excel.Workbook = objBooks.Add()
        Dim objSheets As Excel.Sheets = objBook.Worksheets
        Dim objSheet As Excel.Worksheet = objSheets.Item(1)

        Dim strFilePath As String

        '表示する
        objExcel.Visible = True

        ' Place 3 and race 11 give c:\P3R11.xls.
        strFilePath = "c:\P" & txtPlace.Text & "R" & txtRace.Text & ".xls"


        '上書き
        objExcel.DisplayAlerts = False
        ' With alerts off, SaveAs replaces an existing file without asking; they are turned back
        ' on right after.
        objSheet.SaveAs(strFilePath)
        objExcel.DisplayAlerts = True

        'Excelオブジェクトの参照をすべて解放（メモリ解放）
        MRComObject(objSheet)
        MRComObject(objSheets)
        ' The book is already saved, so it closes without another save before the parent objects
        ' are released.
        objBook.Close(False)
        MRComObject(objBook)
        MRComObject(objBooks)
        objExcel.Quit()
        MRComObject(objExcel)
        ' Collects any runtime wrappers still held so the Excel process can exit.
        System.GC.Collect()

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        'ブック作成
        Dim objExcel As New Excel.Application
        Dim objBooks As Excel.Workbooks = objExcel.Workbooks
        Dim objBook As Excel.Workbook = objBooks.Add()
        Dim objSheets As Excel.Sheets = objBook.Worksheets
        Dim objSheet As Excel.Worksheet = objSheets.Item(1)

        Dim i As Integer
        Dim PObjRange As Excel.Range
        Dim PobjChartObjects As Excel.ChartObjects
        Dim PobjChartObject As Excel.ChartObject
        Dim fileName As String


        Dim timePast As Long
        Dim oddsValue As Integer

        Dim Max_Row As Integer

        '表示しない
        objExcel.Visible = False

        '色々計算いる　全部Excelにてできる
        'マス１それ
        Me.Cursor = Cursors.WaitCursor

        '適当なエクセルブックを作って、
        '座標（１秒ごと）、馬番号、O.F, Top2ｵｯｽﾞ、順番、離れ点数、
        'オッズの動き、4corner

        '1.まず最初にオッズのデータを配列にする
        Dim ArrayOfOdds(20, 300) As Integer
        ' A1:IG21 covers 21 rows and 241 columns, the same rows as ArrayOfOdds but fewer columns.
        Dim PObjRanageOfOdds As Excel.Range = objSheet.Range("A1:IG21")
        Dim reader As System.IO.StreamReader
        Dim lastOdds As String
        ' The log's place field is one below the entered number: entering 5 matches lines whose
        ' second field is 4.
        Dim nowPlace As Integer = CInt(txtPlace.Text) - 1
        Dim nowRace As Integer = CInt(txtRace.Text)
        Dim WhereToStart As Long = 0
        Dim Odds_temp As String
        Dim oddsBuf As String
        Dim arrayBuf() As String

        'おっずデータを配列にする
        '作成する時間の開始-2目まで
        reader = New System.IO.StreamReader("c:\a_yatterkeba.txt", System.Text.Encoding.Default)
        Max_Row = 0
        ' Reading stops once the last column of ArrayOfOdds is kept.
        While reader.Peek() <> -1 And WhereToStart <= UBound(ArrayOfOdds, 2)


            '無限ループ防止用
            oddsBuf = reader.ReadLine()
            ' The code reads field 0 as an hh?mm?ss time, fields 1 and 2 as place and race, and
            ' from field 3 on, pairs of horse number and odds.
            arrayBuf = oddsBuf.Split(",")

            '場所
            If CDbl(arrayBuf(1)) = nowPlace And CDbl(arrayBuf(2)) = nowRace Then

                ' Seconds since 08:00, e.g. "09:30:15" gives 32400+1800+15-28800 = 5415; earlier
                ' times go negative.
                timePast = CInt(arrayBuf(0).Substring(0, 2)) * 60 * 60 + CInt(arrayBuf(0).Substring(3, 2)) * 60 + CInt(arrayBuf(0).Substring(6, 2)) - 8 * 60 * 60


                ArrayOfOdds(0, WhereToStart) = timePast
                'てかレースがあったなら取りこぼしなく全て取り込む
                'The timePastに競馬の投票開始時間が変われば無視したりするようにする＊　朝とかのは時間が短い

                i = 3
                Odds_temp = ""
                Do
                    If i > UBound(arrayBuf) Then
                        If i = 3 Then
                            ' A matched line with no pairs cancels its column; the later +1 leaves
                            ' WhereToStart unchanged, so the next kept line reuses the column.
                            WhereToStart = WhereToStart - 1
                        End If
                        Exit Do
                    End If

                    ' Odds are stored times ten as integers, so 12.3 becomes 123.
                    oddsValue = CSng(arrayBuf(i + 1)) * 10

                    If oddsValue = 0 Then '0のは今はない
                        ' A zero odds value cancels the column in the same way, leaving the slot
                        ' for the next line.
                        WhereToStart = WhereToStart - 1
                        Exit Do
                    End If
                    ' The horse number is the row index, so it must be 1 to 20.
                    ArrayOfOdds(arrayBuf(i), WhereToStart) = oddsValue


                    ' Max_Row holds the highest horse number of all matched lines.
                    If Max_Row <= CInt(arrayBuf(i)) Then
                        Max_Row = CInt(arrayBuf(i))
                    End If

                    ' The scaled odds are joined into a fingerprint, e.g. 123 and 45 give "12345",
                    ' to spot repeated snapshots.
                    Odds_temp = Odds_temp + oddsValue.ToString
                    i = i + 2
                Loop


                '値段が一緒の場合も見ない
                If Odds_temp <> "" And lastOdds = Odds_temp Then
                    ' A snapshot equal to the last one is dropped by undoing the coming increment.
                    WhereToStart = WhereToStart - 1
                End If

                If Odds_temp <> "" Then
                    lastOdds = Odds_temp
                End If


                ' Moves on to the next column of ArrayOfOdds.
                WhereToStart = WhereToStart + 1
            End If

        End While

        Dim Max_Col As Integer
        ' Number of columns kept, since WhereToStart points one past the last one written.
        Max_Col = WhereToStart

        reader.Close()

        '2.行数列書き出し
        Dim X(Max_Row, Max_Col - 1) As Integer
        Dim u, V As Integer
        For V = 0 To Max_Row
            For u = 0 To Max_Col - 1
                ' Copies only rows 0..Max_Row and the kept columns into a tightly sized array for
                ' the sheet.
                X(V, u) = ArrayOfOdds(V, u)
            Next
        Next

        ' One assignment writes the whole 2-D array to the cells, starting at A1.
        PObjRanageOfOdds.Value = X
        MRComObject(PObjRanageOfOdds)


        PobjChartObjects = objSheet.ChartObjects
        ' Chart placed at 10,10 with a size of 800 by 600 points.
        PobjChartObject = PobjChartObjects.Add(10, 10, 800, 600)


        'グラフを設定
        PObjRange = objSheet.Range("A1:IG21")

        With PobjChartObject.Chart
            .ChartType = Excel.XlChartType.xlXYScatterLinesNoMarkers
            ' Series are taken by rows, so row 0 holds the times and each horse row becomes a
            ' line.
            .SetSourceData(PObjRange, Excel.XlRowCol.xlRows)
            MRComObject(PObjRange)


            'タイトルを表示する
            .HasTitle = True
            'タイトルのテキストを設定
            Dim PobjTitle As Excel.ChartTitle = .ChartTitle
            With PobjTitle
                .Text = "オッズの波の上の魔法使い(" & txtFile.Text & "_P" & txtPlace.Text & "_R" & txtRace.Text & ")"
            End With
            MRComObject(PobjTitle)


            '第1軸が数値軸の場合
            Dim podaxes As Excel.Axes
            Dim PobjAxis As Excel.Axis


            podaxes = .Axes(, Excel.XlAxisGroup.xlPrimary)
            ' The primary value axis, which carries the odds.
            PobjAxis = podaxes.Item(Excel.XlAxisType.xlValue)


            Dim PobjSeries As Excel.Series = .SeriesCollection(1)
            ' Only the first series has its data labels turned off.
            PobjSeries.ApplyDataLabels(Excel.XlDataLabelsType.xlDataLabelsShowNone)
            MRComObject(PobjSeries)


            'よくわからないけど表幅を調整
            'Barなら調整可　いずれ外形寸法で調整できるようVBA化したい(!?)
            With PobjAxis
                .MajorUnit = 20

                ' Ticks every 20 up to 1000, that is odds up to 100.0 after the times-ten scaling.
                .MaximumScale = 1000
            End With


            MRComObject(PobjAxis)
            MRComObject(podaxes)


            Dim myShapes As Excel.Shapes = objSheet.Shapes
            ' The sheet is new, so the first shape is the chart added above.
            Dim myShape As Excel.Shape = myShapes.Item(1)
            ' Scales the chart to 70 percent, 800 by 600 becoming 560 by 420.
            myShape.ScaleWidth(0.7!, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoScaleFrom.msoScaleFromTopLeft)
            myShape.ScaleHeight(0.7!, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoScaleFrom.msoScaleFromTopLeft)


            'Excelオブジェクトの参照をすべて解放（メモリ解放）
            MRComObject(myShape)
            MRComObject(myShapes)

        End With

        ' File "a", place 3, race 11 give c:\a_P3_R11.xls.
        fileName = "c:\" & txtFile.Text & "_P" & txtPlace.Text & "_R" & txtRace.Text & ".xls"


        '上書き
        objExcel.DisplayAlerts = False
        objSheet.SaveAs(fileName)
        objExcel.DisplayAlerts = True

        'Excelオブジェクトの参照をすべて解放（メモリ解放）
        MRComObject(objSheet)
        MRComObject(objSheets)
        objBook.Close(False)
        MRComObject(objBook)
        MRComObject(objBooks)
        objExcel.Quit()
        MRComObject(objExcel)
        System.GC.Collect()

        ' Restores the cursor set to a wait cursor before the file was read.
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        '表題

        '相性テーブル

        '種牡馬別成績

        'レース結果

        'patを重みづける　１と２、３の差が近いより離れている方が良い　　これはから相性テーブル

        'もうちょっと細かく指定をしてあげる　'１着がpatにあればpatの数字分元手を手に入れる


        'ブックオープン
        Dim objExcel As New Excel.Application
        Dim objBooks As Excel.Workbooks = objExcel.Workbooks
        Dim objBook As Excel.Workbook = objBooks.Open("c:\book1.xls")
        Dim objSheets As Excel.Sheets = objBook.Worksheets
        Dim objSheet As Excel.Worksheet = objSheets.Item(1)

        '表示する
        objExcel.Visible = True

        '自社販売のを書き出すとか

        Dim objRange As Excel.Range
        ' A 3-by-1 array fits A5:A7; A7 receives a formula, so it shows 46 once Excel computes
        ' 12+34.
        Dim objTemp(2, 0) As Object


        objRange = objSheet.Range("A5:A7")

        'Rangeのインスタンスに値を設定
        objTemp(0, 0) = "12"
        objTemp(1, 0) = "34"
        objTemp(2, 0) = "=A5+A6"
        objRange.Value = objTemp

        MRComObject(objRange)

        '上書き
        objExcel.DisplayAlerts = False
        objSheet.SaveAs("c:\book1.xls")
        objExcel.DisplayAlerts = True

        'Excelオブジェクトの参照をすべて解放（メモリ解放）
        MRComObject(objSheet)
        MRComObject(objSheets)
        objBook.Close(False)
        MRComObject(objBook)
        MRComObject(objBooks)
        objExcel.Quit()
        MRComObject(objExcel)

        ' Gives Excel a second to exit before the process count below.
        System.Threading.Thread.Sleep(1000)

        'Excel.EXE が残っていたらそれ以降のコードに進まない
        Dim arr As System.Diagnostics.Process()
        ' Counts every process named Excel, including ones not started here.
        arr = System.Diagnostics.Process.GetProcessesByName("Excel")
        If arr.Length > 0 Then
            MessageBox.Show("まだ Excel.EXE が " & arr.Length & " 個 起動しています。")
        End If


    End Sub

    ''' <summary>
    ''' Releases until the count reaches zero so the wrapper lets go of the COM object; errors are
    ''' ignored, and Finally clears the caller's variable through ByRef.
    ''' </summary>
    Private Sub MRComObject(ByRef objCom As Object)
        Try
            If objCom IsNot Nothing Then
                If System.Runtime.InteropServices.Marshal.IsComObject(objCom) Then
                    Dim index As Integer
                    Do
                        index = System.Runtime.InteropServices.Marshal.ReleaseComObject(objCom)
                    Loop Until index <= 0
                End If
            End If
        Catch
        Finally
            objCom = Nothing
        End Try
    End Sub

    Private Function readFile(ByVal pFname As String, ByRef pMsg As String) As Boolean
        ' Reads the whole file under c:\ as Shift-JIS (code page 932) into pMsg and returns True;
        ' the handler path closes the reader and returns the default False.
        Dim reader As New System.IO.StreamReader("c:\" & pFname, System.Text.Encoding.GetEncoding(932))
        On Error GoTo uke
        pMsg = reader.ReadToEnd()
        reader.Close()
        readFile = True
        Exit Function

uke:
        reader.Close()
        Exit Function
    End Function

    '****此プロシージャは不特定多数を表すアノニマス的な***** 
    Private Sub JsendMail(ByVal title As String, ByVal honbun As String)

        ' Any error jumps to the handler, which shows the error number and text and does not
        ' rethrow.
        On Error GoTo NoSendMail
        'SMTPサーバーを指定
        System.Web.Mail.SmtpMail.SmtpServer = "mail.odds.example"
        ' メールを送信する 
        System.Web.Mail.SmtpMail.Send("sender@odds.example", "notify@odds.example", title, honbun)
        Exit Sub

NoSendMail:
        MsgBox("no!")
        MsgBox(Err.Number & Err.Description)

    End Sub

End Class
