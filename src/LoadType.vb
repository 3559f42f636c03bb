''' <summary>
'''  Specify load type
''' </summary>
Public Enum LoadType
    ' Summary:
    '     Specifies load measurement or load moment.
    ''' <summary>
    '''  AN ACTION due to loads. AN ACTION may be a MOMENT or a FORCE depending 
    '''  on the measurement process
    ''' </summary>
    Load = 0
    ''' <summary>
    '''  A MOMENT of force, sometimes called torque when acting about a bending 
    '''  or torsional AXIS.
    ''' </summary>
    Moment = 1
End Enum
