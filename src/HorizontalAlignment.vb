''' <summary>
''' Specifies how String objects are drawn.
''' </summary>
Public Enum HorizontalAlignment
    ''' <summary>
    ''' Values are set explicitly, so integer casts to and from this enum depend on them.
    ''' </summary>
    Left = 0

    Center = 1

    Right = 2

End Enum
