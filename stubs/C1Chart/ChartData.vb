' Stands in for the data and style classes of ComponentOne C1Chart for WinForms (C1.Win.C1Chart):
' the members TestCaseBase.VB uses to fill a chart with series.
Imports System.Collections.ObjectModel
Imports System.Drawing

Public Class Title
    Public Property Text As String = ""
End Class

Public Class Axis
    Public Property Text As String = ""
End Class

Public Class Area
    Public ReadOnly Property AxisX As New Axis
    Public ReadOnly Property AxisY As New Axis
End Class

Public Class Legend
    Public Property Visible As Boolean
    Public Property Compass As CompassEnum = CompassEnum.East
End Class

Public Class ChartGroups
    ''' <summary>
    ''' Holds one group, so Item(1) throws IndexOutOfRangeException in this stub, unlike C1Chart,
    ''' which has two chart groups (Group0 and Group1).
    ''' </summary>
    Private ReadOnly m_Groups As ChartGroup() = {New ChartGroup()}

    Default Public ReadOnly Property Item(ByVal index As Integer) As ChartGroup
        Get
            Return m_Groups(index)
        End Get
    End Property

    Public ReadOnly Property Group0 As ChartGroup
        Get
            Return m_Groups(0)
        End Get
    End Property
End Class

Public Class ChartGroup
    Public ReadOnly Property ChartData As New ChartData
End Class

Public Class ChartData
    Public ReadOnly Property SeriesList As New ChartDataSeriesCollection
End Class

Public Class ChartDataSeriesCollection
    Inherits Collection(Of ChartDataSeries)

    Public Function AddNewSeries() As ChartDataSeries
        Dim series As New ChartDataSeries
        Add(series)
        Return series
    End Function
End Class

Public Class ChartDataSeries
    Public Property Label As String = ""
    Public Property LegendEntry As Boolean
    Public ReadOnly Property SymbolStyle As New SymbolStyle
    Public ReadOnly Property LineStyle As New LineStyle
    Public ReadOnly Property X As New ChartDataArray
    Public ReadOnly Property Y As New ChartDataArray
End Class

''' <summary>The values of one coordinate of a series, in order.</summary>
Public Class ChartDataArray
    Inherits List(Of Double)

    Public ReadOnly Property Length As Integer
        Get
            Return Count
        End Get
    End Property
End Class

Public Class SymbolStyle
    Public Property Color As Color = Color.Black
    Public Property Shape As SymbolShapeEnum
End Class

Public Class LineStyle
    Public Property Color As Color = Color.Black
    Public Property Pattern As LinePatternEnum = LinePatternEnum.Solid
    Public Property Thickness As Integer = 1
End Class

Public Enum SymbolShapeEnum
    None
End Enum

Public Enum LinePatternEnum
    Solid
    Dot
End Enum

Public Enum CompassEnum
    ''' <summary>
    ''' Only East exists in this stub; C1Chart's CompassEnum can also place the legend North, South
    ''' or West.
    ''' </summary>
    East
End Enum
