''' <summary>
'''  Specifies how <see cref="System.Drawing.Graphics.DrawString()"></see> objects are drawn.
''' </summary>
Public Enum VerticalAlignment
    ''' <summary>
    ''' Bottom is 0, which is the reverse of the order of Top in HorizontalAlignment.
    ''' </summary>
    Bottom = 0

    Center = 1

    Top = 2
End Enum
