<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class F_AuthCode
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(F_AuthCode))
        Me.TXT_AutoCADInfo = New System.Windows.Forms.TextBox()
        Me.L_AutoCADInfo = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TXT_AuthCode = New System.Windows.Forms.TextBox()
        Me.CMD_OK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'TXT_AutoCADInfo
        '
        Me.TXT_AutoCADInfo.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.TXT_AutoCADInfo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_AutoCADInfo.Enabled = False
        Me.TXT_AutoCADInfo.ForeColor = System.Drawing.Color.Navy
        Me.TXT_AutoCADInfo.Location = New System.Drawing.Point(5, 20)
        Me.TXT_AutoCADInfo.Multiline = True
        Me.TXT_AutoCADInfo.Name = "TXT_AutoCADInfo"
        Me.TXT_AutoCADInfo.Size = New System.Drawing.Size(383, 120)
        Me.TXT_AutoCADInfo.TabIndex = 0
        '
        'L_AutoCADInfo
        '
        Me.L_AutoCADInfo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.L_AutoCADInfo.Location = New System.Drawing.Point(5, 4)
        Me.L_AutoCADInfo.Name = "L_AutoCADInfo"
        Me.L_AutoCADInfo.Size = New System.Drawing.Size(383, 20)
        Me.L_AutoCADInfo.TabIndex = 1
        Me.L_AutoCADInfo.Text = "RegInfo:"
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Location = New System.Drawing.Point(5, 148)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(295, 20)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "AuthCode:"
        '
        'TXT_AuthCode
        '
        Me.TXT_AuthCode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_AuthCode.Location = New System.Drawing.Point(5, 163)
        Me.TXT_AuthCode.Name = "TXT_AuthCode"
        Me.TXT_AuthCode.Size = New System.Drawing.Size(295, 20)
        Me.TXT_AuthCode.TabIndex = 3
        '
        'CMD_OK
        '
        Me.CMD_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CMD_OK.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.CMD_OK.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_OK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_OK.Location = New System.Drawing.Point(306, 148)
        Me.CMD_OK.Name = "CMD_OK"
        Me.CMD_OK.Size = New System.Drawing.Size(82, 35)
        Me.CMD_OK.TabIndex = 4
        Me.CMD_OK.Text = "OK"
        Me.CMD_OK.UseVisualStyleBackColor = True
        '
        'F_AuthCode
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(556, 216)
        Me.Controls.Add(Me.TXT_AutoCADInfo)
        Me.Controls.Add(Me.CMD_OK)
        Me.Controls.Add(Me.TXT_AuthCode)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.L_AutoCADInfo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "F_AuthCode"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "TORTERIOAuthCode ELVONIA-internal"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TXT_AutoCADInfo As System.Windows.Forms.TextBox
    Friend WithEvents L_AutoCADInfo As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TXT_AuthCode As System.Windows.Forms.TextBox
    Friend WithEvents CMD_OK As System.Windows.Forms.Button
End Class
