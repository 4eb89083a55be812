<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class F_XRefLayerColor
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PAN_YesNoHelp = New System.Windows.Forms.Panel
        Me.CMD_Help = New System.Windows.Forms.Button
        Me.CMD_Cancel = New System.Windows.Forms.Button
        Me.CMD_OK = New System.Windows.Forms.Button
        Me.PG_LayerColors = New System.Windows.Forms.PropertyGrid
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.RAD_ShowAsColorToColor = New System.Windows.Forms.RadioButton
        Me.RAD_ShowAsLayerToColor = New System.Windows.Forms.RadioButton
        Me.PAN_ColorToColor = New System.Windows.Forms.Panel
        Me.PAN_LayerToColor = New System.Windows.Forms.Panel
        Me.PG_LayerColors2 = New System.Windows.Forms.PropertyGrid
        Me.PAN_YesNoHelp.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.PAN_ColorToColor.SuspendLayout()
        Me.PAN_LayerToColor.SuspendLayout()
        Me.SuspendLayout()
        '
        'PAN_YesNoHelp
        '
        Me.PAN_YesNoHelp.Controls.Add(Me.CMD_Help)
        Me.PAN_YesNoHelp.Controls.Add(Me.CMD_Cancel)
        Me.PAN_YesNoHelp.Controls.Add(Me.CMD_OK)
        Me.PAN_YesNoHelp.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PAN_YesNoHelp.Location = New System.Drawing.Point(0, 449)
        Me.PAN_YesNoHelp.Margin = New System.Windows.Forms.Padding(0)
        Me.PAN_YesNoHelp.Name = "PAN_YesNoHelp"
        Me.PAN_YesNoHelp.Size = New System.Drawing.Size(438, 24)
        Me.PAN_YesNoHelp.TabIndex = 3
        '
        'CMD_Help
        '
        Me.CMD_Help.Enabled = False
        Me.CMD_Help.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_Help.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_Help.Location = New System.Drawing.Point(1, 2)
        Me.CMD_Help.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_Help.Name = "CMD_Help"
        Me.CMD_Help.Size = New System.Drawing.Size(60, 22)
        Me.CMD_Help.TabIndex = 2
        Me.CMD_Help.Text = "Help"
        Me.CMD_Help.UseVisualStyleBackColor = True
        '
        'CMD_Cancel
        '
        Me.CMD_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CMD_Cancel.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_Cancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_Cancel.Location = New System.Drawing.Point(63, 2)
        Me.CMD_Cancel.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_Cancel.Name = "CMD_Cancel"
        Me.CMD_Cancel.Size = New System.Drawing.Size(60, 22)
        Me.CMD_Cancel.TabIndex = 1
        Me.CMD_Cancel.Text = "Cancel"
        Me.CMD_Cancel.UseVisualStyleBackColor = True
        '
        'CMD_OK
        '
        Me.CMD_OK.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CMD_OK.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_OK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_OK.Location = New System.Drawing.Point(125, 2)
        Me.CMD_OK.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_OK.Name = "CMD_OK"
        Me.CMD_OK.Size = New System.Drawing.Size(313, 22)
        Me.CMD_OK.TabIndex = 0
        Me.CMD_OK.Text = "OK"
        Me.CMD_OK.UseVisualStyleBackColor = True
        '
        'PG_LayerColors
        '
        Me.PG_LayerColors.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PG_LayerColors.HelpVisible = False
        Me.PG_LayerColors.Location = New System.Drawing.Point(-1, -1)
        Me.PG_LayerColors.Name = "PG_LayerColors"
        Me.PG_LayerColors.PropertySort = System.Windows.Forms.PropertySort.NoSort
        Me.PG_LayerColors.Size = New System.Drawing.Size(437, 403)
        Me.PG_LayerColors.TabIndex = 4
        Me.PG_LayerColors.ToolbarVisible = False
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.RAD_ShowAsColorToColor)
        Me.Panel1.Controls.Add(Me.RAD_ShowAsLayerToColor)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(438, 40)
        Me.Panel1.TabIndex = 5
        '
        'RAD_ShowAsColorToColor
        '
        Me.RAD_ShowAsColorToColor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RAD_ShowAsColorToColor.Checked = True
        Me.RAD_ShowAsColorToColor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RAD_ShowAsColorToColor.Location = New System.Drawing.Point(3, -1)
        Me.RAD_ShowAsColorToColor.Name = "RAD_ShowAsColorToColor"
        Me.RAD_ShowAsColorToColor.Size = New System.Drawing.Size(430, 20)
        Me.RAD_ShowAsColorToColor.TabIndex = 0
        Me.RAD_ShowAsColorToColor.TabStop = True
        Me.RAD_ShowAsColorToColor.Text = "Show as color : color"
        Me.RAD_ShowAsColorToColor.UseVisualStyleBackColor = True
        '
        'RAD_ShowAsLayerToColor
        '
        Me.RAD_ShowAsLayerToColor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RAD_ShowAsLayerToColor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RAD_ShowAsLayerToColor.Location = New System.Drawing.Point(3, 20)
        Me.RAD_ShowAsLayerToColor.Name = "RAD_ShowAsLayerToColor"
        Me.RAD_ShowAsLayerToColor.Size = New System.Drawing.Size(430, 20)
        Me.RAD_ShowAsLayerToColor.TabIndex = 1
        Me.RAD_ShowAsLayerToColor.Text = "Show as layer : color"
        Me.RAD_ShowAsLayerToColor.UseVisualStyleBackColor = True
        '
        'PAN_ColorToColor
        '
        Me.PAN_ColorToColor.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PAN_ColorToColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PAN_ColorToColor.Controls.Add(Me.PG_LayerColors)
        Me.PAN_ColorToColor.Location = New System.Drawing.Point(1, 43)
        Me.PAN_ColorToColor.Name = "PAN_ColorToColor"
        Me.PAN_ColorToColor.Size = New System.Drawing.Size(437, 403)
        Me.PAN_ColorToColor.TabIndex = 6
        '
        'PAN_LayerToColor
        '
        Me.PAN_LayerToColor.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PAN_LayerToColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PAN_LayerToColor.Controls.Add(Me.PG_LayerColors2)
        Me.PAN_LayerToColor.Location = New System.Drawing.Point(1, 43)
        Me.PAN_LayerToColor.Name = "PAN_LayerToColor"
        Me.PAN_LayerToColor.Size = New System.Drawing.Size(437, 403)
        Me.PAN_LayerToColor.TabIndex = 7
        '
        'PG_LayerColors2
        '
        Me.PG_LayerColors2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PG_LayerColors2.HelpVisible = False
        Me.PG_LayerColors2.Location = New System.Drawing.Point(-1, -1)
        Me.PG_LayerColors2.Name = "PG_LayerColors2"
        Me.PG_LayerColors2.PropertySort = System.Windows.Forms.PropertySort.NoSort
        Me.PG_LayerColors2.Size = New System.Drawing.Size(437, 403)
        Me.PG_LayerColors2.TabIndex = 4
        Me.PG_LayerColors2.ToolbarVisible = False
        '
        'F_XRefLayerColor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(438, 473)
        Me.Controls.Add(Me.PAN_ColorToColor)
        Me.Controls.Add(Me.PAN_LayerToColor)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.PAN_YesNoHelp)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "F_XRefLayerColor"
        Me.Text = "XRefLayerColor"
        Me.PAN_YesNoHelp.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.PAN_ColorToColor.ResumeLayout(False)
        Me.PAN_LayerToColor.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PAN_YesNoHelp As System.Windows.Forms.Panel
    Friend WithEvents CMD_Help As System.Windows.Forms.Button
    Friend WithEvents CMD_Cancel As System.Windows.Forms.Button
    Friend WithEvents CMD_OK As System.Windows.Forms.Button
    Friend WithEvents PG_LayerColors As System.Windows.Forms.PropertyGrid
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents RAD_ShowAsColorToColor As System.Windows.Forms.RadioButton
    Friend WithEvents RAD_ShowAsLayerToColor As System.Windows.Forms.RadioButton
    Friend WithEvents PAN_ColorToColor As System.Windows.Forms.Panel
    Friend WithEvents PAN_LayerToColor As System.Windows.Forms.Panel
    Friend WithEvents PG_LayerColors2 As System.Windows.Forms.PropertyGrid
End Class
