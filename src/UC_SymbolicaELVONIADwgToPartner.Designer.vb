<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UC_SymbolicaELVONIADwgToPartner
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UC_SymbolicaELVONIADwgToPartner))
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ToolTipMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.CMD_Prepare_DirSelect = New System.Windows.Forms.Button()
        Me.TXT_Prepare_Directory = New System.Windows.Forms.TextBox()
        Me.TXT_Prepare_DestDir = New System.Windows.Forms.TextBox()
        Me.CMD_Prepare_DestDirSelect = New System.Windows.Forms.Button()
        Me.TXT_PrepareProjNr = New System.Windows.Forms.TextBox()
        Me.CMD_PrepareStart = New System.Windows.Forms.Button()
        Me.CMD_UncheckAll = New System.Windows.Forms.Button()
        Me.CMD_CheckAll = New System.Windows.Forms.Button()
        Me.CMD_DrawingCompareStart = New System.Windows.Forms.Button()
        Me.CMD_OpenOrigDrawing = New System.Windows.Forms.Button()
        Me.ToolTipSubInfo = New System.Windows.Forms.ToolTip(Me.components)
        Me.PAN_DwgToPartner = New System.Windows.Forms.Panel()
        Me.L_PrepareProjNr = New System.Windows.Forms.Label()
        Me.L_PrepareDestDir = New System.Windows.Forms.Label()
        Me.CHKLstBox_DwgsToPrepare = New System.Windows.Forms.CheckedListBox()
        Me.L_PrepareDirectory = New System.Windows.Forms.Label()
        Me.L_DwgToPartner_Header = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PAN_DwgToELVONIA = New System.Windows.Forms.Panel()
        Me.PG_ResultProps = New System.Windows.Forms.PropertyGrid()
        Me.L_DwgFromPartner_Header = New System.Windows.Forms.Label()
        Me.PAN_DwgToPartner.SuspendLayout()
        Me.PAN_DwgToELVONIA.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(409, 5)
        Me.Panel2.TabIndex = 21
        '
        'ToolTipMain
        '
        Me.ToolTipMain.AutomaticDelay = 200
        Me.ToolTipMain.ToolTipTitle = "Function"
        '
        'CMD_Prepare_DirSelect
        '
        Me.CMD_Prepare_DirSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_Prepare_DirSelect.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_Prepare_DirSelect.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_Prepare_DirSelect.Image = CType(resources.GetObject("CMD_Prepare_DirSelect.Image"), System.Drawing.Image)
        Me.CMD_Prepare_DirSelect.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_Prepare_DirSelect.Location = New System.Drawing.Point(378, 20)
        Me.CMD_Prepare_DirSelect.Name = "CMD_Prepare_DirSelect"
        Me.CMD_Prepare_DirSelect.Size = New System.Drawing.Size(28, 20)
        Me.CMD_Prepare_DirSelect.TabIndex = 32
        Me.ToolTipMain.SetToolTip(Me.CMD_Prepare_DirSelect, "Select Directory")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_Prepare_DirSelect, "Select Directory")
        Me.CMD_Prepare_DirSelect.UseVisualStyleBackColor = True
        '
        'TXT_Prepare_Directory
        '
        Me.TXT_Prepare_Directory.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXT_Prepare_Directory.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_Prepare_Directory.Location = New System.Drawing.Point(67, 20)
        Me.TXT_Prepare_Directory.Margin = New System.Windows.Forms.Padding(1)
        Me.TXT_Prepare_Directory.Name = "TXT_Prepare_Directory"
        Me.TXT_Prepare_Directory.Size = New System.Drawing.Size(309, 20)
        Me.TXT_Prepare_Directory.TabIndex = 33
        Me.TXT_Prepare_Directory.Text = "C:\"
        Me.ToolTipMain.SetToolTip(Me.TXT_Prepare_Directory, "Directory of files to prepare")
        Me.ToolTipSubInfo.SetToolTip(Me.TXT_Prepare_Directory, "Directory, where the drawing-files have to be prepared")
        '
        'TXT_Prepare_DestDir
        '
        Me.TXT_Prepare_DestDir.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXT_Prepare_DestDir.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_Prepare_DestDir.Location = New System.Drawing.Point(67, 263)
        Me.TXT_Prepare_DestDir.Margin = New System.Windows.Forms.Padding(1)
        Me.TXT_Prepare_DestDir.Name = "TXT_Prepare_DestDir"
        Me.TXT_Prepare_DestDir.Size = New System.Drawing.Size(309, 20)
        Me.TXT_Prepare_DestDir.TabIndex = 40
        Me.TXT_Prepare_DestDir.Text = "C:\"
        Me.ToolTipMain.SetToolTip(Me.TXT_Prepare_DestDir, "Directory of files to prepare")
        Me.ToolTipSubInfo.SetToolTip(Me.TXT_Prepare_DestDir, "Directory, where the drawing-files have to be prepared")
        '
        'CMD_Prepare_DestDirSelect
        '
        Me.CMD_Prepare_DestDirSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_Prepare_DestDirSelect.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_Prepare_DestDirSelect.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_Prepare_DestDirSelect.Image = CType(resources.GetObject("CMD_Prepare_DestDirSelect.Image"), System.Drawing.Image)
        Me.CMD_Prepare_DestDirSelect.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_Prepare_DestDirSelect.Location = New System.Drawing.Point(378, 263)
        Me.CMD_Prepare_DestDirSelect.Name = "CMD_Prepare_DestDirSelect"
        Me.CMD_Prepare_DestDirSelect.Size = New System.Drawing.Size(28, 20)
        Me.CMD_Prepare_DestDirSelect.TabIndex = 39
        Me.ToolTipMain.SetToolTip(Me.CMD_Prepare_DestDirSelect, "Select Directory")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_Prepare_DestDirSelect, "Select Directory")
        Me.CMD_Prepare_DestDirSelect.UseVisualStyleBackColor = True
        '
        'TXT_PrepareProjNr
        '
        Me.TXT_PrepareProjNr.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXT_PrepareProjNr.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_PrepareProjNr.Location = New System.Drawing.Point(67, 241)
        Me.TXT_PrepareProjNr.Margin = New System.Windows.Forms.Padding(1)
        Me.TXT_PrepareProjNr.Name = "TXT_PrepareProjNr"
        Me.TXT_PrepareProjNr.Size = New System.Drawing.Size(309, 20)
        Me.TXT_PrepareProjNr.TabIndex = 42
        Me.ToolTipMain.SetToolTip(Me.TXT_PrepareProjNr, "new project-number")
        Me.ToolTipSubInfo.SetToolTip(Me.TXT_PrepareProjNr, "new project-number")
        '
        'CMD_PrepareStart
        '
        Me.CMD_PrepareStart.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_PrepareStart.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_PrepareStart.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_PrepareStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CMD_PrepareStart.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_PrepareStart.Location = New System.Drawing.Point(67, 285)
        Me.CMD_PrepareStart.Name = "CMD_PrepareStart"
        Me.CMD_PrepareStart.Size = New System.Drawing.Size(339, 21)
        Me.CMD_PrepareStart.TabIndex = 37
        Me.CMD_PrepareStart.Text = "S T A R T"
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_PrepareStart, "Start DWG-prepare")
        Me.ToolTipMain.SetToolTip(Me.CMD_PrepareStart, "Start DWG-prepare")
        Me.CMD_PrepareStart.UseVisualStyleBackColor = True
        '
        'CMD_UncheckAll
        '
        Me.CMD_UncheckAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_UncheckAll.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CMD_UncheckAll.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.CMD_UncheckAll.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_UncheckAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_UncheckAll.Image = CType(resources.GetObject("CMD_UncheckAll.Image"), System.Drawing.Image)
        Me.CMD_UncheckAll.Location = New System.Drawing.Point(378, 64)
        Me.CMD_UncheckAll.Name = "CMD_UncheckAll"
        Me.CMD_UncheckAll.Size = New System.Drawing.Size(28, 20)
        Me.CMD_UncheckAll.TabIndex = 36
        Me.ToolTipMain.SetToolTip(Me.CMD_UncheckAll, "Uncheck all files to prepare")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_UncheckAll, "Uncheck all files to prepare")
        '
        'CMD_CheckAll
        '
        Me.CMD_CheckAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_CheckAll.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CMD_CheckAll.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.CMD_CheckAll.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_CheckAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_CheckAll.Image = CType(resources.GetObject("CMD_CheckAll.Image"), System.Drawing.Image)
        Me.CMD_CheckAll.Location = New System.Drawing.Point(378, 42)
        Me.CMD_CheckAll.Name = "CMD_CheckAll"
        Me.CMD_CheckAll.Size = New System.Drawing.Size(28, 20)
        Me.CMD_CheckAll.TabIndex = 35
        Me.ToolTipMain.SetToolTip(Me.CMD_CheckAll, "Check all files to prepare")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_CheckAll, "Check all files to prepare")
        '
        'CMD_DrawingCompareStart
        '
        Me.CMD_DrawingCompareStart.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_DrawingCompareStart.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_DrawingCompareStart.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_DrawingCompareStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CMD_DrawingCompareStart.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_DrawingCompareStart.Location = New System.Drawing.Point(67, 88)
        Me.CMD_DrawingCompareStart.Name = "CMD_DrawingCompareStart"
        Me.CMD_DrawingCompareStart.Size = New System.Drawing.Size(339, 21)
        Me.CMD_DrawingCompareStart.TabIndex = 38
        Me.CMD_DrawingCompareStart.Text = "S T A R T"
        Me.ToolTipMain.SetToolTip(Me.CMD_DrawingCompareStart, "Compares the actual drawing with the original one")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_DrawingCompareStart, "Compares the actual drawing with the original one")
        Me.CMD_DrawingCompareStart.UseVisualStyleBackColor = True
        '
        'CMD_OpenOrigDrawing
        '
        Me.CMD_OpenOrigDrawing.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CMD_OpenOrigDrawing.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_OpenOrigDrawing.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_OpenOrigDrawing.Image = CType(resources.GetObject("CMD_OpenOrigDrawing.Image"), System.Drawing.Image)
        Me.CMD_OpenOrigDrawing.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_OpenOrigDrawing.Location = New System.Drawing.Point(1, 88)
        Me.CMD_OpenOrigDrawing.Name = "CMD_OpenOrigDrawing"
        Me.CMD_OpenOrigDrawing.Size = New System.Drawing.Size(28, 21)
        Me.CMD_OpenOrigDrawing.TabIndex = 39
        Me.ToolTipMain.SetToolTip(Me.CMD_OpenOrigDrawing, "open original drawing")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_OpenOrigDrawing, "opens the drawing, that is identifyable as original file from the " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "current drawing")
        Me.CMD_OpenOrigDrawing.UseVisualStyleBackColor = True
        '
        'ToolTipSubInfo
        '
        Me.ToolTipSubInfo.AutoPopDelay = 20000
        Me.ToolTipSubInfo.InitialDelay = 2000
        Me.ToolTipSubInfo.ReshowDelay = 2000
        Me.ToolTipSubInfo.ToolTipTitle = "Description"
        '
        'PAN_DwgToPartner
        '
        Me.PAN_DwgToPartner.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PAN_DwgToPartner.Controls.Add(Me.TXT_PrepareProjNr)
        Me.PAN_DwgToPartner.Controls.Add(Me.L_PrepareProjNr)
        Me.PAN_DwgToPartner.Controls.Add(Me.TXT_Prepare_DestDir)
        Me.PAN_DwgToPartner.Controls.Add(Me.CMD_Prepare_DestDirSelect)
        Me.PAN_DwgToPartner.Controls.Add(Me.L_PrepareDestDir)
        Me.PAN_DwgToPartner.Controls.Add(Me.CMD_PrepareStart)
        Me.PAN_DwgToPartner.Controls.Add(Me.CMD_UncheckAll)
        Me.PAN_DwgToPartner.Controls.Add(Me.CMD_CheckAll)
        Me.PAN_DwgToPartner.Controls.Add(Me.CHKLstBox_DwgsToPrepare)
        Me.PAN_DwgToPartner.Controls.Add(Me.TXT_Prepare_Directory)
        Me.PAN_DwgToPartner.Controls.Add(Me.CMD_Prepare_DirSelect)
        Me.PAN_DwgToPartner.Controls.Add(Me.L_PrepareDirectory)
        Me.PAN_DwgToPartner.Controls.Add(Me.L_DwgToPartner_Header)
        Me.PAN_DwgToPartner.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PAN_DwgToPartner.Location = New System.Drawing.Point(0, 5)
        Me.PAN_DwgToPartner.MinimumSize = New System.Drawing.Size(2, 150)
        Me.PAN_DwgToPartner.Name = "PAN_DwgToPartner"
        Me.PAN_DwgToPartner.Size = New System.Drawing.Size(409, 310)
        Me.PAN_DwgToPartner.TabIndex = 22
        '
        'L_PrepareProjNr
        '
        Me.L_PrepareProjNr.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.L_PrepareProjNr.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.L_PrepareProjNr.Location = New System.Drawing.Point(0, 243)
        Me.L_PrepareProjNr.Name = "L_PrepareProjNr"
        Me.L_PrepareProjNr.Size = New System.Drawing.Size(98, 17)
        Me.L_PrepareProjNr.TabIndex = 41
        Me.L_PrepareProjNr.Text = "Project-Nr.:"
        '
        'L_PrepareDestDir
        '
        Me.L_PrepareDestDir.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.L_PrepareDestDir.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.L_PrepareDestDir.Location = New System.Drawing.Point(0, 265)
        Me.L_PrepareDestDir.Name = "L_PrepareDestDir"
        Me.L_PrepareDestDir.Size = New System.Drawing.Size(98, 17)
        Me.L_PrepareDestDir.TabIndex = 38
        Me.L_PrepareDestDir.Text = "Destination:"
        '
        'CHKLstBox_DwgsToPrepare
        '
        Me.CHKLstBox_DwgsToPrepare.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CHKLstBox_DwgsToPrepare.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CHKLstBox_DwgsToPrepare.FormattingEnabled = True
        Me.CHKLstBox_DwgsToPrepare.HorizontalScrollbar = True
        Me.CHKLstBox_DwgsToPrepare.IntegralHeight = False
        Me.CHKLstBox_DwgsToPrepare.Location = New System.Drawing.Point(67, 42)
        Me.CHKLstBox_DwgsToPrepare.Name = "CHKLstBox_DwgsToPrepare"
        Me.CHKLstBox_DwgsToPrepare.Size = New System.Drawing.Size(309, 193)
        Me.CHKLstBox_DwgsToPrepare.TabIndex = 34
        '
        'L_PrepareDirectory
        '
        Me.L_PrepareDirectory.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.L_PrepareDirectory.Location = New System.Drawing.Point(0, 22)
        Me.L_PrepareDirectory.Name = "L_PrepareDirectory"
        Me.L_PrepareDirectory.Size = New System.Drawing.Size(98, 17)
        Me.L_PrepareDirectory.TabIndex = 31
        Me.L_PrepareDirectory.Text = "Directory:"
        '
        'L_DwgToPartner_Header
        '
        Me.L_DwgToPartner_Header.BackColor = System.Drawing.SystemColors.ControlDark
        Me.L_DwgToPartner_Header.Dock = System.Windows.Forms.DockStyle.Top
        Me.L_DwgToPartner_Header.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.L_DwgToPartner_Header.ForeColor = System.Drawing.SystemColors.InactiveBorder
        Me.L_DwgToPartner_Header.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.L_DwgToPartner_Header.Location = New System.Drawing.Point(0, 0)
        Me.L_DwgToPartner_Header.Margin = New System.Windows.Forms.Padding(0)
        Me.L_DwgToPartner_Header.Name = "L_DwgToPartner_Header"
        Me.L_DwgToPartner_Header.Size = New System.Drawing.Size(407, 18)
        Me.L_DwgToPartner_Header.TabIndex = 22
        Me.L_DwgToPartner_Header.Text = "Prepare Dwg for Partner"
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 315)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(409, 5)
        Me.Panel1.TabIndex = 23
        '
        'PAN_DwgToELVONIA
        '
        Me.PAN_DwgToELVONIA.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PAN_DwgToELVONIA.Controls.Add(Me.CMD_OpenOrigDrawing)
        Me.PAN_DwgToELVONIA.Controls.Add(Me.CMD_DrawingCompareStart)
        Me.PAN_DwgToELVONIA.Controls.Add(Me.PG_ResultProps)
        Me.PAN_DwgToELVONIA.Controls.Add(Me.L_DwgFromPartner_Header)
        Me.PAN_DwgToELVONIA.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PAN_DwgToELVONIA.Location = New System.Drawing.Point(0, 320)
        Me.PAN_DwgToELVONIA.Name = "PAN_DwgToELVONIA"
        Me.PAN_DwgToELVONIA.Size = New System.Drawing.Size(409, 113)
        Me.PAN_DwgToELVONIA.TabIndex = 24
        '
        'PG_ResultProps
        '
        Me.PG_ResultProps.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PG_ResultProps.HelpVisible = False
        Me.PG_ResultProps.Location = New System.Drawing.Point(1, 20)
        Me.PG_ResultProps.Name = "PG_ResultProps"
        Me.PG_ResultProps.PropertySort = System.Windows.Forms.PropertySort.NoSort
        Me.PG_ResultProps.Size = New System.Drawing.Size(405, 65)
        Me.PG_ResultProps.TabIndex = 24
        Me.PG_ResultProps.ToolbarVisible = False
        '
        'L_DwgFromPartner_Header
        '
        Me.L_DwgFromPartner_Header.BackColor = System.Drawing.SystemColors.ControlDark
        Me.L_DwgFromPartner_Header.Dock = System.Windows.Forms.DockStyle.Top
        Me.L_DwgFromPartner_Header.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.L_DwgFromPartner_Header.ForeColor = System.Drawing.SystemColors.InactiveBorder
        Me.L_DwgFromPartner_Header.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.L_DwgFromPartner_Header.Location = New System.Drawing.Point(0, 0)
        Me.L_DwgFromPartner_Header.Margin = New System.Windows.Forms.Padding(0)
        Me.L_DwgFromPartner_Header.Name = "L_DwgFromPartner_Header"
        Me.L_DwgFromPartner_Header.Size = New System.Drawing.Size(407, 18)
        Me.L_DwgFromPartner_Header.TabIndex = 23
        Me.L_DwgFromPartner_Header.Text = "Analyse Dwg from Partner"
        '
        'UC_SymbolicaELVONIADwgToPartner
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PAN_DwgToPartner)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.PAN_DwgToELVONIA)
        Me.Controls.Add(Me.Panel2)
        Me.Name = "UC_SymbolicaELVONIADwgToPartner"
        Me.Size = New System.Drawing.Size(409, 433)
        Me.PAN_DwgToPartner.ResumeLayout(False)
        Me.PAN_DwgToPartner.PerformLayout()
        Me.PAN_DwgToELVONIA.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents ToolTipMain As System.Windows.Forms.ToolTip
    Friend WithEvents ToolTipSubInfo As System.Windows.Forms.ToolTip
    Friend WithEvents PAN_DwgToPartner As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PAN_DwgToELVONIA As System.Windows.Forms.Panel
    Friend WithEvents L_DwgToPartner_Header As System.Windows.Forms.Label
    Friend WithEvents L_DwgFromPartner_Header As System.Windows.Forms.Label
    Friend WithEvents CMD_Prepare_DirSelect As System.Windows.Forms.Button
    Friend WithEvents L_PrepareDirectory As System.Windows.Forms.Label
    Friend WithEvents TXT_Prepare_Directory As System.Windows.Forms.TextBox
    Friend WithEvents CHKLstBox_DwgsToPrepare As System.Windows.Forms.CheckedListBox
    Friend WithEvents CMD_UncheckAll As System.Windows.Forms.Button
    Friend WithEvents CMD_CheckAll As System.Windows.Forms.Button
    Friend WithEvents CMD_PrepareStart As System.Windows.Forms.Button
    Friend WithEvents TXT_Prepare_DestDir As System.Windows.Forms.TextBox
    Friend WithEvents CMD_Prepare_DestDirSelect As System.Windows.Forms.Button
    Friend WithEvents L_PrepareDestDir As System.Windows.Forms.Label
    Friend WithEvents TXT_PrepareProjNr As System.Windows.Forms.TextBox
    Friend WithEvents L_PrepareProjNr As System.Windows.Forms.Label
    Friend WithEvents PG_ResultProps As System.Windows.Forms.PropertyGrid
    Friend WithEvents CMD_DrawingCompareStart As System.Windows.Forms.Button
    Friend WithEvents CMD_OpenOrigDrawing As System.Windows.Forms.Button

End Class
