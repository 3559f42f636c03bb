Imports System.Drawing.Imaging
Imports System.Drawing.Printing

''' <summary>
''' The context menu on a picture's cover: copy to the clipboard, save as image, export as DXF,
''' print and print preview. Each item runs what the picture already offers.
''' </summary>
Public Class ContextMenuProvider
    Implements IContextMenuProvider

    Private _Picture As vp_Picture
    Private _ContextMenu As ContextMenuStrip
    Private _GetFileName As IContextMenuProvider.GetFileNameDelegate

#Region " Constructor "
    ''' <summary>
    ''' The menu shows on the picture's cover; a cover set later gets it through CoverChanged.
    ''' </summary>
    Public Sub New(ByVal picture As vp_Picture)
        _Picture = picture
        _ContextMenu = New ContextMenuStrip()
        _ContextMenu.Items.Add("Copy", Nothing, AddressOf Copy_Click)
        _ContextMenu.Items.Add("Save image...", Nothing, AddressOf SaveImage_Click)
        _ContextMenu.Items.Add("Export DXF...", Nothing, AddressOf ExportDXF_Click)
        _ContextMenu.Items.Add(New ToolStripSeparator())
        _ContextMenu.Items.Add("Print", Nothing, AddressOf Print_Click)
        _ContextMenu.Items.Add("Print preview...", Nothing, AddressOf PrintPreview_Click)
        AddHandler picture.Viewport.CoverChanged, AddressOf Viewport_CoverChanged
        SetCoverMenu()
    End Sub
#End Region

#Region " Properties "
    Public Property ContextMenu() As ContextMenuStrip Implements IContextMenuProvider.ContextMenu
        Get
            Return _ContextMenu
        End Get
        Set(ByVal value As ContextMenuStrip)
            _ContextMenu = value
            SetCoverMenu()
        End Set
    End Property

    ''' <summary>
    ''' The caller's file-name function for saving and exporting; when it is Nothing, a save
    ''' dialog asks.
    ''' </summary>
    Public Property GetFileName() As IContextMenuProvider.GetFileNameDelegate Implements IContextMenuProvider.GetFileName
        Get
            Return _GetFileName
        End Get
        Set(ByVal value As IContextMenuProvider.GetFileNameDelegate)
            _GetFileName = value
        End Set
    End Property
#End Region

#Region " Cover "
    Private Sub Viewport_CoverChanged(ByVal Sender As Object, ByVal e As System.EventArgs)
        SetCoverMenu()
    End Sub

    Private Sub SetCoverMenu()
        If _Picture.Viewport.Cover IsNot Nothing Then
            _Picture.Viewport.Cover.ContextMenuStrip = _ContextMenu
        End If
    End Sub
#End Region

#Region " Menu items "
    Private Sub Copy_Click(ByVal sender As Object, ByVal e As EventArgs)
        _Picture.CopyToClipboard()
    End Sub

    ''' <summary>
    ''' The image format follows the file's extension; any other extension saves a GIF.
    ''' </summary>
    Private Sub SaveImage_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim fileName As String = AskFileName("GIF (*.gif)|*.gif|PNG (*.png)|*.png|JPEG (*.jpg)|*.jpg|Bitmap (*.bmp)|*.bmp")
        If String.IsNullOrEmpty(fileName) Then Exit Sub
        Select Case System.IO.Path.GetExtension(fileName).ToLowerInvariant()
            Case ".png" : _Picture.Save(fileName, ImageFormat.Png)
            Case ".jpg", ".jpeg" : _Picture.Save(fileName, ImageFormat.Jpeg)
            Case ".bmp" : _Picture.Save(fileName, ImageFormat.Bmp)
            Case Else : _Picture.Save(fileName)
        End Select
    End Sub

    Private Sub ExportDXF_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim fileName As String = AskFileName("DXF (*.dxf)|*.dxf")
        If String.IsNullOrEmpty(fileName) Then Exit Sub
        _Picture.DXF(fileName)
    End Sub

    Private Sub Print_Click(ByVal sender As Object, ByVal e As EventArgs)
        PrintPicture(PrintOrPreView.Print)
    End Sub

    Private Sub PrintPreview_Click(ByVal sender As Object, ByVal e As EventArgs)
        PrintPicture(PrintOrPreView.PreView)
    End Sub

    ''' <summary>
    ''' From GetFileName when the caller set it, else from a save dialog; empty when none is given.
    ''' </summary>
    Private Function AskFileName(ByVal filter As String) As String
        If _GetFileName IsNot Nothing Then
            Return _GetFileName()
        End If
        Using dialog As New SaveFileDialog()
            dialog.Filter = filter
            If dialog.ShowDialog() = DialogResult.OK Then
                Return dialog.FileName
            End If
        End Using
        Return String.Empty
    End Function
#End Region

#Region " Printing "
    ''' <summary>
    ''' Prints the picture on the default printer, or shows it in a print preview.
    ''' </summary>
    Private Sub PrintPicture(ByVal mode As PrintOrPreView)
        Using document As New PrintDocument()
            AddHandler document.PrintPage, AddressOf Document_PrintPage
            If mode = PrintOrPreView.Print Then
                document.Print()
            Else
                Using preview As New PrintPreviewDialog()
                    preview.Document = document
                    preview.ShowDialog()
                End Using
            End If
        End Using
    End Sub

    ''' <summary>
    ''' One page: the drawing is scaled to fit the margin bounds and drawn inside them.
    ''' </summary>
    Private Sub Document_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        Dim printer As New HDFrame.Print_PHYSICAL(e.MarginBounds)
        _Picture.Viewport.GetPrintScale_PageFrame(printer)
        _Picture.Print(printer, e.Graphics)
    End Sub
#End Region

End Class
