<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class F_ELVONIAXrefOverview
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(F_ELVONIAXrefOverview))
        Me.PAN_YesNoHelp = New System.Windows.Forms.Panel()
        Me.CMD_Help = New System.Windows.Forms.Button()
        Me.CMD_Cancel = New System.Windows.Forms.Button()
        Me.CMD_OK = New System.Windows.Forms.Button()
        Me.DGV_XRefs = New System.Windows.Forms.DataGridView()
        Me.DwgName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.XRef = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DwgNumber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TXT_XRefAnalyseDesc = New System.Windows.Forms.TextBox()
        Me.PAN_YesNoHelp.SuspendLayout()
        CType(Me.DGV_XRefs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PAN_YesNoHelp
        '
        Me.PAN_YesNoHelp.Controls.Add(Me.CMD_Help)
        Me.PAN_YesNoHelp.Controls.Add(Me.CMD_Cancel)
        Me.PAN_YesNoHelp.Controls.Add(Me.CMD_OK)
        Me.PAN_YesNoHelp.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PAN_YesNoHelp.Location = New System.Drawing.Point(0, 304)
        Me.PAN_YesNoHelp.Margin = New System.Windows.Forms.Padding(0)
        Me.PAN_YesNoHelp.Name = "PAN_YesNoHelp"
        Me.PAN_YesNoHelp.Size = New System.Drawing.Size(524, 24)
        Me.PAN_YesNoHelp.TabIndex = 2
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
        Me.CMD_OK.Size = New System.Drawing.Size(399, 22)
        Me.CMD_OK.TabIndex = 0
        Me.CMD_OK.Text = "OK"
        Me.CMD_OK.UseVisualStyleBackColor = True
        '
        'DGV_XRefs
        '
        Me.DGV_XRefs.AllowUserToAddRows = False
        Me.DGV_XRefs.AllowUserToDeleteRows = False
        Me.DGV_XRefs.AllowUserToResizeRows = False
        Me.DGV_XRefs.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DGV_XRefs.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DGV_XRefs.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DGV_XRefs.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_XRefs.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DwgName, Me.XRef, Me.DwgNumber})
        Me.DGV_XRefs.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.DGV_XRefs.Location = New System.Drawing.Point(0, 57)
        Me.DGV_XRefs.Name = "DGV_XRefs"
        Me.DGV_XRefs.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DGV_XRefs.RowHeadersVisible = False
        Me.DGV_XRefs.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.DGV_XRefs.ShowCellToolTips = False
        Me.DGV_XRefs.Size = New System.Drawing.Size(524, 245)
        Me.DGV_XRefs.TabIndex = 3
        '
        'DwgName
        '
        Me.DwgName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DwgName.FillWeight = 127.1574!
        Me.DwgName.HeaderText = "Dwg"
        Me.DwgName.Name = "DwgName"
        '
        'XRef
        '
        Me.XRef.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.XRef.FillWeight = 127.1574!
        Me.XRef.HeaderText = "XRef"
        Me.XRef.Name = "XRef"
        '
        'DwgNumber
        '
        Me.DwgNumber.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DwgNumber.FillWeight = 45.68528!
        Me.DwgNumber.HeaderText = "Zeichng-Nr."
        Me.DwgNumber.Name = "DwgNumber"
        '
        'TXT_XRefAnalyseDesc
        '
        Me.TXT_XRefAnalyseDesc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXT_XRefAnalyseDesc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_XRefAnalyseDesc.Location = New System.Drawing.Point(0, 1)
        Me.TXT_XRefAnalyseDesc.Multiline = True
        Me.TXT_XRefAnalyseDesc.Name = "TXT_XRefAnalyseDesc"
        Me.TXT_XRefAnalyseDesc.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TXT_XRefAnalyseDesc.Size = New System.Drawing.Size(524, 54)
        Me.TXT_XRefAnalyseDesc.TabIndex = 4
        Me.TXT_XRefAnalyseDesc.Text = resources.GetString("TXT_XRefAnalyseDesc.Text")
        '
        'F_ELVONIAXrefOverview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(524, 328)
        Me.Controls.Add(Me.DGV_XRefs)
        Me.Controls.Add(Me.TXT_XRefAnalyseDesc)
        Me.Controls.Add(Me.PAN_YesNoHelp)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "F_ELVONIAXrefOverview"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Xref-Overview"
        Me.PAN_YesNoHelp.ResumeLayout(False)
        CType(Me.DGV_XRefs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PAN_YesNoHelp As System.Windows.Forms.Panel
    Friend WithEvents CMD_Help As System.Windows.Forms.Button
    Friend WithEvents CMD_Cancel As System.Windows.Forms.Button
    Friend WithEvents CMD_OK As System.Windows.Forms.Button
    Friend WithEvents DGV_XRefs As System.Windows.Forms.DataGridView
    Friend WithEvents DwgName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents XRef As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DwgNumber As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TXT_XRefAnalyseDesc As System.Windows.Forms.TextBox
End Class
