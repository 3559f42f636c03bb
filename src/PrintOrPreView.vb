''' <summary>
'''  Define print model
''' </summary>
Friend Enum PrintOrPreView
    ''' <summary>
    ''' Values are not set explicitly, so PreView is 0 and is the default value.
    ''' </summary>
    PreView
    Print
End Enum
