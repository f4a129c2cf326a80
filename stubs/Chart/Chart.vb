' Stand-in for the chart control of System.Windows.Forms.DataVisualization, whose Mono build
' throws NotImplementedException once a chart area or series is added. It holds only what
' AmpereRecorder sets and draws each series' points that fall inside the axis ranges.
Imports System.Collections.ObjectModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace System.Windows.Forms.DataVisualization.Charting

    Public Enum ChartValueType
        DateTime
    End Enum

    Public Enum DateTimeIntervalType
        Seconds
    End Enum

    Public Enum IntervalAutoMode
        FixedCount
    End Enum

    Public Class Chart
        Inherits Control

        Public ReadOnly Property ChartAreas As New Collection(Of ChartArea)
        Public ReadOnly Property Series As New SeriesCollection(Me)

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If ChartAreas.Count = 0 Then Return
            Dim x = ChartAreas(0).AxisX, y = ChartAreas(0).AxisY
            ' Axis limits start at 0 in this stub, so nothing is drawn until both ranges are set,
            ' unlike the library, whose default limits are NaN and scale to the data.
            If x.Maximum <= x.Minimum OrElse y.Maximum <= y.Minimum Then Return
            For Each s In Series
                For Each p In s.Points
                    If p.Key < x.Minimum OrElse p.Key > x.Maximum OrElse p.Value < y.Minimum OrElse p.Value > y.Maximum Then Continue For
                    Dim px = CSng((p.Key - x.Minimum) / (x.Maximum - x.Minimum) * (Width - 1))
                    Dim py = CSng((y.Maximum - p.Value) / (y.Maximum - y.Minimum) * (Height - 1))
                    ' Each point is drawn as a dot whose radius is BorderWidth, with no line
                    ' joining points, unlike the library, where BorderWidth sets a line or border
                    ' width.
                    e.Graphics.FillEllipse(Brushes.Blue, px - s.BorderWidth, py - s.BorderWidth, 2 * s.BorderWidth + 1, 2 * s.BorderWidth + 1)
                Next
            Next
        End Sub
    End Class

    Public Class SeriesCollection
        Inherits Collection(Of Series)

        Private ReadOnly _chart As Chart

        Public Sub New(chart As Chart)
            _chart = chart
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As Series)
            item.Points.Chart = _chart
            MyBase.InsertItem(index, item)
        End Sub
    End Class

    Public Class ChartArea
        Public ReadOnly Property AxisX As New Axis
        Public ReadOnly Property AxisY As New Axis
    End Class

    Public Class Axis
        ''' <summary>
        ''' These settings are stored here but never used in drawing, whereas the library uses them
        ''' to lay out the axis scale and labels.
        ''' </summary>
        Public Property IsStartedFromZero As Boolean
        Public ReadOnly Property ScaleView As New AxisScaleView
        Public Property IntervalAutoMode As IntervalAutoMode
        Public Property IntervalType As DateTimeIntervalType
        Public ReadOnly Property LabelStyle As New LabelStyle
        Public Property Interval As Double
        Public Property Minimum As Double
        Public Property Maximum As Double
    End Class

    Public Class AxisScaleView
        Public Property Zoomable As Boolean
        Public Property SizeType As DateTimeIntervalType
    End Class

    Public Class LabelStyle
        Public Property Format As String
    End Class

    Public Class Series
        Public Property XValueType As ChartValueType
        Public Property BorderWidth As Integer
        Public ReadOnly Property Points As New DataPointCollection
    End Class

    ''' <summary>Points as (X, Y) pairs; a change repaints the chart that holds the series.</summary>
    Public Class DataPointCollection
        Inherits List(Of KeyValuePair(Of Double, Double))

        Friend Chart As Chart

        Public Shadows Sub Clear()
            MyBase.Clear()
            Chart?.Invalidate()
        End Sub

        Public Function AddXY(xValue As Object, yValue As Object) As Integer
            Add(New KeyValuePair(Of Double, Double)(CDbl(xValue), CDbl(yValue)))
            Chart?.Invalidate()
            Return Count - 1
        End Function
    End Class

End Namespace
