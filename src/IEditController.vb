Imports System
Imports SellaVia

''' <summary>
''' Edit controller
''' </summary>
Public Interface IEditController

    ''' <summary>
    ''' Tag is untyped, so each implementation must cast it to the type it expects.
    ''' </summary>
    Sub Init(ID As String, Tag As Object)

    ''' <summary>
    ''' Caption
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetCaption() As String
    ''' <summary>
    ''' Unit symbol
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetUnitSymbol() As String
    ''' <summary>
    ''' Current value
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetValue() As String
    ''' <summary>
    '''  Set value
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function SetValue(value As String) As Boolean

    ''' <summary>
    ''' Read-only here, so callers can query the error state but not clear it.
    ''' </summary>
    ReadOnly Property HasError() As Boolean
    ''' <summary>
    ''' Text to show alongside HasError.
    ''' </summary>
    ReadOnly Property Message() As String
End Interface
