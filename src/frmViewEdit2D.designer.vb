<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewEdit2D
  Inherits System.Windows.Forms.Form

  'Form overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing AndAlso components IsNot Nothing Then
      components.Dispose()
    End If
    MyBase.Dispose(disposing)
  End Sub

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.ToolStripContainer1 = New System.Windows.Forms.ToolStripContainer()
    Me.ViewBox = New System.Windows.Forms.PictureBox()
    Me.ToolStripContainer1.ContentPanel.SuspendLayout()
    Me.ToolStripContainer1.SuspendLayout()
    CType(Me.ViewBox, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'ToolStripContainer1
    '
    Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.ViewBox)
    Me.ToolStripContainer1.ContentPanel.Size = New System.Drawing.Size(784, 536)
    Me.ToolStripContainer1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ToolStripContainer1.Location = New System.Drawing.Point(0, 0)
    Me.ToolStripContainer1.Name = "ToolStripContainer1"
    Me.ToolStripContainer1.Size = New System.Drawing.Size(784, 561)
    Me.ToolStripContainer1.TabIndex = 0
    '
    'ViewBox
    '
    Me.ViewBox.BackColor = System.Drawing.Color.White
    Me.ViewBox.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ViewBox.Location = New System.Drawing.Point(0, 0)
    Me.ViewBox.Name = "ViewBox"
    Me.ViewBox.Size = New System.Drawing.Size(784, 536)
    Me.ViewBox.TabIndex = 0
    Me.ViewBox.TabStop = False
    '
    'frmViewEdit2D
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(784, 561)
    Me.Controls.Add(Me.ToolStripContainer1)
    Me.KeyPreview = True
    Me.Name = "frmViewEdit2D"
    Me.Text = "View"
    Me.ToolStripContainer1.ContentPanel.ResumeLayout(False)
    Me.ToolStripContainer1.ResumeLayout(False)
    Me.ToolStripContainer1.PerformLayout()
    CType(Me.ViewBox, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub
  Protected WithEvents ToolStripContainer1 As System.Windows.Forms.ToolStripContainer
  Protected WithEvents ViewBox As System.Windows.Forms.PictureBox
End Class
