<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class F_PlantCodeOverwrite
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
        Me.components = New System.ComponentModel.Container()
        Me.TXT_PlantCode = New System.Windows.Forms.TextBox()
        Me.PAN_YesNoHelp = New System.Windows.Forms.Panel()
        Me.CMD_Help = New System.Windows.Forms.Button()
        Me.CMD_Cancel = New System.Windows.Forms.Button()
        Me.CMD_OK = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TXT_PlantMember = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CHK_PlantCode_Overwrite = New System.Windows.Forms.CheckBox()
        Me.CHK_PlantMember_Overwrite = New System.Windows.Forms.CheckBox()
        Me.TT_Main = New System.Windows.Forms.ToolTip(Me.components)
        Me.PAN_YesNoHelp.SuspendLayout()
        Me.SuspendLayout()
        '
        'TXT_PlantCode
        '
        Me.TXT_PlantCode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXT_PlantCode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_PlantCode.Location = New System.Drawing.Point(73, 16)
        Me.TXT_PlantCode.Margin = New System.Windows.Forms.Padding(1)
        Me.TXT_PlantCode.Name = "TXT_PlantCode"
        Me.TXT_PlantCode.Size = New System.Drawing.Size(233, 20)
        Me.TXT_PlantCode.TabIndex = 54
        Me.TXT_PlantCode.Tag = "New value for attribute PLANTCODE"
        '
        'PAN_YesNoHelp
        '
        Me.PAN_YesNoHelp.Controls.Add(Me.CMD_Help)
        Me.PAN_YesNoHelp.Controls.Add(Me.CMD_Cancel)
        Me.PAN_YesNoHelp.Controls.Add(Me.CMD_OK)
        Me.PAN_YesNoHelp.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PAN_YesNoHelp.Location = New System.Drawing.Point(0, 60)
        Me.PAN_YesNoHelp.Margin = New System.Windows.Forms.Padding(0)
        Me.PAN_YesNoHelp.Name = "PAN_YesNoHelp"
        Me.PAN_YesNoHelp.Size = New System.Drawing.Size(348, 24)
        Me.PAN_YesNoHelp.TabIndex = 55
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
        Me.CMD_OK.Size = New System.Drawing.Size(223, 22)
        Me.CMD_OK.TabIndex = 0
        Me.CMD_OK.Text = "OK"
        Me.CMD_OK.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label8.Location = New System.Drawing.Point(-2, 18)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(98, 17)
        Me.Label8.TabIndex = 56
        Me.Label8.Text = "PlantCode:"
        '
        'TXT_PlantMember
        '
        Me.TXT_PlantMember.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXT_PlantMember.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_PlantMember.Location = New System.Drawing.Point(73, 38)
        Me.TXT_PlantMember.Margin = New System.Windows.Forms.Padding(1)
        Me.TXT_PlantMember.Name = "TXT_PlantMember"
        Me.TXT_PlantMember.Size = New System.Drawing.Size(233, 20)
        Me.TXT_PlantMember.TabIndex = 57
        Me.TXT_PlantMember.Tag = "New value for attribute PLANTMEMBER"
        '
        'Label1
        '
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(-2, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(98, 17)
        Me.Label1.TabIndex = 58
        Me.Label1.Text = "PlantMember:"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(292, 1)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 16)
        Me.Label2.TabIndex = 59
        Me.Label2.Text = "Overwrite"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'CHK_PlantCode_Overwrite
        '
        Me.CHK_PlantCode_Overwrite.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CHK_PlantCode_Overwrite.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CHK_PlantCode_Overwrite.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CHK_PlantCode_Overwrite.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CHK_PlantCode_Overwrite.Location = New System.Drawing.Point(320, 18)
        Me.CHK_PlantCode_Overwrite.Name = "CHK_PlantCode_Overwrite"
        Me.CHK_PlantCode_Overwrite.Size = New System.Drawing.Size(23, 15)
        Me.CHK_PlantCode_Overwrite.TabIndex = 60
        Me.CHK_PlantCode_Overwrite.Tag = "Overwrite values also, if the attribute is already filled"
        Me.CHK_PlantCode_Overwrite.UseVisualStyleBackColor = True
        '
        'CHK_PlantMember_Overwrite
        '
        Me.CHK_PlantMember_Overwrite.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CHK_PlantMember_Overwrite.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CHK_PlantMember_Overwrite.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CHK_PlantMember_Overwrite.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CHK_PlantMember_Overwrite.Location = New System.Drawing.Point(320, 40)
        Me.CHK_PlantMember_Overwrite.Name = "CHK_PlantMember_Overwrite"
        Me.CHK_PlantMember_Overwrite.Size = New System.Drawing.Size(23, 15)
        Me.CHK_PlantMember_Overwrite.TabIndex = 61
        Me.CHK_PlantMember_Overwrite.Tag = "Overwrite values also, if the attribute is already filled"
        Me.CHK_PlantMember_Overwrite.UseVisualStyleBackColor = True
        '
        'F_PlantCodeOverwrite
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(348, 84)
        Me.Controls.Add(Me.TXT_PlantMember)
        Me.Controls.Add(Me.TXT_PlantCode)
        Me.Controls.Add(Me.CHK_PlantMember_Overwrite)
        Me.Controls.Add(Me.CHK_PlantCode_Overwrite)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.PAN_YesNoHelp)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "F_PlantCodeOverwrite"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Transfer ANLCODE to Symbols"
        Me.TopMost = True
        Me.PAN_YesNoHelp.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TXT_PlantCode As System.Windows.Forms.TextBox
    Friend WithEvents PAN_YesNoHelp As System.Windows.Forms.Panel
    Friend WithEvents CMD_Help As System.Windows.Forms.Button
    Friend WithEvents CMD_Cancel As System.Windows.Forms.Button
    Friend WithEvents CMD_OK As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TXT_PlantMember As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents CHK_PlantCode_Overwrite As CheckBox
    Friend WithEvents CHK_PlantMember_Overwrite As CheckBox
    Friend WithEvents TT_Main As ToolTip
End Class
