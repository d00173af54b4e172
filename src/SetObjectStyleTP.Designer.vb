<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetObjectStyleTP
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The shared VariableChanged event would otherwise keep a disposed panel alive and run
            ' its varChange.
            If disposing Then RemoveHandler VariableChanged, AddressOf varChange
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cbxObjectTypeSelector = New System.Windows.Forms.ComboBox
        Me.btnCancel = New System.Windows.Forms.Button
        Me.gbStyles = New System.Windows.Forms.GroupBox
        Me.chbxSelectMultiple = New System.Windows.Forms.CheckBox
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cbxObjectTypeSelector)
        Me.GroupBox1.Controls.Add(Me.btnCancel)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 24)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 43)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Select Object Type"
        '
        'cbxObjectTypeSelector
        '
        Me.cbxObjectTypeSelector.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxObjectTypeSelector.FormattingEnabled = True
        Me.cbxObjectTypeSelector.Location = New System.Drawing.Point(6, 15)
        Me.cbxObjectTypeSelector.Name = "cbxObjectTypeSelector"
        Me.cbxObjectTypeSelector.Size = New System.Drawing.Size(188, 21)
        Me.cbxObjectTypeSelector.TabIndex = 0
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(83, 19)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(30, 10)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Button1"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'gbStyles
        '
        Me.gbStyles.Location = New System.Drawing.Point(3, 73)
        Me.gbStyles.Margin = New System.Windows.Forms.Padding(0)
        Me.gbStyles.Name = "gbStyles"
        Me.gbStyles.Padding = New System.Windows.Forms.Padding(0)
        Me.gbStyles.Size = New System.Drawing.Size(200, 51)
        Me.gbStyles.TabIndex = 3
        Me.gbStyles.TabStop = False
        Me.gbStyles.Text = "Select Style to Apply"
        '
        'chbxSelectMultiple
        '
        Me.chbxSelectMultiple.AutoSize = True
        Me.chbxSelectMultiple.Location = New System.Drawing.Point(9, 3)
        Me.chbxSelectMultiple.Name = "chbxSelectMultiple"
        Me.chbxSelectMultiple.Size = New System.Drawing.Size(180, 17)
        Me.chbxSelectMultiple.TabIndex = 4
        Me.chbxSelectMultiple.Text = "Allow for Select Multiple from List"
        Me.chbxSelectMultiple.UseVisualStyleBackColor = True
        '
        'SetObjectStyleTP
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.Controls.Add(Me.chbxSelectMultiple)
        Me.Controls.Add(Me.gbStyles)
        Me.Controls.Add(Me.GroupBox1)
        Me.MaximumSize = New System.Drawing.Size(220, 2000)
        Me.MinimumSize = New System.Drawing.Size(208, 0)
        Me.Name = "SetObjectStyleTP"
        Me.Size = New System.Drawing.Size(208, 131)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents cbxObjectTypeSelector As System.Windows.Forms.ComboBox
    Friend WithEvents gbStyles As System.Windows.Forms.GroupBox
    Friend WithEvents chbxSelectMultiple As System.Windows.Forms.CheckBox
End Class
