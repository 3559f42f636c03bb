''' <summary>
''' Converts lengths between the viewport's length units.
''' </summary>
Public Class MeasureConvert

    Private Shared ReadOnly mObj As New MeasureConvert

    Public Shared ReadOnly Property Obj() As MeasureConvert
        Get
            Return mObj
        End Get
    End Property

    ''' <summary>
    ''' Converts a length between mm, cm and m; e_Scale on either side converts nothing.
    ''' </summary>
    Public Function ConvL(ByVal value As Double, ByVal fromMeasure As vp_Viewport.eLongMeasure, ByVal toMeasure As vp_Viewport.eLongMeasure) As Double
        If fromMeasure = vp_Viewport.eLongMeasure.e_Scale OrElse toMeasure = vp_Viewport.eLongMeasure.e_Scale Then
            Return value
        End If
        Return value * Millimetres(fromMeasure) / Millimetres(toMeasure)
    End Function

    Private Shared Function Millimetres(ByVal measure As vp_Viewport.eLongMeasure) As Double
        Select Case measure
            Case vp_Viewport.eLongMeasure.e_CM : Return 10
            Case vp_Viewport.eLongMeasure.e_M : Return 1000
            Case Else : Return 1
        End Select
    End Function

End Class
