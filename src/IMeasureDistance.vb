''' <summary>
'''  Measure the distance between two points
''' </summary>
Public Interface IMeasureDistance

    ReadOnly Property StartPoint() As vp_Point

    ReadOnly Property EndPoint() As vp_Point

    ReadOnly Property Distance() As Double

    ReadOnly Property IsMeasuring() As Boolean

    Sub Start()

    ''' <summary>
    ''' Cancels a measurement begun by Start.
    ''' </summary>
    Sub AbortMeasure()

    ''' <summary>
    ''' Started and Stoped let listeners follow the measuring state that IsMeasuring reports.
    ''' </summary>
    Event Started(sender As Object, e As System.EventArgs)

    Event Stoped(sender As Object, e As System.EventArgs)

End Interface
