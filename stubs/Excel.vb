' Stand-in for Excel's automation library, which needs Excel itself and COM. Only the members that
' Form1 calls, in the forms it calls them; the work is handed on to EPPlus. SaveAs writes an Office
' Open XML workbook, also under the .xls name that the caller gives.
Imports System.IO
Imports OfficeOpenXml
Imports OfficeOpenXml.Drawing.Chart

Namespace Microsoft.Office.Core
    Public Enum MsoTriState
        msoFalse
    End Enum

    Public Enum MsoScaleFrom
        msoScaleFromTopLeft
    End Enum
End Namespace

Namespace Excel
    Public Enum XlChartType
        xlXYScatterLinesNoMarkers
    End Enum

    Public Enum XlRowCol
        xlRows
    End Enum

    Public Enum XlAxisGroup
        xlPrimary
    End Enum

    Public Enum XlAxisType
        xlValue
    End Enum

    Public Enum XlDataLabelsType
        xlDataLabelsShowNone
    End Enum

    ' Nothing is shown or started here, so Visible, DisplayAlerts and Quit only keep their values.
    Public Class Application
        Public Visible As Boolean
        Public DisplayAlerts As Boolean = True
        Public ReadOnly Workbooks As New Workbooks

        Public Sub Quit()
        End Sub
    End Class

    Public Class Workbooks
        Public Function Add() As Workbook
            Dim package As New ExcelPackage
            package.Workbook.Worksheets.Add("Sheet1")
            Return New Workbook(package)
        End Function

        Public Function Open(ByVal fileName As String) As Workbook
            Return New Workbook(New ExcelPackage(New FileInfo(fileName)))
        End Function
    End Class

    Public Class Workbook
        Friend ReadOnly Package As ExcelPackage
        Public ReadOnly Worksheets As New Sheets

        Friend Sub New(ByVal package As ExcelPackage)
            Me.Package = package
            For Each sheet As ExcelWorksheet In package.Workbook.Worksheets
                Worksheets.List.Add(New Worksheet(Me, sheet))
            Next
        End Sub

        ' Drops the workbook; what was not saved is lost.
        Public Sub Close(ByVal saveChanges As Boolean)
            Package.Dispose()
        End Sub
    End Class

    Public Class Sheets
        Friend ReadOnly List As New List(Of Worksheet)

        ' Counts from 1.
        Public Function Item(ByVal index As Integer) As Worksheet
            Return List(index - 1)
        End Function
    End Class

    Public Class Worksheet
        Private ReadOnly Book As Workbook
        Friend ReadOnly Sheet As ExcelWorksheet
        Public ReadOnly ChartObjects As New ChartObjects
        Public ReadOnly Shapes As New Shapes(ChartObjects)

        Friend Sub New(ByVal book As Workbook, ByVal sheet As ExcelWorksheet)
            Me.Book = book
            Me.Sheet = sheet
        End Sub

        Public Function Range(ByVal address As String) As Range
            Return New Range(Sheet.Cells(address))
        End Function

        ' Writes the whole workbook, with the charts added since the last save.
        Public Sub SaveAs(ByVal fileName As String)
            For Each ws As Worksheet In Book.Worksheets.List
                For Each obj As ChartObject In ws.ChartObjects.List
                    obj.Chart.Write(ws.Sheet, obj)
                Next
                ws.ChartObjects.List.Clear()
            Next
            Book.Package.SaveAs(New FileInfo(fileName))
        End Sub
    End Class

    Public Class Range
        Friend ReadOnly Cells As ExcelRange

        Friend Sub New(ByVal cells As ExcelRange)
            Me.Cells = cells
        End Sub

        ' A two-dimensional array goes in from the top-left cell; a string starting with "=" is a
        ' formula.
        Public WriteOnly Property Value() As Object
            Set(ByVal data As Object)
                Dim top As Integer = Cells.Start.Row, left As Integer = Cells.Start.Column
                For r As Integer = 0 To data.GetUpperBound(0)
                    For c As Integer = 0 To data.GetUpperBound(1)
                        Dim cell As ExcelRange = Cells.Worksheet.Cells(top + r, left + c)
                        If TypeOf data(r, c) Is String AndAlso data(r, c).StartsWith("=") Then
                            cell.Formula = data(r, c).Substring(1)
                        Else
                            cell.Value = data(r, c)
                        End If
                    Next
                Next
            End Set
        End Property
    End Class

    Public Class ChartObjects
        Friend ReadOnly List As New List(Of ChartObject)

        ' Position and size in points.
        Public Function Add(ByVal left As Double, ByVal top As Double, ByVal width As Double, ByVal height As Double) As ChartObject
            Dim obj As New ChartObject With {.Left = left, .Top = top, .Width = width, .Height = height}
            List.Add(obj)
            Return obj
        End Function
    End Class

    Public Class Shapes
        Private ReadOnly Charts As ChartObjects

        Friend Sub New(ByVal charts As ChartObjects)
            Me.Charts = charts
        End Sub

        ' The sheet's shapes are its chart objects, counted from 1.
        Public Function Item(ByVal index As Integer) As Shape
            Return Charts.List(index - 1)
        End Function
    End Class

    Public Class Shape
        Public Left, Top, Width, Height As Double

        ' Scales the current size, keeping the top-left corner.
        Public Sub ScaleWidth(ByVal factor As Single, ByVal relativeToOriginalSize As Microsoft.Office.Core.MsoTriState, ByVal scale As Microsoft.Office.Core.MsoScaleFrom)
            Width *= factor
        End Sub

        Public Sub ScaleHeight(ByVal factor As Single, ByVal relativeToOriginalSize As Microsoft.Office.Core.MsoTriState, ByVal scale As Microsoft.Office.Core.MsoScaleFrom)
            Height *= factor
        End Sub
    End Class

    Public Class ChartObject
        Inherits Shape
        Public ReadOnly Chart As New Chart
    End Class

    Public Class Chart
        Public ChartType As XlChartType
        Public HasTitle As Boolean
        Public ReadOnly ChartTitle As New ChartTitle
        Private ReadOnly ValueAxes As New Axes
        Private Source As ExcelRange
        Private ReadOnly Series As New List(Of Series)

        ' Plotted by rows: the first row holds the X values, and each row after it is a series.
        Public Sub SetSourceData(ByVal source As Range, ByVal plotBy As XlRowCol)
            Me.Source = source.Cells
            Series.Clear()
            For r As Integer = source.Cells.Start.Row + 1 To source.Cells.End.Row
                Series.Add(New Series)
            Next
        End Sub

        Public Function Axes(Optional ByVal type As Object = Nothing, Optional ByVal axisGroup As XlAxisGroup = XlAxisGroup.xlPrimary) As Axes
            Return ValueAxes
        End Function

        Public Function SeriesCollection(ByVal index As Integer) As Series
            Return Series(index - 1)
        End Function

        ' Adds this chart to the sheet as an EPPlus chart of the same type, in pixels at 96 dpi.
        Friend Sub Write(ByVal sheet As ExcelWorksheet, ByVal obj As ChartObject)
            Dim target As ExcelChart = sheet.Drawings.AddChart("Chart" & (sheet.Drawings.Count + 1), [Enum].Parse(GetType(eChartType), ChartType.ToString().Substring(2)))
            Dim first As Integer = Source.Start.Column, last As Integer = Source.End.Column, top As Integer = Source.Start.Row
            Dim xValues As String = ExcelCellBase.GetAddress(top, first, top, last)
            For n As Integer = 0 To Series.Count - 1
                Dim added As Object = target.Series.Add(ExcelCellBase.GetAddress(top + n + 1, first, top + n + 1, last), xValues)
                If Series(n).DataLabels = XlDataLabelsType.xlDataLabelsShowNone Then added.DataLabel.ShowValue = False
            Next
            If HasTitle Then target.Title.Text = ChartTitle.Text
            target.YAxis.MajorUnit = ValueAxes.Item(XlAxisType.xlValue).MajorUnit
            target.YAxis.MaxValue = ValueAxes.Item(XlAxisType.xlValue).MaximumScale
            target.SetPosition(CInt(obj.Top * 96 / 72), CInt(obj.Left * 96 / 72))
            target.SetSize(CInt(obj.Width * 96 / 72), CInt(obj.Height * 96 / 72))
        End Sub
    End Class

    Public Class ChartTitle
        Public Text As String
    End Class

    Public Class Axes
        Private ReadOnly ValueAxis As New Axis

        Public Function Item(ByVal type As XlAxisType) As Axis
            Return ValueAxis
        End Function
    End Class

    ' Nothing leaves a scale automatic.
    Public Class Axis
        Public MajorUnit As Double?
        Public MaximumScale As Double?
    End Class

    Public Class Series
        Public DataLabels As XlDataLabelsType?

        Public Sub ApplyDataLabels(ByVal type As XlDataLabelsType)
            DataLabels = type
        End Sub
    End Class
End Namespace
