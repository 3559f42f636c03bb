''' <summary>
''' Hit-tests a point against a sub-area and maps main-world coordinates into sub-world ByRef
''' outputs.
''' </summary>
Public Interface ISubTransformationAera

    Function IsEnter(x As Double, y As Double) As Boolean

    Sub GetWorldCoordinates(xMainWorld As Double, yMainWorld As Double, ByRef xSubWorld As Double, ByRef ySubWorld As Double)

End Interface
