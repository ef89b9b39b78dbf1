' Stand-in for Excel (Microsoft.Office.Interop.Excel): charts on a worksheet. No chart is drawn; each part keeps what is set on it.
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.Excel

    ' A collection whose items are reached by a 1-based index, as the Office collections are.
    Public MustInherit Class ItemList(Of T)
        Friend ReadOnly List As New List(Of T)
        Default Public ReadOnly Property Item(ByVal Index As Object) As T
            Get
                ' Only a number works as Index here; a name fails in CInt, unlike the Excel
                ' collections, which also find an item by its name.
                Return List(CInt(Index) - 1)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property
    End Class

    Public Class ChartObjects
        Inherits ItemList(Of ChartObject)
        Public Function Add(ByVal Left As Double, ByVal Top As Double, ByVal Width As Double, ByVal Height As Double) As ChartObject
            Dim o As New ChartObject With {.Left = Left, .Top = Top, .Width = Width, .Height = Height}
            List.Add(o)
            Return o
        End Function
    End Class

    Public Class ChartObject
        Public Property Left As Double
        Public Property Top As Double
        Public Property Width As Double
        Public Property Height As Double
        Public Property RoundedCorners As Boolean
        Public Property Shadow As Boolean
        Public ReadOnly Property Chart As New Chart()
    End Class

    Public Class Chart
        Private ReadOnly m_oSeries As New SeriesCollection()
        Private ReadOnly m_oAxes As New Dictionary(Of String, Axis)
        Public Property ChartType As XlChartType
        Public Property SourceData As Range
        Public Property PlotBy As Object
        Public Property HasLegend As Boolean
        Public ReadOnly Property Legend As New Legend()
        Public Property HasTitle As Boolean
        Public ReadOnly Property ChartTitle As New ChartTitle()
        Public ReadOnly Property ChartArea As New ChartArea()
        Public ReadOnly Property PlotArea As New PlotArea()
        Public Property Elevation As Object
        Public Property Perspective As Object
        Public Property Rotation As Object
        Public Property RightAngleAxes As Object
        Public Property HeightPercent As Object
        Public Property AutoScaling As Object

        ' One series for each column of the source range after the first (the first holds the categories).
        Public Sub SetSourceData(ByVal Source As Range, Optional ByVal PlotBy As Object = Nothing)
            SourceData = Source
            Me.PlotBy = PlotBy
            m_oSeries.List.Clear()
            ' PlotBy is only stored. The series count always follows the columns, even for xlRows,
            ' where Excel makes one series per row of the source range.
            Dim nSeries As Integer = Math.Max(1, Source.Columns.Count - 1)
            For i As Integer = 1 To nSeries
                m_oSeries.NewSeries()
            Next
        End Sub

        Public Function SeriesCollection(Optional ByVal Index As Object = Nothing) As Object
            If Index Is Nothing Then Return m_oSeries
            Return m_oSeries.Item(Index)
        End Function

        Public Function Axes(Optional ByVal Type As Object = Nothing, Optional ByVal AxisGroup As Object = Nothing) As Object
            ' With no Type this returns a single Axis, kept under the key "0,1", unlike Excel,
            ' where Axes() with no arguments returns the Axes collection.
            Dim sKey As String = CInt(If(Type, 0)) & "," & CInt(If(AxisGroup, 1))
            If Not m_oAxes.ContainsKey(sKey) Then m_oAxes(sKey) = New Axis()
            Return m_oAxes(sKey)
        End Function

        Public Sub ApplyDataLabels(Optional ByVal Type As Object = Nothing, Optional ByVal LegendKey As Object = Nothing)
            For Each s As Series In m_oSeries.List
                s.HasDataLabels = True
                For Each d As DataLabel In s.DataLabels
                    If Type IsNot Nothing Then d.Type = Type
                    If LegendKey IsNot Nothing Then d.ShowLegendKey = LegendKey
                Next
            Next
        End Sub
    End Class

    Public Class SeriesCollection
        Inherits ItemList(Of Series)
        Public Function NewSeries() As Series
            Dim s As New Series()
            List.Add(s)
            Return s
        End Function
    End Class

    Public Class Series
        Private ReadOnly m_oLabels As New DataLabels()
        Public Property Values As Object
        Public Property XValues As Object
        Public Property Name As Object
        Public Property BubbleSizes As Object
        Public Property ChartType As XlChartType
        Public Property HasDataLabels As Boolean
        Public ReadOnly Property Border As New ChartBorder()
        Public Property MarkerBackgroundColorIndex As Object
        Public Property MarkerForegroundColorIndex As Object
        Public Property MarkerStyle As Object
        Public Property MarkerSize As Object
        Public Property Smooth As Object
        Public Property Shadow As Object
        Public Function DataLabels(Optional ByVal Index As Object = Nothing) As Object
            If Index Is Nothing Then Return m_oLabels
            ' Each series holds just one label, so any Index above 1 fails here, unlike Excel,
            ' which keeps one data label per point.
            Return m_oLabels.List(CInt(Index) - 1)
        End Function
    End Class

    ' The data labels of a series: one label, kept once labels are asked for.
    Public Class DataLabels
        Implements IEnumerable
        Friend ReadOnly List As New List(Of DataLabel) From {New DataLabel()}
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    Public Class DataLabel
        Public Property Type As Object
        Public Property ShowLegendKey As Object
    End Class

    Public Class Axis
        Public Property MinimumScale As Object
        Public Property MaximumScale As Object
        Public Property MajorUnit As Object
        Public Property MinorUnit As Object
        Public Property Crosses As Object
        Public Property CrossesAt As Object
        Public Property ScaleType As Object
        Public Property DisplayUnit As Object
        Public Property ReversePlotOrder As Object
        Public Property HasTitle As Boolean
        Public ReadOnly Property AxisTitle As New ChartTitle()
        Public ReadOnly Property Border As New ChartBorder()
        Public Property MajorTickMark As Object
        Public Property MinorTickMark As Object
        Public Property TickLabelPosition As Object
        Public Property HasMajorGridlines As Boolean
        Public Property HasMinorGridlines As Boolean
    End Class

    Public Class ChartTitle
        Public ReadOnly Property Characters As New Characters()
    End Class

    Public Class Characters
        Public Property Text As String
    End Class

    Public Class Legend
        Public Property Position As XlLegendPosition
    End Class

    Public Class ChartBorder
        Public Property LineStyle As Object
        Public Property Weight As Object
        Public Property ColorIndex As Object
    End Class

    Public Class ChartInterior
        Public Property ColorIndex As Object
    End Class

    Public Class PlotArea
        Public ReadOnly Property Border As New ChartBorder()
        Public ReadOnly Property Interior As New ChartInterior()
    End Class

    Public Class ChartArea
        Public ReadOnly Property Fill As New FillFormat()
    End Class

    Public Class FillFormat
        Public Property Visible As Object
        Public ReadOnly Property ForeColor As New ColorFormat()
        Public ReadOnly Property BackColor As New ColorFormat()
        Public Property PresetTexture As Object
        Public Property GradientStyle As Object
        Public Property GradientVariant As Object
        Public Sub PresetTextured(ByVal PresetTexture As MsoPresetTexture)
            Me.PresetTexture = PresetTexture
        End Sub
        Public Sub TwoColorGradient(ByVal Style As MsoGradientStyle, ByVal [Variant] As Integer)
            GradientStyle = Style
            GradientVariant = [Variant]
        End Sub
    End Class

    Public Class ColorFormat
        Public Property SchemeColor As Object
    End Class

End Namespace
