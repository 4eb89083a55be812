<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class F_DbConnectSettings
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
        Me.COMB_ConnectionType = New System.Windows.Forms.ComboBox()
        Me.TXT_ConnectionString = New System.Windows.Forms.TextBox()
        Me.TXT_QueryStr = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PAN_OKCancel = New System.Windows.Forms.Panel()
        Me.CMD_Cancel = New System.Windows.Forms.Button()
        Me.CMD_OK = New System.Windows.Forms.Button()
        Me.PAN_OKCancel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(4, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(110, 17)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Connection type:"
        '
        'COMB_ConnectionType
        '
        Me.COMB_ConnectionType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.COMB_ConnectionType.FormattingEnabled = True
        Me.COMB_ConnectionType.Items.AddRange(New Object() {"R1_MDB", "R1_SQLITE", "R2_SQLITE", "R2_ORACLE"})
        Me.COMB_ConnectionType.Location = New System.Drawing.Point(116, 7)
        Me.COMB_ConnectionType.Name = "COMB_ConnectionType"
        Me.COMB_ConnectionType.Size = New System.Drawing.Size(160, 21)
        Me.COMB_ConnectionType.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(4, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(110, 17)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Connection string:"
        '
        'TXT_ConnectionString
        '
        Me.TXT_ConnectionString.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXT_ConnectionString.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_ConnectionString.Location = New System.Drawing.Point(116, 34)
        Me.TXT_ConnectionString.Name = "TXT_ConnectionString"
        Me.TXT_ConnectionString.Size = New System.Drawing.Size(396, 20)
        Me.TXT_ConnectionString.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(4, 62)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(110, 17)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Query:"
        '
        'TXT_QueryStr
        '
        Me.TXT_QueryStr.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXT_QueryStr.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_QueryStr.Location = New System.Drawing.Point(116, 60)
        Me.TXT_QueryStr.Multiline = True
        Me.TXT_QueryStr.Name = "TXT_QueryStr"
        Me.TXT_QueryStr.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TXT_QueryStr.Size = New System.Drawing.Size(396, 130)
        Me.TXT_QueryStr.TabIndex = 2
        '
        'PAN_OKCancel
        '
        Me.PAN_OKCancel.Controls.Add(Me.CMD_Cancel)
        Me.PAN_OKCancel.Controls.Add(Me.CMD_OK)
        Me.PAN_OKCancel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PAN_OKCancel.Location = New System.Drawing.Point(0, 196)
        Me.PAN_OKCancel.Margin = New System.Windows.Forms.Padding(0)
        Me.PAN_OKCancel.Name = "PAN_OKCancel"
        Me.PAN_OKCancel.Size = New System.Drawing.Size(516, 24)
        Me.PAN_OKCancel.TabIndex = 3
        '
        'CMD_Cancel
        '
        Me.CMD_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CMD_Cancel.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_Cancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_Cancel.Location = New System.Drawing.Point(1, 2)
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
        Me.CMD_OK.Location = New System.Drawing.Point(63, 2)
        Me.CMD_OK.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_OK.Name = "CMD_OK"
        Me.CMD_OK.Size = New System.Drawing.Size(453, 22)
        Me.CMD_OK.TabIndex = 0
        Me.CMD_OK.Text = "OK"
        Me.CMD_OK.UseVisualStyleBackColor = True
        '
        'F_DbConnectSettings
        '
        Me.AcceptButton = Me.CMD_OK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CMD_Cancel
        Me.ClientSize = New System.Drawing.Size(516, 220)
        Me.Controls.Add(Me.TXT_QueryStr)
        Me.Controls.Add(Me.TXT_ConnectionString)
        Me.Controls.Add(Me.COMB_ConnectionType)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PAN_OKCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "F_DbConnectSettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Tag database connection (DMS export)"
        Me.TopMost = True
        Me.PAN_OKCancel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents COMB_ConnectionType As System.Windows.Forms.ComboBox
    Friend WithEvents TXT_ConnectionString As System.Windows.Forms.TextBox
    Friend WithEvents TXT_QueryStr As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PAN_OKCancel As System.Windows.Forms.Panel
    Friend WithEvents CMD_Cancel As System.Windows.Forms.Button
    Friend WithEvents CMD_OK As System.Windows.Forms.Button
End Class
