' Holds the trace of one median filtering run: the adjustment that produced it and, for each
' processed point, the window used, its median and the median-subtracted result.
' PerformMedianFiltering creates this container with itself and appends one point record per entry
' of PointItems, in order.
Option Strict On
Option Explicit On 
Option Infer Off

Imports System.Collections.Generic

''' <summary>
''' Returned even when filtering fails; Points is then empty if the start window could not be
''' filled, or holds only records added before an exception.
''' </summary>
Public Class MedianFilteringDebugOutput

#Region " Fields "
    Private _Adjustment As MedianFilteringCurveAdjustment
    Private _Points As List(Of MedianFilteringPointDebugOutput)
#End Region

#Region " Properties "
    Public Property Adjustment() As MedianFilteringCurveAdjustment
        Get
            Return _Adjustment
        End Get
        Set(ByVal Value As MedianFilteringCurveAdjustment)
            _Adjustment = Value
        End Set
    End Property

    Public Property Points() As List(Of MedianFilteringPointDebugOutput)
        Get
            Return _Points
        End Get
        Set(ByVal Value As List(Of MedianFilteringPointDebugOutput))
            _Points = Value
        End Set
    End Property

#End Region

#Region " Constructors "
    Friend Sub New(ByVal adjustment As MedianFilteringCurveAdjustment)
        Points = New List(Of MedianFilteringPointDebugOutput)
        Me.Adjustment = adjustment
    End Sub
#End Region

End Class

''' <summary>
''' Records exist for every entry of PointItems, including invalid or excluded points, which still
''' get the current window's median subtracted.
''' </summary>
Public Class MedianFilteringPointDebugOutput

#Region " Fields "
    Private _CurrentWindow As List(Of PointItem)
    Private _MedianSubtractedPoint As PointItem
    Private _Median As Double
#End Region

#Region " Properties "
    Public Property CurrentWindow() As List(Of PointItem)
        Get
            Return _CurrentWindow
        End Get
        Set(ByVal Value As List(Of PointItem))
            _CurrentWindow = Value
        End Set
    End Property

    Public Property MedianSubtractedPoint() As PointItem
        Get
            Return _MedianSubtractedPoint
        End Get
        Set(ByVal Value As PointItem)
            _MedianSubtractedPoint = Value
        End Set
    End Property

    Public Property Median() As Double
        Get
            Return _Median
        End Get
        Set(ByVal Value As Double)
            _Median = Value
        End Set
    End Property
#End Region

#Region " Constructors "
    Friend Sub New()
    End Sub
#End Region

End Class
