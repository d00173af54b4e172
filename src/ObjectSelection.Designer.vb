<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ObjectSelection
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ObjectSelection))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.clbObjects = New System.Windows.Forms.CheckedListBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Toolbar = New System.Windows.Forms.ToolStrip()
        Me.btnSrt = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnSelAll = New System.Windows.Forms.ToolStripButton()
        Me.btnSelNon = New System.Windows.Forms.ToolStripButton()
        Me.btnInv = New System.Windows.Forms.ToolStripButton()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Toolbar.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(277, 274)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'clbObjects
        '
        Me.clbObjects.CheckOnClick = True
        Me.clbObjects.FormattingEnabled = True
        Me.clbObjects.Location = New System.Drawing.Point(6, 49)
        Me.clbObjects.Name = "clbObjects"
        Me.clbObjects.Size = New System.Drawing.Size(399, 199)
        Me.clbObjects.TabIndex = 1
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Toolbar)
        Me.GroupBox1.Controls.Add(Me.clbObjects)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(411, 256)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "List of Surfaces"
        '
        'Toolbar
        '
        Me.Toolbar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.Toolbar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnSrt, Me.ToolStripSeparator2, Me.btnSelAll, Me.btnSelNon, Me.btnInv})
        Me.Toolbar.Location = New System.Drawing.Point(3, 16)
        Me.Toolbar.Name = "Toolbar"
        Me.Toolbar.Padding = New System.Windows.Forms.Padding(0)
        Me.Toolbar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.Toolbar.Size = New System.Drawing.Size(405, 25)
        Me.Toolbar.TabIndex = 39
        '
        'btnSrt
        '
        Me.btnSrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSrt.Image = CType(resources.GetObject("btnSrt.Image"), System.Drawing.Image)
        Me.btnSrt.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnSrt.ImageTransparentColor = System.Drawing.Color.White
        Me.btnSrt.Name = "btnSrt"
        Me.btnSrt.Size = New System.Drawing.Size(23, 22)
        Me.btnSrt.Text = "Sort Ascending"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'btnSelAll
        '
        Me.btnSelAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSelAll.Image = CType(resources.GetObject("btnSelAll.Image"), System.Drawing.Image)
        Me.btnSelAll.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnSelAll.ImageTransparentColor = System.Drawing.Color.White
        Me.btnSelAll.Name = "btnSelAll"
        Me.btnSelAll.Size = New System.Drawing.Size(23, 22)
        Me.btnSelAll.Text = "Check All"
        '
        'btnSelNon
        '
        Me.btnSelNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSelNon.Image = CType(resources.GetObject("btnSelNon.Image"), System.Drawing.Image)
        Me.btnSelNon.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnSelNon.ImageTransparentColor = System.Drawing.Color.White
        Me.btnSelNon.Name = "btnSelNon"
        Me.btnSelNon.Size = New System.Drawing.Size(23, 22)
        Me.btnSelNon.Text = "Clear All"
        '
        'btnInv
        '
        Me.btnInv.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnInv.Image = CType(resources.GetObject("btnInv.Image"), System.Drawing.Image)
        Me.btnInv.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnInv.ImageTransparentColor = System.Drawing.Color.White
        Me.btnInv.Name = "btnInv"
        Me.btnInv.Size = New System.Drawing.Size(23, 22)
        Me.btnInv.Text = "Invert All Toggles"
        '
        'ObjectSelection
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(435, 315)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ObjectSelection"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Please Select a Surface:"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Toolbar.ResumeLayout(False)
        Me.Toolbar.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents clbObjects As System.Windows.Forms.CheckedListBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Toolbar As System.Windows.Forms.ToolStrip
    Friend WithEvents btnSrt As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnSelAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnSelNon As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnInv As System.Windows.Forms.ToolStripButton

End Class
