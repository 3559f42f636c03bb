<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewEdit3D
  Inherits FentaVan.ViewGraphic.frmViewEdit2D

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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmViewEdit3D))
    Me.ModeltoolStrip = New System.Windows.Forms.ToolStrip()
    Me.toolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
    Me.tsbModelTop = New System.Windows.Forms.ToolStripButton()
    Me.tsbModelBottom = New System.Windows.Forms.ToolStripButton()
    Me.tsbModelLeft = New System.Windows.Forms.ToolStripButton()
    Me.tsbModelRight = New System.Windows.Forms.ToolStripButton()
    Me.tsbModelFront = New System.Windows.Forms.ToolStripButton()
    Me.tsbModelBack = New System.Windows.Forms.ToolStripButton()
    Me.toolStripSeparator2a = New System.Windows.Forms.ToolStripSeparator()
    Me.tsbModelSW = New System.Windows.Forms.ToolStripButton()
    Me.tsbModelSE = New System.Windows.Forms.ToolStripButton()
    Me.tsbModelNE = New System.Windows.Forms.ToolStripButton()
    Me.tsbModelNW = New System.Windows.Forms.ToolStripButton()
    Me.MoveDriveToolStrip = New System.Windows.Forms.ToolStrip()
    Me.tsbMoveX = New System.Windows.Forms.ToolStripButton()
    Me.tsbMoveXMinus = New System.Windows.Forms.ToolStripButton()
    Me.toolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
    Me.tsbMoveY = New System.Windows.Forms.ToolStripButton()
    Me.toolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
    Me.tsbMoveYMinus = New System.Windows.Forms.ToolStripButton()
    Me.toolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
    Me.tsbMoveZ = New System.Windows.Forms.ToolStripButton()
    Me.tsbMoveZMinus = New System.Windows.Forms.ToolStripButton()
    Me.toolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
    Me.tsbDriveX = New System.Windows.Forms.ToolStripButton()
    Me.tsbDriveXMinus = New System.Windows.Forms.ToolStripButton()
    Me.toolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
    Me.tsbDriveY = New System.Windows.Forms.ToolStripButton()
    Me.tsbDriveYMinus = New System.Windows.Forms.ToolStripButton()
    Me.toolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
    Me.tsbDriveZ = New System.Windows.Forms.ToolStripButton()
    Me.tsbDriveZMinus = New System.Windows.Forms.ToolStripButton()
    Me.ToolStripContainer1.ContentPanel.SuspendLayout()
    Me.ToolStripContainer1.SuspendLayout()
    CType(Me.ViewBox, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.ModeltoolStrip.SuspendLayout()
    Me.MoveDriveToolStrip.SuspendLayout()
    Me.SuspendLayout()
    '
    'ToolStripContainer1.ContentPanel
    '
    resources.ApplyResources(Me.ToolStripContainer1.ContentPanel, "ToolStripContainer1.ContentPanel")
    '
    'ViewBox
    '
    Me.ViewBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    '
    'ModeltoolStrip
    '
    resources.ApplyResources(Me.ModeltoolStrip, "ModeltoolStrip")
    Me.ModeltoolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolStripLabel2, Me.tsbModelTop, Me.tsbModelBottom, Me.tsbModelLeft, Me.tsbModelRight, Me.tsbModelFront, Me.tsbModelBack, Me.toolStripSeparator2a, Me.tsbModelSW, Me.tsbModelSE, Me.tsbModelNE, Me.tsbModelNW})
    Me.ModeltoolStrip.Name = "ModeltoolStrip"
    '
    'toolStripLabel2
    '
    Me.toolStripLabel2.Name = "toolStripLabel2"
    resources.ApplyResources(Me.toolStripLabel2, "toolStripLabel2")
    '
    'tsbModelTop
    '
    Me.tsbModelTop.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    resources.ApplyResources(Me.tsbModelTop, "tsbModelTop")
    Me.tsbModelTop.Name = "tsbModelTop"
    '
    'tsbModelBottom
    '
    Me.tsbModelBottom.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    resources.ApplyResources(Me.tsbModelBottom, "tsbModelBottom")
    Me.tsbModelBottom.Name = "tsbModelBottom"
    '
    'tsbModelLeft
    '
    Me.tsbModelLeft.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    resources.ApplyResources(Me.tsbModelLeft, "tsbModelLeft")
    Me.tsbModelLeft.Name = "tsbModelLeft"
    '
    'tsbModelRight
    '
    Me.tsbModelRight.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    resources.ApplyResources(Me.tsbModelRight, "tsbModelRight")
    Me.tsbModelRight.Name = "tsbModelRight"
    '
    'tsbModelFront
    '
    Me.tsbModelFront.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    resources.ApplyResources(Me.tsbModelFront, "tsbModelFront")
    Me.tsbModelFront.Name = "tsbModelFront"
    '
    'tsbModelBack
    '
    Me.tsbModelBack.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    resources.ApplyResources(Me.tsbModelBack, "tsbModelBack")
    Me.tsbModelBack.Name = "tsbModelBack"
    '
    'toolStripSeparator2a
    '
    Me.toolStripSeparator2a.Name = "toolStripSeparator2a"
    resources.ApplyResources(Me.toolStripSeparator2a, "toolStripSeparator2a")
    '
    'tsbModelSW
    '
    Me.tsbModelSW.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    resources.ApplyResources(Me.tsbModelSW, "tsbModelSW")
    Me.tsbModelSW.Name = "tsbModelSW"
    '
    'tsbModelSE
    '
    Me.tsbModelSE.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    resources.ApplyResources(Me.tsbModelSE, "tsbModelSE")
    Me.tsbModelSE.Name = "tsbModelSE"
    '
    'tsbModelNE
    '
    Me.tsbModelNE.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    resources.ApplyResources(Me.tsbModelNE, "tsbModelNE")
    Me.tsbModelNE.Name = "tsbModelNE"
    '
    'tsbModelNW
    '
    Me.tsbModelNW.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    resources.ApplyResources(Me.tsbModelNW, "tsbModelNW")
    Me.tsbModelNW.Name = "tsbModelNW"
    '
    'MoveDriveToolStrip
    '
    resources.ApplyResources(Me.MoveDriveToolStrip, "MoveDriveToolStrip")
    Me.MoveDriveToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbMoveX, Me.tsbMoveXMinus, Me.toolStripSeparator5, Me.tsbMoveY, Me.toolStripSeparator6, Me.tsbMoveYMinus, Me.toolStripSeparator7, Me.tsbMoveZ, Me.tsbMoveZMinus, Me.toolStripSeparator8, Me.tsbDriveX, Me.tsbDriveXMinus, Me.toolStripSeparator9, Me.tsbDriveY, Me.tsbDriveYMinus, Me.toolStripSeparator10, Me.tsbDriveZ, Me.tsbDriveZMinus})
    Me.MoveDriveToolStrip.Name = "MoveDriveToolStrip"
    '
    'tsbMoveX
    '
    Me.tsbMoveX.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    resources.ApplyResources(Me.tsbMoveX, "tsbMoveX")
    Me.tsbMoveX.Name = "tsbMoveX"
    '
    'tsbMoveXMinus
    '
    Me.tsbMoveXMinus.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    resources.ApplyResources(Me.tsbMoveXMinus, "tsbMoveXMinus")
    Me.tsbMoveXMinus.Name = "tsbMoveXMinus"
    '
    'toolStripSeparator5
    '
    Me.toolStripSeparator5.Name = "toolStripSeparator5"
    resources.ApplyResources(Me.toolStripSeparator5, "toolStripSeparator5")
    '
    'tsbMoveY
    '
    Me.tsbMoveY.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    resources.ApplyResources(Me.tsbMoveY, "tsbMoveY")
    Me.tsbMoveY.Name = "tsbMoveY"
    '
    'toolStripSeparator6
    '
    Me.toolStripSeparator6.Name = "toolStripSeparator6"
    resources.ApplyResources(Me.toolStripSeparator6, "toolStripSeparator6")
    '
    'tsbMoveYMinus
    '
    Me.tsbMoveYMinus.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    resources.ApplyResources(Me.tsbMoveYMinus, "tsbMoveYMinus")
    Me.tsbMoveYMinus.Name = "tsbMoveYMinus"
    '
    'toolStripSeparator7
    '
    Me.toolStripSeparator7.Name = "toolStripSeparator7"
    resources.ApplyResources(Me.toolStripSeparator7, "toolStripSeparator7")
    '
    'tsbMoveZ
    '
    Me.tsbMoveZ.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    resources.ApplyResources(Me.tsbMoveZ, "tsbMoveZ")
    Me.tsbMoveZ.Name = "tsbMoveZ"
    '
    'tsbMoveZMinus
    '
    Me.tsbMoveZMinus.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    resources.ApplyResources(Me.tsbMoveZMinus, "tsbMoveZMinus")
    Me.tsbMoveZMinus.Name = "tsbMoveZMinus"
    '
    'toolStripSeparator8
    '
    Me.toolStripSeparator8.Name = "toolStripSeparator8"
    resources.ApplyResources(Me.toolStripSeparator8, "toolStripSeparator8")
    '
    'tsbDriveX
    '
    Me.tsbDriveX.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    resources.ApplyResources(Me.tsbDriveX, "tsbDriveX")
    Me.tsbDriveX.Name = "tsbDriveX"
    '
    'tsbDriveXMinus
    '
    Me.tsbDriveXMinus.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    resources.ApplyResources(Me.tsbDriveXMinus, "tsbDriveXMinus")
    Me.tsbDriveXMinus.Name = "tsbDriveXMinus"
    '
    'toolStripSeparator9
    '
    Me.toolStripSeparator9.Name = "toolStripSeparator9"
    resources.ApplyResources(Me.toolStripSeparator9, "toolStripSeparator9")
    '
    'tsbDriveY
    '
    Me.tsbDriveY.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    resources.ApplyResources(Me.tsbDriveY, "tsbDriveY")
    Me.tsbDriveY.Name = "tsbDriveY"
    '
    'tsbDriveYMinus
    '
    Me.tsbDriveYMinus.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    resources.ApplyResources(Me.tsbDriveYMinus, "tsbDriveYMinus")
    Me.tsbDriveYMinus.Name = "tsbDriveYMinus"
    '
    'toolStripSeparator10
    '
    Me.toolStripSeparator10.Name = "toolStripSeparator10"
    resources.ApplyResources(Me.toolStripSeparator10, "toolStripSeparator10")
    '
    'tsbDriveZ
    '
    Me.tsbDriveZ.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    resources.ApplyResources(Me.tsbDriveZ, "tsbDriveZ")
    Me.tsbDriveZ.Name = "tsbDriveZ"
    '
    'tsbDriveZMinus
    '
    Me.tsbDriveZMinus.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    resources.ApplyResources(Me.tsbDriveZMinus, "tsbDriveZMinus")
    Me.tsbDriveZMinus.Name = "tsbDriveZMinus"
    '
    'frmViewEdit3D
    '
    resources.ApplyResources(Me, "$this")
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.Name = "frmViewEdit3D"
    Me.ToolStripContainer1.ContentPanel.ResumeLayout(False)
    Me.ToolStripContainer1.ResumeLayout(False)
    Me.ToolStripContainer1.PerformLayout()
    CType(Me.ViewBox, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ModeltoolStrip.ResumeLayout(False)
    Me.ModeltoolStrip.PerformLayout()
    Me.MoveDriveToolStrip.ResumeLayout(False)
    Me.MoveDriveToolStrip.PerformLayout()
    Me.ResumeLayout(False)

  End Sub
  Private WithEvents toolStripLabel2 As System.Windows.Forms.ToolStripLabel
  Private WithEvents tsbModelTop As System.Windows.Forms.ToolStripButton
  Private WithEvents tsbModelBottom As System.Windows.Forms.ToolStripButton
  Private WithEvents tsbModelLeft As System.Windows.Forms.ToolStripButton
  Private WithEvents tsbModelRight As System.Windows.Forms.ToolStripButton
  Private WithEvents tsbModelFront As System.Windows.Forms.ToolStripButton
  Private WithEvents tsbModelBack As System.Windows.Forms.ToolStripButton
  Private WithEvents toolStripSeparator2a As System.Windows.Forms.ToolStripSeparator
  Private WithEvents tsbModelSW As System.Windows.Forms.ToolStripButton
  Private WithEvents tsbModelSE As System.Windows.Forms.ToolStripButton
  Private WithEvents tsbModelNE As System.Windows.Forms.ToolStripButton
  Private WithEvents tsbModelNW As System.Windows.Forms.ToolStripButton
  Private WithEvents tsbMoveX As System.Windows.Forms.ToolStripButton
  Private WithEvents tsbMoveXMinus As System.Windows.Forms.ToolStripButton
  Private WithEvents toolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
  Private WithEvents tsbMoveY As System.Windows.Forms.ToolStripButton
  Private WithEvents toolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
  Private WithEvents tsbMoveYMinus As System.Windows.Forms.ToolStripButton
  Private WithEvents toolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
  Private WithEvents tsbMoveZ As System.Windows.Forms.ToolStripButton
  Private WithEvents tsbMoveZMinus As System.Windows.Forms.ToolStripButton
  Private WithEvents toolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
  Private WithEvents tsbDriveX As System.Windows.Forms.ToolStripButton
  Private WithEvents tsbDriveXMinus As System.Windows.Forms.ToolStripButton
  Private WithEvents toolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
  Private WithEvents tsbDriveY As System.Windows.Forms.ToolStripButton
  Private WithEvents tsbDriveYMinus As System.Windows.Forms.ToolStripButton
  Private WithEvents toolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
  Private WithEvents tsbDriveZ As System.Windows.Forms.ToolStripButton
  Private WithEvents tsbDriveZMinus As System.Windows.Forms.ToolStripButton
  Protected WithEvents ModeltoolStrip As System.Windows.Forms.ToolStrip
  Protected WithEvents MoveDriveToolStrip As System.Windows.Forms.ToolStrip
End Class
