Imports System.Globalization
Imports System.Text

''' <summary>
''' Writes a drawing as an ASCII DXF file (AutoCAD R12): DXF_Start opens the file, the other calls
''' collect the header limits, the VPORT and LAYER tables and the entities, and DXF_Close writes
''' them all and closes the file.
''' </summary>
Public Class DXFFormat

    Private Shared ReadOnly mObj As New DXFFormat

    ''' <summary>
    ''' DXF text height per unit of the text height the drawing objects compute.
    ''' </summary>
    Public Shared TextHeightFactor As Double = 1.0

    Private mWriter As System.IO.StreamWriter
    Private mHeader As New StringBuilder
    Private mTables As New StringBuilder
    Private mLayers As New StringBuilder
    Private mLayerCount As Integer
    Private mEntities As New StringBuilder

    Public Shared ReadOnly Property Obj() As DXFFormat
        Get
            Return mObj
        End Get
    End Property

#Region " File "
    ''' <summary>
    ''' Opens the file; False when it cannot be written. Version 1 is the only format, R12.
    ''' </summary>
    Public Function DXF_Start(ByVal FileName As String, ByVal Version As Integer) As Boolean
        Try
            mWriter = New System.IO.StreamWriter(FileName, False, Encoding.GetEncoding(1252))
        Catch ex As Exception
            Return False
        End Try
        mHeader.Length = 0
        mTables.Length = 0
        mLayers.Length = 0
        mLayerCount = 0
        mEntities.Length = 0
        Add(mHeader, 9, "$ACADVER")
        Add(mHeader, 1, "AC1009")
        Return True
    End Function

    Public Sub DXF_Close()
        Dim file As New StringBuilder
        Add(file, 0, "SECTION")
        Add(file, 2, "HEADER")
        file.Append(mHeader)
        Add(file, 0, "ENDSEC")
        Add(file, 0, "SECTION")
        Add(file, 2, "TABLES")
        file.Append(mTables)
        Add(file, 0, "TABLE")
        Add(file, 2, "LAYER")
        Add(file, 70, mLayerCount)
        file.Append(mLayers)
        Add(file, 0, "ENDTAB")
        Add(file, 0, "ENDSEC")
        Add(file, 0, "SECTION")
        Add(file, 2, "ENTITIES")
        file.Append(mEntities)
        Add(file, 0, "ENDSEC")
        Add(file, 0, "EOF")
        mWriter.Write(file.ToString())
        mWriter.Close()
        mWriter = Nothing
    End Sub
#End Region

#Region " Header and tables "
    Public Sub DXF_Limiten(ByVal minX As Double, ByVal maxX As Double, ByVal minY As Double, ByVal maxY As Double)
        Add(mHeader, 9, "$LIMMIN")
        Add(mHeader, 10, minX)
        Add(mHeader, 20, minY)
        Add(mHeader, 9, "$LIMMAX")
        Add(mHeader, 10, maxX)
        Add(mHeader, 20, maxY)
    End Sub

    ''' <summary>
    ''' The active viewport shows the given area: its centre, its height and its aspect ratio.
    ''' </summary>
    Public Sub DXF_VPORT(ByVal minX As Double, ByVal maxX As Double, ByVal minY As Double, ByVal maxY As Double)
        Add(mTables, 0, "TABLE")
        Add(mTables, 2, "VPORT")
        Add(mTables, 70, 1)
        Add(mTables, 0, "VPORT")
        Add(mTables, 2, "*ACTIVE")
        Add(mTables, 70, 0)
        Add(mTables, 10, 0.0)
        Add(mTables, 20, 0.0)
        Add(mTables, 11, 1.0)
        Add(mTables, 21, 1.0)
        Add(mTables, 12, (minX + maxX) / 2)
        Add(mTables, 22, (minY + maxY) / 2)
        Add(mTables, 40, maxY - minY)
        Add(mTables, 41, If(maxY > minY, (maxX - minX) / (maxY - minY), 1.0))
        Add(mTables, 0, "ENDTAB")
    End Sub

    Public Sub DXF_Layer(ByVal Name As String)
        Add(mLayers, 0, "LAYER")
        Add(mLayers, 2, Name)
        Add(mLayers, 70, 0)
        Add(mLayers, 62, 7)
        Add(mLayers, 6, "CONTINUOUS")
        mLayerCount += 1
    End Sub
#End Region

#Region " Entities "
    Public Sub DXF_Line(ByVal Layer As String, ByVal Color As Integer, _
                        ByVal x1 As Double, ByVal y1 As Double, ByVal z1 As Double, _
                        ByVal x2 As Double, ByVal y2 As Double, ByVal z2 As Double)
        AddEntity("LINE", Layer, Color, x1, y1, z1)
        Add(mEntities, 11, x2)
        Add(mEntities, 21, y2)
        Add(mEntities, 31, z2)
    End Sub

    ''' <summary>
    ''' An arc runs counter-clockwise from StartAngle to EndAngle, in degrees.
    ''' </summary>
    Public Sub DXFARC(ByVal Layer As String, ByVal Color As Integer, _
                      ByVal x As Double, ByVal y As Double, ByVal z As Double, ByVal r As Double, _
                      ByVal StartAngle As Double, ByVal EndAngle As Double)
        AddEntity("ARC", Layer, Color, x, y, z)
        Add(mEntities, 40, r)
        Add(mEntities, 50, StartAngle)
        Add(mEntities, 51, EndAngle)
    End Sub

    ''' <summary>
    ''' Alignment is the DXF horizontal justification: 0 left, 1 centre, 2 right. A justified
    ''' text is placed by its alignment point, which is the same point here.
    ''' </summary>
    Public Sub DXF_Text(ByVal Layer As String, ByVal Color As Integer, _
                        ByVal x As Double, ByVal y As Double, ByVal z As Double, _
                        ByVal Height As Double, ByVal Alignment As Integer, ByVal Angle As Double, ByVal Text As String)
        AddEntity("TEXT", Layer, Color, x, y, z)
        Add(mEntities, 40, Height)
        Add(mEntities, 1, Text)
        Add(mEntities, 50, Angle)
        If Alignment <> 0 Then
            Add(mEntities, 72, Alignment)
            Add(mEntities, 11, x)
            Add(mEntities, 21, y)
            Add(mEntities, 31, z)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' The groups every entity starts with: its type, layer, colour and first point.
    ''' </summary>
    Private Sub AddEntity(ByVal Type As String, ByVal Layer As String, ByVal Color As Integer, _
                          ByVal x As Double, ByVal y As Double, ByVal z As Double)
        Add(mEntities, 0, Type)
        Add(mEntities, 8, Layer)
        Add(mEntities, 62, Color)
        Add(mEntities, 10, x)
        Add(mEntities, 20, y)
        Add(mEntities, 30, z)
    End Sub

    ''' <summary>
    ''' One group: the code on one line, the value on the next, numbers with a decimal point.
    ''' </summary>
    Private Shared Sub Add(ByVal sb As StringBuilder, ByVal code As Integer, ByVal value As Object)
        sb.Append(code.ToString().PadLeft(3)).Append(vbCrLf)
        If TypeOf value Is Double Then
            sb.Append(CDbl(value).ToString("0.0#####", CultureInfo.InvariantCulture))
        Else
            sb.Append(Convert.ToString(value, CultureInfo.InvariantCulture))
        End If
        sb.Append(vbCrLf)
    End Sub

End Class
