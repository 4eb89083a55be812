Partial Class UC_SymbolicaMainUI
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UC_SymbolicaMainUI))
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.PAN_SingleCharToTextLine = New System.Windows.Forms.Panel
        Me.CMD_SingleCharToTextLine_EXEC = New System.Windows.Forms.Button
        Me.TXT_SingleCharToTextLine_Tolerance = New System.Windows.Forms.TextBox
        Me.L_SingleCharToTextLine = New System.Windows.Forms.Label
        Me.L_SingleCharToTextLine_Header = New System.Windows.Forms.Label
        Me.CHK_SingleCharToTextLine_AlignFit = New System.Windows.Forms.CheckBox
        Me.ToolTipMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.COMB_PlotFunctions_PlotterList = New System.Windows.Forms.ComboBox
        Me.COMB_PlotFunctions_PaperSizeList = New System.Windows.Forms.ComboBox
        Me.COMB_PlotFunctions_TiffSizeList = New System.Windows.Forms.ComboBox
        Me.TXT_PlotFunctions_Directory = New System.Windows.Forms.TextBox
        Me.TXT_BlockNames_setVisible = New System.Windows.Forms.TextBox
        Me.CHK_PlotFunctions_ScaleLineWeight = New System.Windows.Forms.CheckBox
        Me.TXT_RescaleAttributes_ScaleFactor = New System.Windows.Forms.TextBox
        Me.CHK_RescaleAttributes_ScaleAttPos = New System.Windows.Forms.CheckBox
        Me.CHK_RescaleAttributes_SetTextWidth = New System.Windows.Forms.CheckBox
        Me.CMD_ElvoniaInternal_LtgBlockSet2 = New System.Windows.Forms.Button
        Me.CMD_ELVONIABlocks_setVisibleON = New System.Windows.Forms.Button
        Me.CMD_ELVONIABlocks_setVisibleOFF = New System.Windows.Forms.Button
        Me.CMD_TextLesbarStart = New System.Windows.Forms.Button
        Me.CMD_UpdateReferencedBlockAtts = New System.Windows.Forms.Button
        Me.CMD_ElvoniaInternal_NeighboursLayerSet = New System.Windows.Forms.Button
        Me.CMD_ElvoniaInternal_LtgLayerSet = New System.Windows.Forms.Button
        Me.CMD_ElvoniaInternal_LtgBlkSet = New System.Windows.Forms.Button
        Me.CMD_ElvoniaInternal_Rotate90_GeomCenter = New System.Windows.Forms.Button
        Me.CMD_ElvoniaInternal_Rotate90_BasePoint = New System.Windows.Forms.Button
        Me.CMD_ElvoniaInternal_AttAllMoveRotate_Reduktion = New System.Windows.Forms.Button
        Me.CMD_ElvoniaInternal_delEmptyText = New System.Windows.Forms.Button
        Me.CMD_ElvoniaInternal_Text2FirstAtt = New System.Windows.Forms.Button
        Me.CMD_ElvoniaInternal_AttAllRotate = New System.Windows.Forms.Button
        Me.CMD_ElvoniaInternal_AttAllMove = New System.Windows.Forms.Button
        Me.CMD_ElvoniaInternal_AttSetWidth = New System.Windows.Forms.Button
        Me.CMD_ElvoniaInternal_Att2Spia = New System.Windows.Forms.Button
        Me.CMD_ElvoniaInternal_AttExtEquipmentStart = New System.Windows.Forms.Button
        Me.CMD_PlotFunctions_DirSelect = New System.Windows.Forms.Button
        Me.CMD_PlotFunctions_EXEC = New System.Windows.Forms.Button
        Me.CMD_RescaleAttributes_EXEC = New System.Windows.Forms.Button
        Me.CMD_ElvoniaInternal_ExtendLineToSymbol = New System.Windows.Forms.Button
        Me.CMD_AttVisibleON = New System.Windows.Forms.Button
        Me.CMD_AttVisibleOFF = New System.Windows.Forms.Button
        Me.CMD_XRefBordersVisibleOFF = New System.Windows.Forms.Button
        Me.CMD_XRefBordersVisibleON = New System.Windows.Forms.Button
        Me.CMD_LayerStrukturDialog = New System.Windows.Forms.Button
        Me.CMD_XRefLayerColorDialog = New System.Windows.Forms.Button
        Me.CMD_ElvoniaInternal_BlockDefUpdate = New System.Windows.Forms.Button
        Me.CMD_PDS_Import = New System.Windows.Forms.Button
        Me.CMD_PdsImport_DirectorySourceSelect = New System.Windows.Forms.Button
        Me.TXT_PdsImport_DirectorySource = New System.Windows.Forms.TextBox
        Me.CMD_PdsImport_DirectoryDestSelect = New System.Windows.Forms.Button
        Me.TXT_PdsImport_DirectoryDest = New System.Windows.Forms.TextBox
        Me.CHK_PdsImport_CurrentFileOnly = New System.Windows.Forms.CheckBox
        Me.COMB_PdsImport_Type = New System.Windows.Forms.ComboBox
        Me.CMD_TransferANLCODEtoSymbols = New System.Windows.Forms.Button
        Me.CMD_TransferCODETYPEtoSymbols = New System.Windows.Forms.Button
        Me.CMD_HCLayoutCreate = New System.Windows.Forms.Button
        Me.CMD_HCBlockInsert_HCStart = New System.Windows.Forms.Button
        Me.CMD_HCBlockInsert_HCDivDescription = New System.Windows.Forms.Button
        Me.CMD_HCBlockInsert_HCEnd = New System.Windows.Forms.Button
        Me.CMD_HCBlockInsert_HCPLine = New System.Windows.Forms.Button
        Me.CMD_HCPrint = New System.Windows.Forms.Button
        Me.CMD_ElvoniaInternal_WinGuardPrep = New System.Windows.Forms.Button
        Me.CMD_ElvoniaInternal_WinGuardPrepBatch = New System.Windows.Forms.Button
        Me.PAN_PlotFunctions_PlotterList = New System.Windows.Forms.Panel
        Me.PAN_PlotFunctions_PaperSizeList = New System.Windows.Forms.Panel
        Me.PAN_PlotFunctions_TiffSizeList = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.PAN_RescaleAttributes = New System.Windows.Forms.Panel
        Me.L_RescaleAttributes = New System.Windows.Forms.Label
        Me.L_RescaleAttributes_NewScaleFactor = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.PAN_PlotFunctions = New System.Windows.Forms.Panel
        Me.PAN_PlotFunctions_TiffSelect = New System.Windows.Forms.Panel
        Me.Label8 = New System.Windows.Forms.Label
        Me.PAN_PlotFunctions_PlotterSelect = New System.Windows.Forms.Panel
        Me.L_PrintPlot_Plotter = New System.Windows.Forms.Label
        Me.PAN_PlotFunctions_DirSelect = New System.Windows.Forms.Panel
        Me.L_PlotPrintDirectory = New System.Windows.Forms.Label
        Me.PAN_PlotFunctions_Main = New System.Windows.Forms.Panel
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.L_ScaleLineWeight = New System.Windows.Forms.Label
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.RAD_PlotFunctions_PlotMultipleDwgs = New System.Windows.Forms.RadioButton
        Me.RAD_PlotFunctions_PlotCurrentDwg = New System.Windows.Forms.RadioButton
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.RAD_PlotFunctions_ToTiff = New System.Windows.Forms.RadioButton
        Me.RAD_PlotFunctions_ToPlotter = New System.Windows.Forms.RadioButton
        Me.L_ScaledPrintPlot = New System.Windows.Forms.Label
        Me.Panel7 = New System.Windows.Forms.Panel
        Me.PAN_Tools = New System.Windows.Forms.Panel
        Me.PAN_HeatCircuit = New System.Windows.Forms.Panel
        Me.PAN_HCLanguage_DE = New System.Windows.Forms.Panel
        Me.OPT_HCLanguage_DE = New System.Windows.Forms.RadioButton
        Me.OPT_HCLanguage_EN = New System.Windows.Forms.RadioButton
        Me.L_HeatingCircuit = New System.Windows.Forms.Label
        Me.PAN_Space02 = New System.Windows.Forms.Panel
        Me.PAN_PlantCodeAddOns = New System.Windows.Forms.Panel
        Me.PAN_WinGuardSepLine = New System.Windows.Forms.Panel
        Me.L_WinGuard = New System.Windows.Forms.Label
        Me.L_PlantCodeHandling = New System.Windows.Forms.Label
        Me.PAN_Space01 = New System.Windows.Forms.Panel
        Me.PAN_Tools1 = New System.Windows.Forms.Panel
        Me.Panel14 = New System.Windows.Forms.Panel
        Me.Panel10 = New System.Windows.Forms.Panel
        Me.Panel8 = New System.Windows.Forms.Panel
        Me.L_Tools = New System.Windows.Forms.Label
        Me.L_ELVONIAInd_BlockHandling = New System.Windows.Forms.Label
        Me.L_ELVONIAInd_AttributeHandling = New System.Windows.Forms.Label
        Me.L_ELVONIAInd_SPIAHandling = New System.Windows.Forms.Label
        Me.L_ELVONIAInd_LayerHandling = New System.Windows.Forms.Label
        Me.PAN_Interfaces = New System.Windows.Forms.Panel
        Me.L_DataExchange = New System.Windows.Forms.Label
        Me.Panel12 = New System.Windows.Forms.Panel
        Me.PAN_PdsImport_Type = New System.Windows.Forms.Panel
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.ToolTipSubInfo = New System.Windows.Forms.ToolTip(Me.components)
        Me.PAN_SingleCharToTextLine.SuspendLayout()
        Me.PAN_PlotFunctions_PlotterList.SuspendLayout()
        Me.PAN_PlotFunctions_PaperSizeList.SuspendLayout()
        Me.PAN_PlotFunctions_TiffSizeList.SuspendLayout()
        Me.PAN_RescaleAttributes.SuspendLayout()
        Me.PAN_PlotFunctions.SuspendLayout()
        Me.PAN_PlotFunctions_TiffSelect.SuspendLayout()
        Me.PAN_PlotFunctions_PlotterSelect.SuspendLayout()
        Me.PAN_PlotFunctions_DirSelect.SuspendLayout()
        Me.PAN_PlotFunctions_Main.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.PAN_Tools.SuspendLayout()
        Me.PAN_HeatCircuit.SuspendLayout()
        Me.PAN_HCLanguage_DE.SuspendLayout()
        Me.PAN_PlantCodeAddOns.SuspendLayout()
        Me.PAN_Tools1.SuspendLayout()
        Me.PAN_Interfaces.SuspendLayout()
        Me.PAN_PdsImport_Type.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(310, 5)
        Me.Panel2.TabIndex = 20
        '
        'PAN_SingleCharToTextLine
        '
        Me.PAN_SingleCharToTextLine.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PAN_SingleCharToTextLine.Controls.Add(Me.CMD_SingleCharToTextLine_EXEC)
        Me.PAN_SingleCharToTextLine.Controls.Add(Me.TXT_SingleCharToTextLine_Tolerance)
        Me.PAN_SingleCharToTextLine.Controls.Add(Me.L_SingleCharToTextLine)
        Me.PAN_SingleCharToTextLine.Controls.Add(Me.L_SingleCharToTextLine_Header)
        Me.PAN_SingleCharToTextLine.Controls.Add(Me.CHK_SingleCharToTextLine_AlignFit)
        Me.PAN_SingleCharToTextLine.Dock = System.Windows.Forms.DockStyle.Top
        Me.PAN_SingleCharToTextLine.Location = New System.Drawing.Point(0, 5)
        Me.PAN_SingleCharToTextLine.Name = "PAN_SingleCharToTextLine"
        Me.PAN_SingleCharToTextLine.Size = New System.Drawing.Size(310, 54)
        Me.PAN_SingleCharToTextLine.TabIndex = 21
        '
        'CMD_SingleCharToTextLine_EXEC
        '
        Me.CMD_SingleCharToTextLine_EXEC.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_SingleCharToTextLine_EXEC.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_SingleCharToTextLine_EXEC.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_SingleCharToTextLine_EXEC.Image = CType(resources.GetObject("CMD_SingleCharToTextLine_EXEC.Image"), System.Drawing.Image)
        Me.CMD_SingleCharToTextLine_EXEC.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_SingleCharToTextLine_EXEC.Location = New System.Drawing.Point(278, 19)
        Me.CMD_SingleCharToTextLine_EXEC.Name = "CMD_SingleCharToTextLine_EXEC"
        Me.CMD_SingleCharToTextLine_EXEC.Size = New System.Drawing.Size(29, 32)
        Me.CMD_SingleCharToTextLine_EXEC.TabIndex = 25
        Me.ToolTipMain.SetToolTip(Me.CMD_SingleCharToTextLine_EXEC, "Show single character-objects to convert to a textobject")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_SingleCharToTextLine_EXEC, "Convert chars to textobject")
        Me.CMD_SingleCharToTextLine_EXEC.UseVisualStyleBackColor = True
        '
        'TXT_SingleCharToTextLine_Tolerance
        '
        Me.TXT_SingleCharToTextLine_Tolerance.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_SingleCharToTextLine_Tolerance.Location = New System.Drawing.Point(95, 19)
        Me.TXT_SingleCharToTextLine_Tolerance.Margin = New System.Windows.Forms.Padding(1)
        Me.TXT_SingleCharToTextLine_Tolerance.Name = "TXT_SingleCharToTextLine_Tolerance"
        Me.TXT_SingleCharToTextLine_Tolerance.Size = New System.Drawing.Size(29, 20)
        Me.TXT_SingleCharToTextLine_Tolerance.TabIndex = 23
        Me.TXT_SingleCharToTextLine_Tolerance.Text = "0.5"
        Me.TXT_SingleCharToTextLine_Tolerance.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTipSubInfo.SetToolTip(Me.TXT_SingleCharToTextLine_Tolerance, resources.GetString("TXT_SingleCharToTextLine_Tolerance.ToolTip"))
        Me.ToolTipMain.SetToolTip(Me.TXT_SingleCharToTextLine_Tolerance, "Vertical tolerance of textpositions")
        '
        'L_SingleCharToTextLine
        '
        Me.L_SingleCharToTextLine.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.L_SingleCharToTextLine.Location = New System.Drawing.Point(1, 22)
        Me.L_SingleCharToTextLine.Name = "L_SingleCharToTextLine"
        Me.L_SingleCharToTextLine.Size = New System.Drawing.Size(64, 17)
        Me.L_SingleCharToTextLine.TabIndex = 22
        Me.L_SingleCharToTextLine.Text = "Tolerance:"
        '
        'L_SingleCharToTextLine_Header
        '
        Me.L_SingleCharToTextLine_Header.BackColor = System.Drawing.SystemColors.ControlDark
        Me.L_SingleCharToTextLine_Header.Dock = System.Windows.Forms.DockStyle.Top
        Me.L_SingleCharToTextLine_Header.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.L_SingleCharToTextLine_Header.ForeColor = System.Drawing.SystemColors.InactiveBorder
        Me.L_SingleCharToTextLine_Header.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.L_SingleCharToTextLine_Header.Location = New System.Drawing.Point(0, 0)
        Me.L_SingleCharToTextLine_Header.Margin = New System.Windows.Forms.Padding(0)
        Me.L_SingleCharToTextLine_Header.Name = "L_SingleCharToTextLine_Header"
        Me.L_SingleCharToTextLine_Header.Size = New System.Drawing.Size(308, 18)
        Me.L_SingleCharToTextLine_Header.TabIndex = 21
        Me.L_SingleCharToTextLine_Header.Text = "SingleChar to Textline"
        '
        'CHK_SingleCharToTextLine_AlignFit
        '
        Me.CHK_SingleCharToTextLine_AlignFit.Checked = True
        Me.CHK_SingleCharToTextLine_AlignFit.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CHK_SingleCharToTextLine_AlignFit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CHK_SingleCharToTextLine_AlignFit.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CHK_SingleCharToTextLine_AlignFit.Location = New System.Drawing.Point(133, 20)
        Me.CHK_SingleCharToTextLine_AlignFit.Name = "CHK_SingleCharToTextLine_AlignFit"
        Me.CHK_SingleCharToTextLine_AlignFit.Size = New System.Drawing.Size(142, 19)
        Me.CHK_SingleCharToTextLine_AlignFit.TabIndex = 24
        Me.CHK_SingleCharToTextLine_AlignFit.Text = "Align FIT"
        Me.ToolTipMain.SetToolTip(Me.CHK_SingleCharToTextLine_AlignFit, "Textalignment set to FIT")
        Me.ToolTipSubInfo.SetToolTip(Me.CHK_SingleCharToTextLine_AlignFit, "If checked, then the resulting text-object will be  aligned to FIT between" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "the positions" & _
                " of the first and the last character, otherwise the text-object" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "will be aligned to LEFT")
        Me.CHK_SingleCharToTextLine_AlignFit.UseVisualStyleBackColor = True
        '
        'ToolTipMain
        '
        Me.ToolTipMain.AutomaticDelay = 200
        Me.ToolTipMain.ToolTipTitle = "Function"
        '
        'COMB_PlotFunctions_PlotterList
        '
        Me.COMB_PlotFunctions_PlotterList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.COMB_PlotFunctions_PlotterList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.COMB_PlotFunctions_PlotterList.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.COMB_PlotFunctions_PlotterList.FormattingEnabled = True
        Me.COMB_PlotFunctions_PlotterList.Location = New System.Drawing.Point(0, -1)
        Me.COMB_PlotFunctions_PlotterList.Name = "COMB_PlotFunctions_PlotterList"
        Me.COMB_PlotFunctions_PlotterList.Size = New System.Drawing.Size(125, 21)
        Me.COMB_PlotFunctions_PlotterList.TabIndex = 0
        Me.ToolTipSubInfo.SetToolTip(Me.COMB_PlotFunctions_PlotterList, "Choose plotter for print/plot")
        Me.ToolTipMain.SetToolTip(Me.COMB_PlotFunctions_PlotterList, "Select plotter for print/plot")
        '
        'COMB_PlotFunctions_PaperSizeList
        '
        Me.COMB_PlotFunctions_PaperSizeList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.COMB_PlotFunctions_PaperSizeList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.COMB_PlotFunctions_PaperSizeList.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.COMB_PlotFunctions_PaperSizeList.FormattingEnabled = True
        Me.COMB_PlotFunctions_PaperSizeList.Location = New System.Drawing.Point(0, -1)
        Me.COMB_PlotFunctions_PaperSizeList.Margin = New System.Windows.Forms.Padding(0)
        Me.COMB_PlotFunctions_PaperSizeList.Name = "COMB_PlotFunctions_PaperSizeList"
        Me.COMB_PlotFunctions_PaperSizeList.Size = New System.Drawing.Size(102, 21)
        Me.COMB_PlotFunctions_PaperSizeList.TabIndex = 0
        Me.ToolTipSubInfo.SetToolTip(Me.COMB_PlotFunctions_PaperSizeList, "Choose pagesize for print/plot")
        Me.ToolTipMain.SetToolTip(Me.COMB_PlotFunctions_PaperSizeList, "Select pagesize for print/plot")
        '
        'COMB_PlotFunctions_TiffSizeList
        '
        Me.COMB_PlotFunctions_TiffSizeList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.COMB_PlotFunctions_TiffSizeList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.COMB_PlotFunctions_TiffSizeList.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.COMB_PlotFunctions_TiffSizeList.FormattingEnabled = True
        Me.COMB_PlotFunctions_TiffSizeList.Location = New System.Drawing.Point(0, -1)
        Me.COMB_PlotFunctions_TiffSizeList.Margin = New System.Windows.Forms.Padding(0)
        Me.COMB_PlotFunctions_TiffSizeList.Name = "COMB_PlotFunctions_TiffSizeList"
        Me.COMB_PlotFunctions_TiffSizeList.Size = New System.Drawing.Size(231, 21)
        Me.COMB_PlotFunctions_TiffSizeList.TabIndex = 0
        Me.ToolTipSubInfo.SetToolTip(Me.COMB_PlotFunctions_TiffSizeList, "Choose format/pagesize for TIFF-output")
        Me.ToolTipMain.SetToolTip(Me.COMB_PlotFunctions_TiffSizeList, "Select format/pagesize for print/plot")
        '
        'TXT_PlotFunctions_Directory
        '
        Me.TXT_PlotFunctions_Directory.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXT_PlotFunctions_Directory.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_PlotFunctions_Directory.Location = New System.Drawing.Point(75, 1)
        Me.TXT_PlotFunctions_Directory.Margin = New System.Windows.Forms.Padding(1)
        Me.TXT_PlotFunctions_Directory.Name = "TXT_PlotFunctions_Directory"
        Me.TXT_PlotFunctions_Directory.Size = New System.Drawing.Size(201, 20)
        Me.TXT_PlotFunctions_Directory.TabIndex = 28
        Me.TXT_PlotFunctions_Directory.Text = "C:\"
        Me.ToolTipSubInfo.SetToolTip(Me.TXT_PlotFunctions_Directory, "Directory, where the drawing-files have to be printed/plotted")
        Me.ToolTipMain.SetToolTip(Me.TXT_PlotFunctions_Directory, "Directory of files to print/plot")
        '
        'TXT_BlockNames_setVisible
        '
        Me.TXT_BlockNames_setVisible.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_BlockNames_setVisible.Location = New System.Drawing.Point(74, 37)
        Me.TXT_BlockNames_setVisible.Margin = New System.Windows.Forms.Padding(1)
        Me.TXT_BlockNames_setVisible.Name = "TXT_BlockNames_setVisible"
        Me.TXT_BlockNames_setVisible.Size = New System.Drawing.Size(73, 20)
        Me.TXT_BlockNames_setVisible.TabIndex = 29
        Me.TXT_BlockNames_setVisible.Text = "ELVONIA_*"
        Me.ToolTipSubInfo.SetToolTip(Me.TXT_BlockNames_setVisible, "BlockNames to set visible/invisible" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Blocknames could be defined with WildChars ( ? * ) and multiple Bloc" & _
                "knames," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "separated with ;")
        Me.ToolTipMain.SetToolTip(Me.TXT_BlockNames_setVisible, "BlockNames to set visible/invisible")
        '
        'CHK_PlotFunctions_ScaleLineWeight
        '
        Me.CHK_PlotFunctions_ScaleLineWeight.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CHK_PlotFunctions_ScaleLineWeight.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CHK_PlotFunctions_ScaleLineWeight.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CHK_PlotFunctions_ScaleLineWeight.Location = New System.Drawing.Point(2, 4)
        Me.CHK_PlotFunctions_ScaleLineWeight.Name = "CHK_PlotFunctions_ScaleLineWeight"
        Me.CHK_PlotFunctions_ScaleLineWeight.Size = New System.Drawing.Size(79, 15)
        Me.CHK_PlotFunctions_ScaleLineWeight.TabIndex = 31
        Me.CHK_PlotFunctions_ScaleLineWeight.Text = "Scale"
        Me.ToolTipMain.SetToolTip(Me.CHK_PlotFunctions_ScaleLineWeight, "Scale lineweights")
        Me.ToolTipSubInfo.SetToolTip(Me.CHK_PlotFunctions_ScaleLineWeight, "Scale lineweights")
        Me.CHK_PlotFunctions_ScaleLineWeight.UseVisualStyleBackColor = True
        '
        'TXT_RescaleAttributes_ScaleFactor
        '
        Me.TXT_RescaleAttributes_ScaleFactor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_RescaleAttributes_ScaleFactor.Location = New System.Drawing.Point(95, 19)
        Me.TXT_RescaleAttributes_ScaleFactor.Margin = New System.Windows.Forms.Padding(1)
        Me.TXT_RescaleAttributes_ScaleFactor.Name = "TXT_RescaleAttributes_ScaleFactor"
        Me.TXT_RescaleAttributes_ScaleFactor.Size = New System.Drawing.Size(29, 20)
        Me.TXT_RescaleAttributes_ScaleFactor.TabIndex = 27
        Me.TXT_RescaleAttributes_ScaleFactor.Text = "1.0"
        Me.TXT_RescaleAttributes_ScaleFactor.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTipSubInfo.SetToolTip(Me.TXT_RescaleAttributes_ScaleFactor, "New ScaleFactor for Attributes based on Blockscale=1.0")
        Me.ToolTipMain.SetToolTip(Me.TXT_RescaleAttributes_ScaleFactor, "New ScaleFactor for Attributes")
        '
        'CHK_RescaleAttributes_ScaleAttPos
        '
        Me.CHK_RescaleAttributes_ScaleAttPos.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CHK_RescaleAttributes_ScaleAttPos.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CHK_RescaleAttributes_ScaleAttPos.Location = New System.Drawing.Point(133, 20)
        Me.CHK_RescaleAttributes_ScaleAttPos.Name = "CHK_RescaleAttributes_ScaleAttPos"
        Me.CHK_RescaleAttributes_ScaleAttPos.Size = New System.Drawing.Size(142, 15)
        Me.CHK_RescaleAttributes_ScaleAttPos.TabIndex = 28
        Me.CHK_RescaleAttributes_ScaleAttPos.Text = "Scale AttributePosition"
        Me.ToolTipMain.SetToolTip(Me.CHK_RescaleAttributes_ScaleAttPos, "ReScale also Attribut-Position")
        Me.ToolTipSubInfo.SetToolTip(Me.CHK_RescaleAttributes_ScaleAttPos, "If checked, all attribute-positions will also be rescaled about" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "the blockreference" & _
                "-basepoint. If not checked the attributes" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "will only rescale their text-sizes.")
        Me.CHK_RescaleAttributes_ScaleAttPos.UseVisualStyleBackColor = True
        '
        'CHK_RescaleAttributes_SetTextWidth
        '
        Me.CHK_RescaleAttributes_SetTextWidth.Checked = True
        Me.CHK_RescaleAttributes_SetTextWidth.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CHK_RescaleAttributes_SetTextWidth.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CHK_RescaleAttributes_SetTextWidth.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CHK_RescaleAttributes_SetTextWidth.Location = New System.Drawing.Point(133, 35)
        Me.CHK_RescaleAttributes_SetTextWidth.Name = "CHK_RescaleAttributes_SetTextWidth"
        Me.CHK_RescaleAttributes_SetTextWidth.Size = New System.Drawing.Size(142, 15)
        Me.CHK_RescaleAttributes_SetTextWidth.TabIndex = 30
        Me.CHK_RescaleAttributes_SetTextWidth.Text = "Set Textwidth to 1.0"
        Me.ToolTipMain.SetToolTip(Me.CHK_RescaleAttributes_SetTextWidth, "Resets the Scalewidth to 1.0")
        Me.ToolTipSubInfo.SetToolTip(Me.CHK_RescaleAttributes_SetTextWidth, "If checked, all attribute-textwidthfactors will be reset to 1.0" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "If not checked the attribut" & _
                "es will hold their textwidthfactors.")
        Me.CHK_RescaleAttributes_SetTextWidth.UseVisualStyleBackColor = True
        '
        'CMD_ElvoniaInternal_LtgBlockSet2
        '
        Me.CMD_ElvoniaInternal_LtgBlockSet2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_ElvoniaInternal_LtgBlockSet2.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_ElvoniaInternal_LtgBlockSet2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_ElvoniaInternal_LtgBlockSet2.Image = CType(resources.GetObject("CMD_ElvoniaInternal_LtgBlockSet2.Image"), System.Drawing.Image)
        Me.CMD_ElvoniaInternal_LtgBlockSet2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_ElvoniaInternal_LtgBlockSet2.Location = New System.Drawing.Point(283, 64)
        Me.CMD_ElvoniaInternal_LtgBlockSet2.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_ElvoniaInternal_LtgBlockSet2.Name = "CMD_ElvoniaInternal_LtgBlockSet2"
        Me.CMD_ElvoniaInternal_LtgBlockSet2.Size = New System.Drawing.Size(22, 22)
        Me.CMD_ElvoniaInternal_LtgBlockSet2.TabIndex = 40
        Me.ToolTipMain.SetToolTip(Me.CMD_ElvoniaInternal_LtgBlockSet2, "Change layer of symbols to layer of conduct-lines")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_ElvoniaInternal_LtgBlockSet2, "Change layer of symbols to layer of conduct-lines")
        Me.CMD_ElvoniaInternal_LtgBlockSet2.UseVisualStyleBackColor = True
        '
        'CMD_ELVONIABlocks_setVisibleON
        '
        Me.CMD_ELVONIABlocks_setVisibleON.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_ELVONIABlocks_setVisibleON.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_ELVONIABlocks_setVisibleON.Image = CType(resources.GetObject("CMD_ELVONIABlocks_setVisibleON.Image"), System.Drawing.Image)
        Me.CMD_ELVONIABlocks_setVisibleON.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_ELVONIABlocks_setVisibleON.Location = New System.Drawing.Point(111, 19)
        Me.CMD_ELVONIABlocks_setVisibleON.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_ELVONIABlocks_setVisibleON.Name = "CMD_ELVONIABlocks_setVisibleON"
        Me.CMD_ELVONIABlocks_setVisibleON.Size = New System.Drawing.Size(36, 17)
        Me.CMD_ELVONIABlocks_setVisibleON.TabIndex = 30
        Me.ToolTipMain.SetToolTip(Me.CMD_ELVONIABlocks_setVisibleON, "set BlockReferences to visible")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_ELVONIABlocks_setVisibleON, "set BlockReferences to visible")
        Me.CMD_ELVONIABlocks_setVisibleON.UseVisualStyleBackColor = True
        '
        'CMD_ELVONIABlocks_setVisibleOFF
        '
        Me.CMD_ELVONIABlocks_setVisibleOFF.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_ELVONIABlocks_setVisibleOFF.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_ELVONIABlocks_setVisibleOFF.Image = CType(resources.GetObject("CMD_ELVONIABlocks_setVisibleOFF.Image"), System.Drawing.Image)
        Me.CMD_ELVONIABlocks_setVisibleOFF.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_ELVONIABlocks_setVisibleOFF.Location = New System.Drawing.Point(74, 19)
        Me.CMD_ELVONIABlocks_setVisibleOFF.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_ELVONIABlocks_setVisibleOFF.Name = "CMD_ELVONIABlocks_setVisibleOFF"
        Me.CMD_ELVONIABlocks_setVisibleOFF.Size = New System.Drawing.Size(36, 17)
        Me.CMD_ELVONIABlocks_setVisibleOFF.TabIndex = 28
        Me.ToolTipMain.SetToolTip(Me.CMD_ELVONIABlocks_setVisibleOFF, "set BlockReferences to invisible")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_ELVONIABlocks_setVisibleOFF, "set BlockReferences to invisible")
        Me.CMD_ELVONIABlocks_setVisibleOFF.UseVisualStyleBackColor = True
        '
        'CMD_TextLesbarStart
        '
        Me.CMD_TextLesbarStart.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_TextLesbarStart.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_TextLesbarStart.Image = CType(resources.GetObject("CMD_TextLesbarStart.Image"), System.Drawing.Image)
        Me.CMD_TextLesbarStart.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_TextLesbarStart.Location = New System.Drawing.Point(35, 19)
        Me.CMD_TextLesbarStart.Name = "CMD_TextLesbarStart"
        Me.CMD_TextLesbarStart.Size = New System.Drawing.Size(32, 38)
        Me.CMD_TextLesbarStart.TabIndex = 27
        Me.ToolTipMain.SetToolTip(Me.CMD_TextLesbarStart, "Rotates Text/Attributes to plan-readable")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_TextLesbarStart, "Rotates Text/Attributes to plan-readable")
        Me.CMD_TextLesbarStart.UseVisualStyleBackColor = True
        '
        'CMD_UpdateReferencedBlockAtts
        '
        Me.CMD_UpdateReferencedBlockAtts.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_UpdateReferencedBlockAtts.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_UpdateReferencedBlockAtts.Image = CType(resources.GetObject("CMD_UpdateReferencedBlockAtts.Image"), System.Drawing.Image)
        Me.CMD_UpdateReferencedBlockAtts.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_UpdateReferencedBlockAtts.Location = New System.Drawing.Point(2, 19)
        Me.CMD_UpdateReferencedBlockAtts.Name = "CMD_UpdateReferencedBlockAtts"
        Me.CMD_UpdateReferencedBlockAtts.Size = New System.Drawing.Size(32, 38)
        Me.CMD_UpdateReferencedBlockAtts.TabIndex = 26
        Me.ToolTipMain.SetToolTip(Me.CMD_UpdateReferencedBlockAtts, "Update referenced block-attributes")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_UpdateReferencedBlockAtts, "Update all block-attributes from blocks, that are referenced" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "through an ID-value to anothe" & _
                "r block")
        Me.CMD_UpdateReferencedBlockAtts.UseVisualStyleBackColor = True
        '
        'CMD_ElvoniaInternal_NeighboursLayerSet
        '
        Me.CMD_ElvoniaInternal_NeighboursLayerSet.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_ElvoniaInternal_NeighboursLayerSet.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_ElvoniaInternal_NeighboursLayerSet.Image = CType(resources.GetObject("CMD_ElvoniaInternal_NeighboursLayerSet.Image"), System.Drawing.Image)
        Me.CMD_ElvoniaInternal_NeighboursLayerSet.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_ElvoniaInternal_NeighboursLayerSet.Location = New System.Drawing.Point(74, 89)
        Me.CMD_ElvoniaInternal_NeighboursLayerSet.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_ElvoniaInternal_NeighboursLayerSet.Name = "CMD_ElvoniaInternal_NeighboursLayerSet"
        Me.CMD_ElvoniaInternal_NeighboursLayerSet.Size = New System.Drawing.Size(22, 22)
        Me.CMD_ElvoniaInternal_NeighboursLayerSet.TabIndex = 39
        Me.ToolTipMain.SetToolTip(Me.CMD_ElvoniaInternal_NeighboursLayerSet, "Searches for connected lines and attaches layer- and colorinfo to the connected " & _
                "lines")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_ElvoniaInternal_NeighboursLayerSet, "Searches for connected lines and attaches layer- and colorinfo to the connected " & _
                "lines")
        Me.CMD_ElvoniaInternal_NeighboursLayerSet.UseVisualStyleBackColor = True
        '
        'CMD_ElvoniaInternal_LtgLayerSet
        '
        Me.CMD_ElvoniaInternal_LtgLayerSet.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_ElvoniaInternal_LtgLayerSet.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_ElvoniaInternal_LtgLayerSet.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_ElvoniaInternal_LtgLayerSet.Image = CType(resources.GetObject("CMD_ElvoniaInternal_LtgLayerSet.Image"), System.Drawing.Image)
        Me.CMD_ElvoniaInternal_LtgLayerSet.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_ElvoniaInternal_LtgLayerSet.Location = New System.Drawing.Point(260, 64)
        Me.CMD_ElvoniaInternal_LtgLayerSet.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_ElvoniaInternal_LtgLayerSet.Name = "CMD_ElvoniaInternal_LtgLayerSet"
        Me.CMD_ElvoniaInternal_LtgLayerSet.Size = New System.Drawing.Size(22, 22)
        Me.CMD_ElvoniaInternal_LtgLayerSet.TabIndex = 38
        Me.ToolTipMain.SetToolTip(Me.CMD_ElvoniaInternal_LtgLayerSet, "changes layer of conduction-descriptionblocks according to fluid-code")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_ElvoniaInternal_LtgLayerSet, "changes layer of conduction-descriptionblocks according to fluid-code")
        Me.CMD_ElvoniaInternal_LtgLayerSet.UseVisualStyleBackColor = True
        '
        'CMD_ElvoniaInternal_LtgBlkSet
        '
        Me.CMD_ElvoniaInternal_LtgBlkSet.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_ElvoniaInternal_LtgBlkSet.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_ElvoniaInternal_LtgBlkSet.Image = CType(resources.GetObject("CMD_ElvoniaInternal_LtgBlkSet.Image"), System.Drawing.Image)
        Me.CMD_ElvoniaInternal_LtgBlkSet.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_ElvoniaInternal_LtgBlkSet.Location = New System.Drawing.Point(166, 89)
        Me.CMD_ElvoniaInternal_LtgBlkSet.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_ElvoniaInternal_LtgBlkSet.Name = "CMD_ElvoniaInternal_LtgBlkSet"
        Me.CMD_ElvoniaInternal_LtgBlkSet.Size = New System.Drawing.Size(22, 22)
        Me.CMD_ElvoniaInternal_LtgBlkSet.TabIndex = 37
        Me.ToolTipMain.SetToolTip(Me.CMD_ElvoniaInternal_LtgBlkSet, "create conduction-descriptionblock from text")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_ElvoniaInternal_LtgBlkSet, "create conduction-descriptionblock from text")
        Me.CMD_ElvoniaInternal_LtgBlkSet.UseVisualStyleBackColor = True
        '
        'CMD_ElvoniaInternal_Rotate90_GeomCenter
        '
        Me.CMD_ElvoniaInternal_Rotate90_GeomCenter.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_ElvoniaInternal_Rotate90_GeomCenter.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_ElvoniaInternal_Rotate90_GeomCenter.Image = CType(resources.GetObject("CMD_ElvoniaInternal_Rotate90_GeomCenter.Image"), System.Drawing.Image)
        Me.CMD_ElvoniaInternal_Rotate90_GeomCenter.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_ElvoniaInternal_Rotate90_GeomCenter.Location = New System.Drawing.Point(143, 89)
        Me.CMD_ElvoniaInternal_Rotate90_GeomCenter.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_ElvoniaInternal_Rotate90_GeomCenter.Name = "CMD_ElvoniaInternal_Rotate90_GeomCenter"
        Me.CMD_ElvoniaInternal_Rotate90_GeomCenter.Size = New System.Drawing.Size(22, 22)
        Me.CMD_ElvoniaInternal_Rotate90_GeomCenter.TabIndex = 36
        Me.ToolTipMain.SetToolTip(Me.CMD_ElvoniaInternal_Rotate90_GeomCenter, "Rotates Text/Block about geometry-center")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_ElvoniaInternal_Rotate90_GeomCenter, "Rotates Text/Block about geometry-center")
        Me.CMD_ElvoniaInternal_Rotate90_GeomCenter.UseVisualStyleBackColor = True
        '
        'CMD_ElvoniaInternal_Rotate90_BasePoint
        '
        Me.CMD_ElvoniaInternal_Rotate90_BasePoint.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_ElvoniaInternal_Rotate90_BasePoint.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_ElvoniaInternal_Rotate90_BasePoint.Image = CType(resources.GetObject("CMD_ElvoniaInternal_Rotate90_BasePoint.Image"), System.Drawing.Image)
        Me.CMD_ElvoniaInternal_Rotate90_BasePoint.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_ElvoniaInternal_Rotate90_BasePoint.Location = New System.Drawing.Point(120, 89)
        Me.CMD_ElvoniaInternal_Rotate90_BasePoint.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_ElvoniaInternal_Rotate90_BasePoint.Name = "CMD_ElvoniaInternal_Rotate90_BasePoint"
        Me.CMD_ElvoniaInternal_Rotate90_BasePoint.Size = New System.Drawing.Size(22, 22)
        Me.CMD_ElvoniaInternal_Rotate90_BasePoint.TabIndex = 35
        Me.ToolTipMain.SetToolTip(Me.CMD_ElvoniaInternal_Rotate90_BasePoint, "Rotates Text/Block about basepoint")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_ElvoniaInternal_Rotate90_BasePoint, "Rotates Text/Block about basepoint")
        Me.CMD_ElvoniaInternal_Rotate90_BasePoint.UseVisualStyleBackColor = True
        '
        'CMD_ElvoniaInternal_AttAllMoveRotate_Reduktion
        '
        Me.CMD_ElvoniaInternal_AttAllMoveRotate_Reduktion.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_ElvoniaInternal_AttAllMoveRotate_Reduktion.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_ElvoniaInternal_AttAllMoveRotate_Reduktion.Image = CType(resources.GetObject("CMD_ElvoniaInternal_AttAllMoveRotate_Reduktion.Image"), System.Drawing.Image)
        Me.CMD_ElvoniaInternal_AttAllMoveRotate_Reduktion.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_ElvoniaInternal_AttAllMoveRotate_Reduktion.Location = New System.Drawing.Point(189, 64)
        Me.CMD_ElvoniaInternal_AttAllMoveRotate_Reduktion.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_ElvoniaInternal_AttAllMoveRotate_Reduktion.Name = "CMD_ElvoniaInternal_AttAllMoveRotate_Reduktion"
        Me.CMD_ElvoniaInternal_AttAllMoveRotate_Reduktion.Size = New System.Drawing.Size(22, 22)
        Me.CMD_ElvoniaInternal_AttAllMoveRotate_Reduktion.TabIndex = 34
        Me.ToolTipMain.SetToolTip(Me.CMD_ElvoniaInternal_AttAllMoveRotate_Reduktion, "Aligns attributes from reduction-block according to position/rotation of textobj" & _
                "ect")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_ElvoniaInternal_AttAllMoveRotate_Reduktion, "Aligns attributes from reduction-block according to position/rotation of textobj" & _
                "ect")
        Me.CMD_ElvoniaInternal_AttAllMoveRotate_Reduktion.UseVisualStyleBackColor = True
        '
        'CMD_ElvoniaInternal_delEmptyText
        '
        Me.CMD_ElvoniaInternal_delEmptyText.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_ElvoniaInternal_delEmptyText.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_ElvoniaInternal_delEmptyText.Image = CType(resources.GetObject("CMD_ElvoniaInternal_delEmptyText.Image"), System.Drawing.Image)
        Me.CMD_ElvoniaInternal_delEmptyText.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_ElvoniaInternal_delEmptyText.Location = New System.Drawing.Point(166, 64)
        Me.CMD_ElvoniaInternal_delEmptyText.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_ElvoniaInternal_delEmptyText.Name = "CMD_ElvoniaInternal_delEmptyText"
        Me.CMD_ElvoniaInternal_delEmptyText.Size = New System.Drawing.Size(22, 22)
        Me.CMD_ElvoniaInternal_delEmptyText.TabIndex = 33
        Me.ToolTipMain.SetToolTip(Me.CMD_ElvoniaInternal_delEmptyText, "deletes Textobjects with empty value")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_ElvoniaInternal_delEmptyText, "deletes Textobjects with empty value")
        Me.CMD_ElvoniaInternal_delEmptyText.UseVisualStyleBackColor = True
        '
        'CMD_ElvoniaInternal_Text2FirstAtt
        '
        Me.CMD_ElvoniaInternal_Text2FirstAtt.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_ElvoniaInternal_Text2FirstAtt.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_ElvoniaInternal_Text2FirstAtt.Image = CType(resources.GetObject("CMD_ElvoniaInternal_Text2FirstAtt.Image"), System.Drawing.Image)
        Me.CMD_ElvoniaInternal_Text2FirstAtt.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_ElvoniaInternal_Text2FirstAtt.Location = New System.Drawing.Point(143, 64)
        Me.CMD_ElvoniaInternal_Text2FirstAtt.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_ElvoniaInternal_Text2FirstAtt.Name = "CMD_ElvoniaInternal_Text2FirstAtt"
        Me.CMD_ElvoniaInternal_Text2FirstAtt.Size = New System.Drawing.Size(22, 22)
        Me.CMD_ElvoniaInternal_Text2FirstAtt.TabIndex = 32
        Me.ToolTipMain.SetToolTip(Me.CMD_ElvoniaInternal_Text2FirstAtt, "Places the value of a text into the first attribute of a block")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_ElvoniaInternal_Text2FirstAtt, "Places the value of a text into the first attribute of a block")
        Me.CMD_ElvoniaInternal_Text2FirstAtt.UseVisualStyleBackColor = True
        '
        'CMD_ElvoniaInternal_AttAllRotate
        '
        Me.CMD_ElvoniaInternal_AttAllRotate.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_ElvoniaInternal_AttAllRotate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_ElvoniaInternal_AttAllRotate.Image = CType(resources.GetObject("CMD_ElvoniaInternal_AttAllRotate.Image"), System.Drawing.Image)
        Me.CMD_ElvoniaInternal_AttAllRotate.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_ElvoniaInternal_AttAllRotate.Location = New System.Drawing.Point(120, 64)
        Me.CMD_ElvoniaInternal_AttAllRotate.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_ElvoniaInternal_AttAllRotate.Name = "CMD_ElvoniaInternal_AttAllRotate"
        Me.CMD_ElvoniaInternal_AttAllRotate.Size = New System.Drawing.Size(22, 22)
        Me.CMD_ElvoniaInternal_AttAllRotate.TabIndex = 31
        Me.ToolTipMain.SetToolTip(Me.CMD_ElvoniaInternal_AttAllRotate, "Rotates all Attributes")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_ElvoniaInternal_AttAllRotate, "Rotates all Attributes")
        Me.CMD_ElvoniaInternal_AttAllRotate.UseVisualStyleBackColor = True
        '
        'CMD_ElvoniaInternal_AttAllMove
        '
        Me.CMD_ElvoniaInternal_AttAllMove.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_ElvoniaInternal_AttAllMove.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_ElvoniaInternal_AttAllMove.Image = CType(resources.GetObject("CMD_ElvoniaInternal_AttAllMove.Image"), System.Drawing.Image)
        Me.CMD_ElvoniaInternal_AttAllMove.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_ElvoniaInternal_AttAllMove.Location = New System.Drawing.Point(97, 64)
        Me.CMD_ElvoniaInternal_AttAllMove.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_ElvoniaInternal_AttAllMove.Name = "CMD_ElvoniaInternal_AttAllMove"
        Me.CMD_ElvoniaInternal_AttAllMove.Size = New System.Drawing.Size(22, 22)
        Me.CMD_ElvoniaInternal_AttAllMove.TabIndex = 30
        Me.ToolTipMain.SetToolTip(Me.CMD_ElvoniaInternal_AttAllMove, "Moves all Attributes")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_ElvoniaInternal_AttAllMove, "Moves all Attributes")
        Me.CMD_ElvoniaInternal_AttAllMove.UseVisualStyleBackColor = True
        '
        'CMD_ElvoniaInternal_AttSetWidth
        '
        Me.CMD_ElvoniaInternal_AttSetWidth.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_ElvoniaInternal_AttSetWidth.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_ElvoniaInternal_AttSetWidth.Image = CType(resources.GetObject("CMD_ElvoniaInternal_AttSetWidth.Image"), System.Drawing.Image)
        Me.CMD_ElvoniaInternal_AttSetWidth.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_ElvoniaInternal_AttSetWidth.Location = New System.Drawing.Point(74, 64)
        Me.CMD_ElvoniaInternal_AttSetWidth.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_ElvoniaInternal_AttSetWidth.Name = "CMD_ElvoniaInternal_AttSetWidth"
        Me.CMD_ElvoniaInternal_AttSetWidth.Size = New System.Drawing.Size(22, 22)
        Me.CMD_ElvoniaInternal_AttSetWidth.TabIndex = 29
        Me.ToolTipMain.SetToolTip(Me.CMD_ElvoniaInternal_AttSetWidth, "Change Attributes-TextWidthFactor")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_ElvoniaInternal_AttSetWidth, "Change Attributes-TextWidthFactor")
        Me.CMD_ElvoniaInternal_AttSetWidth.UseVisualStyleBackColor = True
        '
        'CMD_ElvoniaInternal_Att2Spia
        '
        Me.CMD_ElvoniaInternal_Att2Spia.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_ElvoniaInternal_Att2Spia.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_ElvoniaInternal_Att2Spia.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_ElvoniaInternal_Att2Spia.Image = CType(resources.GetObject("CMD_ElvoniaInternal_Att2Spia.Image"), System.Drawing.Image)
        Me.CMD_ElvoniaInternal_Att2Spia.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_ElvoniaInternal_Att2Spia.Location = New System.Drawing.Point(283, 89)
        Me.CMD_ElvoniaInternal_Att2Spia.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_ElvoniaInternal_Att2Spia.Name = "CMD_ElvoniaInternal_Att2Spia"
        Me.CMD_ElvoniaInternal_Att2Spia.Size = New System.Drawing.Size(22, 22)
        Me.CMD_ElvoniaInternal_Att2Spia.TabIndex = 28
        Me.ToolTipMain.SetToolTip(Me.CMD_ElvoniaInternal_Att2Spia, "Change AttributeStructure for SpiaExport")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_ElvoniaInternal_Att2Spia, "Change AttributeStructure for SpiaExport")
        Me.CMD_ElvoniaInternal_Att2Spia.UseVisualStyleBackColor = True
        '
        'CMD_ElvoniaInternal_AttExtEquipmentStart
        '
        Me.CMD_ElvoniaInternal_AttExtEquipmentStart.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_ElvoniaInternal_AttExtEquipmentStart.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_ElvoniaInternal_AttExtEquipmentStart.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_ElvoniaInternal_AttExtEquipmentStart.Image = CType(resources.GetObject("CMD_ElvoniaInternal_AttExtEquipmentStart.Image"), System.Drawing.Image)
        Me.CMD_ElvoniaInternal_AttExtEquipmentStart.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_ElvoniaInternal_AttExtEquipmentStart.Location = New System.Drawing.Point(260, 89)
        Me.CMD_ElvoniaInternal_AttExtEquipmentStart.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_ElvoniaInternal_AttExtEquipmentStart.Name = "CMD_ElvoniaInternal_AttExtEquipmentStart"
        Me.CMD_ElvoniaInternal_AttExtEquipmentStart.Size = New System.Drawing.Size(22, 22)
        Me.CMD_ElvoniaInternal_AttExtEquipmentStart.TabIndex = 27
        Me.ToolTipMain.SetToolTip(Me.CMD_ElvoniaInternal_AttExtEquipmentStart, "Extract Attributes from EquipmentBlocks")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_ElvoniaInternal_AttExtEquipmentStart, "Extract Attributes from EquipmentBlocks")
        Me.CMD_ElvoniaInternal_AttExtEquipmentStart.UseVisualStyleBackColor = True
        '
        'CMD_PlotFunctions_DirSelect
        '
        Me.CMD_PlotFunctions_DirSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_PlotFunctions_DirSelect.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_PlotFunctions_DirSelect.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_PlotFunctions_DirSelect.Image = CType(resources.GetObject("CMD_PlotFunctions_DirSelect.Image"), System.Drawing.Image)
        Me.CMD_PlotFunctions_DirSelect.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_PlotFunctions_DirSelect.Location = New System.Drawing.Point(278, 1)
        Me.CMD_PlotFunctions_DirSelect.Name = "CMD_PlotFunctions_DirSelect"
        Me.CMD_PlotFunctions_DirSelect.Size = New System.Drawing.Size(28, 21)
        Me.CMD_PlotFunctions_DirSelect.TabIndex = 30
        Me.ToolTipMain.SetToolTip(Me.CMD_PlotFunctions_DirSelect, "Select Directory")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_PlotFunctions_DirSelect, "Select Directory")
        Me.CMD_PlotFunctions_DirSelect.UseVisualStyleBackColor = True
        '
        'CMD_PlotFunctions_EXEC
        '
        Me.CMD_PlotFunctions_EXEC.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_PlotFunctions_EXEC.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_PlotFunctions_EXEC.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_PlotFunctions_EXEC.Image = CType(resources.GetObject("CMD_PlotFunctions_EXEC.Image"), System.Drawing.Image)
        Me.CMD_PlotFunctions_EXEC.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_PlotFunctions_EXEC.Location = New System.Drawing.Point(76, 3)
        Me.CMD_PlotFunctions_EXEC.Name = "CMD_PlotFunctions_EXEC"
        Me.CMD_PlotFunctions_EXEC.Size = New System.Drawing.Size(29, 32)
        Me.CMD_PlotFunctions_EXEC.TabIndex = 30
        Me.ToolTipMain.SetToolTip(Me.CMD_PlotFunctions_EXEC, "Print/plot document(s)")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_PlotFunctions_EXEC, "Print/plot document(s)")
        Me.CMD_PlotFunctions_EXEC.UseVisualStyleBackColor = True
        '
        'CMD_RescaleAttributes_EXEC
        '
        Me.CMD_RescaleAttributes_EXEC.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_RescaleAttributes_EXEC.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_RescaleAttributes_EXEC.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_RescaleAttributes_EXEC.Image = CType(resources.GetObject("CMD_RescaleAttributes_EXEC.Image"), System.Drawing.Image)
        Me.CMD_RescaleAttributes_EXEC.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_RescaleAttributes_EXEC.Location = New System.Drawing.Point(278, 19)
        Me.CMD_RescaleAttributes_EXEC.Margin = New System.Windows.Forms.Padding(0)
        Me.CMD_RescaleAttributes_EXEC.Name = "CMD_RescaleAttributes_EXEC"
        Me.CMD_RescaleAttributes_EXEC.Size = New System.Drawing.Size(29, 32)
        Me.CMD_RescaleAttributes_EXEC.TabIndex = 29
        Me.ToolTipMain.SetToolTip(Me.CMD_RescaleAttributes_EXEC, "Rescale Attributes")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_RescaleAttributes_EXEC, "Rescale Attributes")
        Me.CMD_RescaleAttributes_EXEC.UseVisualStyleBackColor = True
        '
        'CMD_ElvoniaInternal_ExtendLineToSymbol
        '
        Me.CMD_ElvoniaInternal_ExtendLineToSymbol.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_ElvoniaInternal_ExtendLineToSymbol.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_ElvoniaInternal_ExtendLineToSymbol.Image = CType(resources.GetObject("CMD_ElvoniaInternal_ExtendLineToSymbol.Image"), System.Drawing.Image)
        Me.CMD_ElvoniaInternal_ExtendLineToSymbol.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_ElvoniaInternal_ExtendLineToSymbol.Location = New System.Drawing.Point(97, 89)
        Me.CMD_ElvoniaInternal_ExtendLineToSymbol.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_ElvoniaInternal_ExtendLineToSymbol.Name = "CMD_ElvoniaInternal_ExtendLineToSymbol"
        Me.CMD_ElvoniaInternal_ExtendLineToSymbol.Size = New System.Drawing.Size(22, 22)
        Me.CMD_ElvoniaInternal_ExtendLineToSymbol.TabIndex = 41
        Me.ToolTipMain.SetToolTip(Me.CMD_ElvoniaInternal_ExtendLineToSymbol, "Extends lines not reaching the symbol")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_ElvoniaInternal_ExtendLineToSymbol, "Extends lines not reaching the symbol")
        Me.CMD_ElvoniaInternal_ExtendLineToSymbol.UseVisualStyleBackColor = True
        '
        'CMD_AttVisibleON
        '
        Me.CMD_AttVisibleON.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_AttVisibleON.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_AttVisibleON.Image = CType(resources.GetObject("CMD_AttVisibleON.Image"), System.Drawing.Image)
        Me.CMD_AttVisibleON.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_AttVisibleON.Location = New System.Drawing.Point(148, 37)
        Me.CMD_AttVisibleON.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_AttVisibleON.Name = "CMD_AttVisibleON"
        Me.CMD_AttVisibleON.Size = New System.Drawing.Size(25, 20)
        Me.CMD_AttVisibleON.TabIndex = 31
        Me.ToolTipMain.SetToolTip(Me.CMD_AttVisibleON, "Switch visibility of attributes to ON")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_AttVisibleON, "Select blockreference to turn attributes-visibility to on")
        Me.CMD_AttVisibleON.UseVisualStyleBackColor = True
        '
        'CMD_AttVisibleOFF
        '
        Me.CMD_AttVisibleOFF.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_AttVisibleOFF.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_AttVisibleOFF.Image = CType(resources.GetObject("CMD_AttVisibleOFF.Image"), System.Drawing.Image)
        Me.CMD_AttVisibleOFF.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_AttVisibleOFF.Location = New System.Drawing.Point(148, 19)
        Me.CMD_AttVisibleOFF.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_AttVisibleOFF.Name = "CMD_AttVisibleOFF"
        Me.CMD_AttVisibleOFF.Size = New System.Drawing.Size(25, 17)
        Me.CMD_AttVisibleOFF.TabIndex = 32
        Me.ToolTipMain.SetToolTip(Me.CMD_AttVisibleOFF, "Switch visibility of attributes to OFF")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_AttVisibleOFF, "Select attributes to turn off the visibility")
        Me.CMD_AttVisibleOFF.UseVisualStyleBackColor = True
        '
        'CMD_XRefBordersVisibleOFF
        '
        Me.CMD_XRefBordersVisibleOFF.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_XRefBordersVisibleOFF.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_XRefBordersVisibleOFF.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_XRefBordersVisibleOFF.Image = CType(resources.GetObject("CMD_XRefBordersVisibleOFF.Image"), System.Drawing.Image)
        Me.CMD_XRefBordersVisibleOFF.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_XRefBordersVisibleOFF.Location = New System.Drawing.Point(214, 19)
        Me.CMD_XRefBordersVisibleOFF.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_XRefBordersVisibleOFF.Name = "CMD_XRefBordersVisibleOFF"
        Me.CMD_XRefBordersVisibleOFF.Size = New System.Drawing.Size(25, 17)
        Me.CMD_XRefBordersVisibleOFF.TabIndex = 33
        Me.ToolTipMain.SetToolTip(Me.CMD_XRefBordersVisibleOFF, "Switch visibility of attributes to OFF")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_XRefBordersVisibleOFF, "Select attributes to turn off the visibility")
        Me.CMD_XRefBordersVisibleOFF.UseVisualStyleBackColor = True
        '
        'CMD_XRefBordersVisibleON
        '
        Me.CMD_XRefBordersVisibleON.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_XRefBordersVisibleON.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_XRefBordersVisibleON.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_XRefBordersVisibleON.Image = CType(resources.GetObject("CMD_XRefBordersVisibleON.Image"), System.Drawing.Image)
        Me.CMD_XRefBordersVisibleON.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_XRefBordersVisibleON.Location = New System.Drawing.Point(214, 37)
        Me.CMD_XRefBordersVisibleON.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_XRefBordersVisibleON.Name = "CMD_XRefBordersVisibleON"
        Me.CMD_XRefBordersVisibleON.Size = New System.Drawing.Size(25, 20)
        Me.CMD_XRefBordersVisibleON.TabIndex = 34
        Me.ToolTipMain.SetToolTip(Me.CMD_XRefBordersVisibleON, "Switch visibility of attributes to ON")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_XRefBordersVisibleON, "Select blockreference to turn attributes-visibility to on")
        Me.CMD_XRefBordersVisibleON.UseVisualStyleBackColor = True
        '
        'CMD_LayerStrukturDialog
        '
        Me.CMD_LayerStrukturDialog.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_LayerStrukturDialog.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_LayerStrukturDialog.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_LayerStrukturDialog.Image = CType(resources.GetObject("CMD_LayerStrukturDialog.Image"), System.Drawing.Image)
        Me.CMD_LayerStrukturDialog.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_LayerStrukturDialog.Location = New System.Drawing.Point(273, 19)
        Me.CMD_LayerStrukturDialog.Name = "CMD_LayerStrukturDialog"
        Me.CMD_LayerStrukturDialog.Size = New System.Drawing.Size(32, 38)
        Me.CMD_LayerStrukturDialog.TabIndex = 35
        Me.ToolTipMain.SetToolTip(Me.CMD_LayerStrukturDialog, "Start TORTERIO_LayerStructurDialog")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_LayerStrukturDialog, "Start TORTERIO_LayerStructurDialog")
        Me.CMD_LayerStrukturDialog.UseVisualStyleBackColor = True
        '
        'CMD_XRefLayerColorDialog
        '
        Me.CMD_XRefLayerColorDialog.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_XRefLayerColorDialog.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_XRefLayerColorDialog.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_XRefLayerColorDialog.Image = CType(resources.GetObject("CMD_XRefLayerColorDialog.Image"), System.Drawing.Image)
        Me.CMD_XRefLayerColorDialog.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_XRefLayerColorDialog.Location = New System.Drawing.Point(240, 19)
        Me.CMD_XRefLayerColorDialog.Name = "CMD_XRefLayerColorDialog"
        Me.CMD_XRefLayerColorDialog.Size = New System.Drawing.Size(32, 38)
        Me.CMD_XRefLayerColorDialog.TabIndex = 36
        Me.ToolTipMain.SetToolTip(Me.CMD_XRefLayerColorDialog, "Start XRef-ColorDialog")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_XRefLayerColorDialog, "Start XRef-ColorDialog")
        Me.CMD_XRefLayerColorDialog.UseVisualStyleBackColor = True
        '
        'CMD_ElvoniaInternal_BlockDefUpdate
        '
        Me.CMD_ElvoniaInternal_BlockDefUpdate.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_ElvoniaInternal_BlockDefUpdate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_ElvoniaInternal_BlockDefUpdate.Image = CType(resources.GetObject("CMD_ElvoniaInternal_BlockDefUpdate.Image"), System.Drawing.Image)
        Me.CMD_ElvoniaInternal_BlockDefUpdate.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_ElvoniaInternal_BlockDefUpdate.Location = New System.Drawing.Point(189, 89)
        Me.CMD_ElvoniaInternal_BlockDefUpdate.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_ElvoniaInternal_BlockDefUpdate.Name = "CMD_ElvoniaInternal_BlockDefUpdate"
        Me.CMD_ElvoniaInternal_BlockDefUpdate.Size = New System.Drawing.Size(22, 22)
        Me.CMD_ElvoniaInternal_BlockDefUpdate.TabIndex = 49
        Me.ToolTipMain.SetToolTip(Me.CMD_ElvoniaInternal_BlockDefUpdate, "Update blockdefinition in drawing")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_ElvoniaInternal_BlockDefUpdate, "Update blockdefinition in drawing")
        Me.CMD_ElvoniaInternal_BlockDefUpdate.UseVisualStyleBackColor = True
        '
        'CMD_PDS_Import
        '
        Me.CMD_PDS_Import.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_PDS_Import.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_PDS_Import.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_PDS_Import.Image = CType(resources.GetObject("CMD_PDS_Import.Image"), System.Drawing.Image)
        Me.CMD_PDS_Import.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_PDS_Import.Location = New System.Drawing.Point(179, 86)
        Me.CMD_PDS_Import.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_PDS_Import.Name = "CMD_PDS_Import"
        Me.CMD_PDS_Import.Size = New System.Drawing.Size(125, 22)
        Me.CMD_PDS_Import.TabIndex = 52
        Me.ToolTipMain.SetToolTip(Me.CMD_PDS_Import, "Converts drawings from PDS to Symbolica-Structure")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_PDS_Import, "Converts drawings from PDS to Symbolica-Structure")
        Me.CMD_PDS_Import.UseVisualStyleBackColor = True
        '
        'CMD_PdsImport_DirectorySourceSelect
        '
        Me.CMD_PdsImport_DirectorySourceSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_PdsImport_DirectorySourceSelect.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_PdsImport_DirectorySourceSelect.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_PdsImport_DirectorySourceSelect.Image = CType(resources.GetObject("CMD_PdsImport_DirectorySourceSelect.Image"), System.Drawing.Image)
        Me.CMD_PdsImport_DirectorySourceSelect.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_PdsImport_DirectorySourceSelect.Location = New System.Drawing.Point(276, 20)
        Me.CMD_PdsImport_DirectorySourceSelect.Name = "CMD_PdsImport_DirectorySourceSelect"
        Me.CMD_PdsImport_DirectorySourceSelect.Size = New System.Drawing.Size(28, 21)
        Me.CMD_PdsImport_DirectorySourceSelect.TabIndex = 55
        Me.ToolTipMain.SetToolTip(Me.CMD_PdsImport_DirectorySourceSelect, "Select Directory")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_PdsImport_DirectorySourceSelect, "Select Directory")
        Me.CMD_PdsImport_DirectorySourceSelect.UseVisualStyleBackColor = True
        '
        'TXT_PdsImport_DirectorySource
        '
        Me.TXT_PdsImport_DirectorySource.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXT_PdsImport_DirectorySource.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_PdsImport_DirectorySource.Location = New System.Drawing.Point(113, 20)
        Me.TXT_PdsImport_DirectorySource.Margin = New System.Windows.Forms.Padding(1)
        Me.TXT_PdsImport_DirectorySource.Name = "TXT_PdsImport_DirectorySource"
        Me.TXT_PdsImport_DirectorySource.Size = New System.Drawing.Size(161, 20)
        Me.TXT_PdsImport_DirectorySource.TabIndex = 53
        Me.TXT_PdsImport_DirectorySource.Text = "C:\"
        Me.ToolTipSubInfo.SetToolTip(Me.TXT_PdsImport_DirectorySource, "Directory, where the drawing-files from PDS are placed" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "and have to be imported.")
        Me.ToolTipMain.SetToolTip(Me.TXT_PdsImport_DirectorySource, "Directory of files to import")
        '
        'CMD_PdsImport_DirectoryDestSelect
        '
        Me.CMD_PdsImport_DirectoryDestSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_PdsImport_DirectoryDestSelect.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_PdsImport_DirectoryDestSelect.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_PdsImport_DirectoryDestSelect.Image = CType(resources.GetObject("CMD_PdsImport_DirectoryDestSelect.Image"), System.Drawing.Image)
        Me.CMD_PdsImport_DirectoryDestSelect.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_PdsImport_DirectoryDestSelect.Location = New System.Drawing.Point(276, 42)
        Me.CMD_PdsImport_DirectoryDestSelect.Name = "CMD_PdsImport_DirectoryDestSelect"
        Me.CMD_PdsImport_DirectoryDestSelect.Size = New System.Drawing.Size(28, 21)
        Me.CMD_PdsImport_DirectoryDestSelect.TabIndex = 58
        Me.ToolTipMain.SetToolTip(Me.CMD_PdsImport_DirectoryDestSelect, "Select Directory")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_PdsImport_DirectoryDestSelect, "Select Directory")
        Me.CMD_PdsImport_DirectoryDestSelect.UseVisualStyleBackColor = True
        '
        'TXT_PdsImport_DirectoryDest
        '
        Me.TXT_PdsImport_DirectoryDest.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXT_PdsImport_DirectoryDest.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_PdsImport_DirectoryDest.Location = New System.Drawing.Point(113, 42)
        Me.TXT_PdsImport_DirectoryDest.Margin = New System.Windows.Forms.Padding(1)
        Me.TXT_PdsImport_DirectoryDest.Name = "TXT_PdsImport_DirectoryDest"
        Me.TXT_PdsImport_DirectoryDest.Size = New System.Drawing.Size(161, 20)
        Me.TXT_PdsImport_DirectoryDest.TabIndex = 56
        Me.TXT_PdsImport_DirectoryDest.Text = "C:\"
        Me.ToolTipSubInfo.SetToolTip(Me.TXT_PdsImport_DirectoryDest, "Directory, where the drawing-files are saved after" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "the PDS-import/conversion has completed" & _
                ".")
        Me.ToolTipMain.SetToolTip(Me.TXT_PdsImport_DirectoryDest, "Directory where files are saved")
        '
        'CHK_PdsImport_CurrentFileOnly
        '
        Me.CHK_PdsImport_CurrentFileOnly.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CHK_PdsImport_CurrentFileOnly.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CHK_PdsImport_CurrentFileOnly.Location = New System.Drawing.Point(52, 86)
        Me.CHK_PdsImport_CurrentFileOnly.Name = "CHK_PdsImport_CurrentFileOnly"
        Me.CHK_PdsImport_CurrentFileOnly.Size = New System.Drawing.Size(130, 22)
        Me.CHK_PdsImport_CurrentFileOnly.TabIndex = 59
        Me.CHK_PdsImport_CurrentFileOnly.Text = "CurrentFile only"
        Me.ToolTipMain.SetToolTip(Me.CHK_PdsImport_CurrentFileOnly, "Import current file only")
        Me.ToolTipSubInfo.SetToolTip(Me.CHK_PdsImport_CurrentFileOnly, "if checked only the current opened dwg will be imported" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "if not checked, all files with" & _
                "in the 'import-from' path will be" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "imported and saved to the path 'save to'.")
        Me.CHK_PdsImport_CurrentFileOnly.UseVisualStyleBackColor = True
        '
        'COMB_PdsImport_Type
        '
        Me.COMB_PdsImport_Type.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.COMB_PdsImport_Type.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.COMB_PdsImport_Type.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.COMB_PdsImport_Type.FormattingEnabled = True
        Me.COMB_PdsImport_Type.Items.AddRange(New Object() {"PDS", "PDS (Dimension erase)", "Smartplant Isometrics (ISketch)", "Smartplant Isometrics PROJECTS (PDF only)", "ISO-Apparate", "SmartSketch_3D"})
        Me.COMB_PdsImport_Type.Location = New System.Drawing.Point(0, -1)
        Me.COMB_PdsImport_Type.Name = "COMB_PdsImport_Type"
        Me.COMB_PdsImport_Type.Size = New System.Drawing.Size(190, 21)
        Me.COMB_PdsImport_Type.TabIndex = 0
        Me.ToolTipSubInfo.SetToolTip(Me.COMB_PdsImport_Type, "Choose plotter for print/plot")
        Me.ToolTipMain.SetToolTip(Me.COMB_PdsImport_Type, "Select plotter for print/plot")
        '
        'CMD_TransferANLCODEtoSymbols
        '
        Me.CMD_TransferANLCODEtoSymbols.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_TransferANLCODEtoSymbols.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_TransferANLCODEtoSymbols.Image = CType(resources.GetObject("CMD_TransferANLCODEtoSymbols.Image"), System.Drawing.Image)
        Me.CMD_TransferANLCODEtoSymbols.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_TransferANLCODEtoSymbols.Location = New System.Drawing.Point(2, 19)
        Me.CMD_TransferANLCODEtoSymbols.Name = "CMD_TransferANLCODEtoSymbols"
        Me.CMD_TransferANLCODEtoSymbols.Size = New System.Drawing.Size(32, 21)
        Me.CMD_TransferANLCODEtoSymbols.TabIndex = 62
        Me.ToolTipMain.SetToolTip(Me.CMD_TransferANLCODEtoSymbols, "Transfer ANLCODE to Symbols")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_TransferANLCODEtoSymbols, "For Symbols containing the Attributes PLANTCODE or PLANTMEMBER this" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "function fills the Attributes" & _
                " with the content of the TitleBlock (ANLCODE)")
        Me.CMD_TransferANLCODEtoSymbols.UseVisualStyleBackColor = True
        '
        'CMD_TransferCODETYPEtoSymbols
        '
        Me.CMD_TransferCODETYPEtoSymbols.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_TransferCODETYPEtoSymbols.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_TransferCODETYPEtoSymbols.Image = CType(resources.GetObject("CMD_TransferCODETYPEtoSymbols.Image"), System.Drawing.Image)
        Me.CMD_TransferCODETYPEtoSymbols.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_TransferCODETYPEtoSymbols.Location = New System.Drawing.Point(35, 19)
        Me.CMD_TransferCODETYPEtoSymbols.Name = "CMD_TransferCODETYPEtoSymbols"
        Me.CMD_TransferCODETYPEtoSymbols.Size = New System.Drawing.Size(32, 21)
        Me.CMD_TransferCODETYPEtoSymbols.TabIndex = 66
        Me.ToolTipMain.SetToolTip(Me.CMD_TransferCODETYPEtoSymbols, "Transfer NORM (0 or 1) to Symbols")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_TransferCODETYPEtoSymbols, "Global change of TAG_NUMMER_NORM between old and new labeling," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "setting can be 0 or 1")
        Me.CMD_TransferCODETYPEtoSymbols.UseVisualStyleBackColor = True
        '
        'CMD_HCLayoutCreate
        '
        Me.CMD_HCLayoutCreate.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_HCLayoutCreate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_HCLayoutCreate.Image = CType(resources.GetObject("CMD_HCLayoutCreate.Image"), System.Drawing.Image)
        Me.CMD_HCLayoutCreate.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CMD_HCLayoutCreate.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_HCLayoutCreate.Location = New System.Drawing.Point(48, 20)
        Me.CMD_HCLayoutCreate.Name = "CMD_HCLayoutCreate"
        Me.CMD_HCLayoutCreate.Size = New System.Drawing.Size(34, 38)
        Me.CMD_HCLayoutCreate.TabIndex = 67
        Me.ToolTipMain.SetToolTip(Me.CMD_HCLayoutCreate, "Insert Block for Heat Tracing")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_HCLayoutCreate, "Insert Block for Heat Tracing")
        Me.CMD_HCLayoutCreate.UseVisualStyleBackColor = True
        '
        'CMD_HCBlockInsert_HCStart
        '
        Me.CMD_HCBlockInsert_HCStart.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_HCBlockInsert_HCStart.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_HCBlockInsert_HCStart.Image = CType(resources.GetObject("CMD_HCBlockInsert_HCStart.Image"), System.Drawing.Image)
        Me.CMD_HCBlockInsert_HCStart.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_HCBlockInsert_HCStart.Location = New System.Drawing.Point(83, 20)
        Me.CMD_HCBlockInsert_HCStart.Name = "CMD_HCBlockInsert_HCStart"
        Me.CMD_HCBlockInsert_HCStart.Size = New System.Drawing.Size(32, 20)
        Me.CMD_HCBlockInsert_HCStart.TabIndex = 71
        Me.ToolTipMain.SetToolTip(Me.CMD_HCBlockInsert_HCStart, "Transfer ANLCODE to Symbols")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_HCBlockInsert_HCStart, "For Symbols containing the Attributes PLANTCODE or PLANTMEMBER this" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "function fills the Attributes" & _
                " with the content of the TitleBlock (ANLCODE)")
        Me.CMD_HCBlockInsert_HCStart.UseVisualStyleBackColor = True
        '
        'CMD_HCBlockInsert_HCDivDescription
        '
        Me.CMD_HCBlockInsert_HCDivDescription.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_HCBlockInsert_HCDivDescription.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_HCBlockInsert_HCDivDescription.Image = CType(resources.GetObject("CMD_HCBlockInsert_HCDivDescription.Image"), System.Drawing.Image)
        Me.CMD_HCBlockInsert_HCDivDescription.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_HCBlockInsert_HCDivDescription.Location = New System.Drawing.Point(116, 20)
        Me.CMD_HCBlockInsert_HCDivDescription.Name = "CMD_HCBlockInsert_HCDivDescription"
        Me.CMD_HCBlockInsert_HCDivDescription.Size = New System.Drawing.Size(32, 20)
        Me.CMD_HCBlockInsert_HCDivDescription.TabIndex = 72
        Me.ToolTipMain.SetToolTip(Me.CMD_HCBlockInsert_HCDivDescription, "Transfer ANLCODE to Symbols")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_HCBlockInsert_HCDivDescription, "For Symbols containing the Attributes PLANTCODE or PLANTMEMBER this" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "function fills the Attributes" & _
                " with the content of the TitleBlock (ANLCODE)")
        Me.CMD_HCBlockInsert_HCDivDescription.UseVisualStyleBackColor = True
        '
        'CMD_HCBlockInsert_HCEnd
        '
        Me.CMD_HCBlockInsert_HCEnd.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_HCBlockInsert_HCEnd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_HCBlockInsert_HCEnd.Image = CType(resources.GetObject("CMD_HCBlockInsert_HCEnd.Image"), System.Drawing.Image)
        Me.CMD_HCBlockInsert_HCEnd.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_HCBlockInsert_HCEnd.Location = New System.Drawing.Point(149, 20)
        Me.CMD_HCBlockInsert_HCEnd.Name = "CMD_HCBlockInsert_HCEnd"
        Me.CMD_HCBlockInsert_HCEnd.Size = New System.Drawing.Size(32, 20)
        Me.CMD_HCBlockInsert_HCEnd.TabIndex = 73
        Me.ToolTipMain.SetToolTip(Me.CMD_HCBlockInsert_HCEnd, "Transfer ANLCODE to Symbols")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_HCBlockInsert_HCEnd, "For Symbols containing the Attributes PLANTCODE or PLANTMEMBER this" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "function fills the Attributes" & _
                " with the content of the TitleBlock (ANLCODE)")
        Me.CMD_HCBlockInsert_HCEnd.UseVisualStyleBackColor = True
        '
        'CMD_HCBlockInsert_HCPLine
        '
        Me.CMD_HCBlockInsert_HCPLine.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_HCBlockInsert_HCPLine.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_HCBlockInsert_HCPLine.Image = CType(resources.GetObject("CMD_HCBlockInsert_HCPLine.Image"), System.Drawing.Image)
        Me.CMD_HCBlockInsert_HCPLine.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_HCBlockInsert_HCPLine.Location = New System.Drawing.Point(83, 41)
        Me.CMD_HCBlockInsert_HCPLine.Name = "CMD_HCBlockInsert_HCPLine"
        Me.CMD_HCBlockInsert_HCPLine.Size = New System.Drawing.Size(98, 17)
        Me.CMD_HCBlockInsert_HCPLine.TabIndex = 74
        Me.ToolTipMain.SetToolTip(Me.CMD_HCBlockInsert_HCPLine, "Transfer ANLCODE to Symbols")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_HCBlockInsert_HCPLine, "For Symbols containing the Attributes PLANTCODE or PLANTMEMBER this" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "function fills the Attributes" & _
                " with the content of the TitleBlock (ANLCODE)")
        Me.CMD_HCBlockInsert_HCPLine.UseVisualStyleBackColor = True
        '
        'CMD_HCPrint
        '
        Me.CMD_HCPrint.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_HCPrint.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_HCPrint.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_HCPrint.Image = CType(resources.GetObject("CMD_HCPrint.Image"), System.Drawing.Image)
        Me.CMD_HCPrint.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_HCPrint.Location = New System.Drawing.Point(276, 20)
        Me.CMD_HCPrint.Name = "CMD_HCPrint"
        Me.CMD_HCPrint.Size = New System.Drawing.Size(29, 38)
        Me.CMD_HCPrint.TabIndex = 75
        Me.ToolTipMain.SetToolTip(Me.CMD_HCPrint, "Print/plot document(s)")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_HCPrint, "Print/plot document(s)")
        Me.CMD_HCPrint.UseVisualStyleBackColor = True
        '
        'CMD_ElvoniaInternal_WinGuardPrep
        '
        Me.CMD_ElvoniaInternal_WinGuardPrep.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_ElvoniaInternal_WinGuardPrep.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_ElvoniaInternal_WinGuardPrep.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_ElvoniaInternal_WinGuardPrep.Image = CType(resources.GetObject("CMD_ElvoniaInternal_WinGuardPrep.Image"), System.Drawing.Image)
        Me.CMD_ElvoniaInternal_WinGuardPrep.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_ElvoniaInternal_WinGuardPrep.Location = New System.Drawing.Point(260, 19)
        Me.CMD_ElvoniaInternal_WinGuardPrep.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_ElvoniaInternal_WinGuardPrep.Name = "CMD_ElvoniaInternal_WinGuardPrep"
        Me.CMD_ElvoniaInternal_WinGuardPrep.Size = New System.Drawing.Size(22, 22)
        Me.CMD_ElvoniaInternal_WinGuardPrep.TabIndex = 50
        Me.ToolTipMain.SetToolTip(Me.CMD_ElvoniaInternal_WinGuardPrep, "Prepares Drawing (PrepWinGuard)")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_ElvoniaInternal_WinGuardPrep, "Prepares Drawing (PrepWinGuard)")
        Me.CMD_ElvoniaInternal_WinGuardPrep.UseVisualStyleBackColor = True
        '
        'CMD_ElvoniaInternal_WinGuardPrepBatch
        '
        Me.CMD_ElvoniaInternal_WinGuardPrepBatch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_ElvoniaInternal_WinGuardPrepBatch.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_ElvoniaInternal_WinGuardPrepBatch.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_ElvoniaInternal_WinGuardPrepBatch.Image = CType(resources.GetObject("CMD_ElvoniaInternal_WinGuardPrepBatch.Image"), System.Drawing.Image)
        Me.CMD_ElvoniaInternal_WinGuardPrepBatch.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CMD_ElvoniaInternal_WinGuardPrepBatch.Location = New System.Drawing.Point(283, 19)
        Me.CMD_ElvoniaInternal_WinGuardPrepBatch.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_ElvoniaInternal_WinGuardPrepBatch.Name = "CMD_ElvoniaInternal_WinGuardPrepBatch"
        Me.CMD_ElvoniaInternal_WinGuardPrepBatch.Size = New System.Drawing.Size(22, 22)
        Me.CMD_ElvoniaInternal_WinGuardPrepBatch.TabIndex = 51
        Me.ToolTipMain.SetToolTip(Me.CMD_ElvoniaInternal_WinGuardPrepBatch, "Prepares Drawing (PrepWinGuard) via batch-mode")
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_ElvoniaInternal_WinGuardPrepBatch, "Prepares Drawing (PrepWinGuard) via batch-mode")
        Me.CMD_ElvoniaInternal_WinGuardPrepBatch.UseVisualStyleBackColor = True
        '
        'PAN_PlotFunctions_PlotterList
        '
        Me.PAN_PlotFunctions_PlotterList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PAN_PlotFunctions_PlotterList.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PAN_PlotFunctions_PlotterList.Controls.Add(Me.COMB_PlotFunctions_PlotterList)
        Me.PAN_PlotFunctions_PlotterList.Location = New System.Drawing.Point(75, 1)
        Me.PAN_PlotFunctions_PlotterList.Name = "PAN_PlotFunctions_PlotterList"
        Me.PAN_PlotFunctions_PlotterList.Size = New System.Drawing.Size(126, 20)
        Me.PAN_PlotFunctions_PlotterList.TabIndex = 21
        '
        'PAN_PlotFunctions_PaperSizeList
        '
        Me.PAN_PlotFunctions_PaperSizeList.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PAN_PlotFunctions_PaperSizeList.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PAN_PlotFunctions_PaperSizeList.Controls.Add(Me.COMB_PlotFunctions_PaperSizeList)
        Me.PAN_PlotFunctions_PaperSizeList.Location = New System.Drawing.Point(203, 1)
        Me.PAN_PlotFunctions_PaperSizeList.Name = "PAN_PlotFunctions_PaperSizeList"
        Me.PAN_PlotFunctions_PaperSizeList.Size = New System.Drawing.Size(103, 20)
        Me.PAN_PlotFunctions_PaperSizeList.TabIndex = 22
        '
        'PAN_PlotFunctions_TiffSizeList
        '
        Me.PAN_PlotFunctions_TiffSizeList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PAN_PlotFunctions_TiffSizeList.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PAN_PlotFunctions_TiffSizeList.Controls.Add(Me.COMB_PlotFunctions_TiffSizeList)
        Me.PAN_PlotFunctions_TiffSizeList.Location = New System.Drawing.Point(75, 1)
        Me.PAN_PlotFunctions_TiffSizeList.Name = "PAN_PlotFunctions_TiffSizeList"
        Me.PAN_PlotFunctions_TiffSizeList.Size = New System.Drawing.Size(231, 20)
        Me.PAN_PlotFunctions_TiffSizeList.TabIndex = 23
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 59)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(310, 5)
        Me.Panel1.TabIndex = 22
        '
        'PAN_RescaleAttributes
        '
        Me.PAN_RescaleAttributes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PAN_RescaleAttributes.Controls.Add(Me.CMD_RescaleAttributes_EXEC)
        Me.PAN_RescaleAttributes.Controls.Add(Me.TXT_RescaleAttributes_ScaleFactor)
        Me.PAN_RescaleAttributes.Controls.Add(Me.L_RescaleAttributes)
        Me.PAN_RescaleAttributes.Controls.Add(Me.L_RescaleAttributes_NewScaleFactor)
        Me.PAN_RescaleAttributes.Controls.Add(Me.CHK_RescaleAttributes_ScaleAttPos)
        Me.PAN_RescaleAttributes.Controls.Add(Me.CHK_RescaleAttributes_SetTextWidth)
        Me.PAN_RescaleAttributes.Dock = System.Windows.Forms.DockStyle.Top
        Me.PAN_RescaleAttributes.Location = New System.Drawing.Point(0, 64)
        Me.PAN_RescaleAttributes.Name = "PAN_RescaleAttributes"
        Me.PAN_RescaleAttributes.Size = New System.Drawing.Size(310, 54)
        Me.PAN_RescaleAttributes.TabIndex = 23
        '
        'L_RescaleAttributes
        '
        Me.L_RescaleAttributes.BackColor = System.Drawing.SystemColors.ControlDark
        Me.L_RescaleAttributes.Dock = System.Windows.Forms.DockStyle.Top
        Me.L_RescaleAttributes.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.L_RescaleAttributes.ForeColor = System.Drawing.SystemColors.InactiveBorder
        Me.L_RescaleAttributes.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.L_RescaleAttributes.Location = New System.Drawing.Point(0, 0)
        Me.L_RescaleAttributes.Margin = New System.Windows.Forms.Padding(0)
        Me.L_RescaleAttributes.Name = "L_RescaleAttributes"
        Me.L_RescaleAttributes.Size = New System.Drawing.Size(308, 18)
        Me.L_RescaleAttributes.TabIndex = 22
        Me.L_RescaleAttributes.Text = "Rescale Attributes"
        '
        'L_RescaleAttributes_NewScaleFactor
        '
        Me.L_RescaleAttributes_NewScaleFactor.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.L_RescaleAttributes_NewScaleFactor.Location = New System.Drawing.Point(1, 22)
        Me.L_RescaleAttributes_NewScaleFactor.Name = "L_RescaleAttributes_NewScaleFactor"
        Me.L_RescaleAttributes_NewScaleFactor.Size = New System.Drawing.Size(98, 17)
        Me.L_RescaleAttributes_NewScaleFactor.TabIndex = 26
        Me.L_RescaleAttributes_NewScaleFactor.Text = "New ScaleFactor:"
        '
        'Panel3
        '
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 118)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(310, 5)
        Me.Panel3.TabIndex = 24
        '
        'PAN_PlotFunctions
        '
        Me.PAN_PlotFunctions.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PAN_PlotFunctions.Controls.Add(Me.PAN_PlotFunctions_TiffSelect)
        Me.PAN_PlotFunctions.Controls.Add(Me.PAN_PlotFunctions_PlotterSelect)
        Me.PAN_PlotFunctions.Controls.Add(Me.PAN_PlotFunctions_DirSelect)
        Me.PAN_PlotFunctions.Controls.Add(Me.PAN_PlotFunctions_Main)
        Me.PAN_PlotFunctions.Controls.Add(Me.L_ScaledPrintPlot)
        Me.PAN_PlotFunctions.Dock = System.Windows.Forms.DockStyle.Top
        Me.PAN_PlotFunctions.Location = New System.Drawing.Point(0, 123)
        Me.PAN_PlotFunctions.Name = "PAN_PlotFunctions"
        Me.PAN_PlotFunctions.Size = New System.Drawing.Size(310, 127)
        Me.PAN_PlotFunctions.TabIndex = 25
        '
        'PAN_PlotFunctions_TiffSelect
        '
        Me.PAN_PlotFunctions_TiffSelect.Controls.Add(Me.PAN_PlotFunctions_TiffSizeList)
        Me.PAN_PlotFunctions_TiffSelect.Controls.Add(Me.Label8)
        Me.PAN_PlotFunctions_TiffSelect.Dock = System.Windows.Forms.DockStyle.Top
        Me.PAN_PlotFunctions_TiffSelect.Location = New System.Drawing.Point(0, 102)
        Me.PAN_PlotFunctions_TiffSelect.Name = "PAN_PlotFunctions_TiffSelect"
        Me.PAN_PlotFunctions_TiffSelect.Size = New System.Drawing.Size(308, 23)
        Me.PAN_PlotFunctions_TiffSelect.TabIndex = 29
        '
        'Label8
        '
        Me.Label8.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label8.Location = New System.Drawing.Point(1, 3)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(98, 17)
        Me.Label8.TabIndex = 31
        Me.Label8.Text = "TIFF-Format:"
        '
        'PAN_PlotFunctions_PlotterSelect
        '
        Me.PAN_PlotFunctions_PlotterSelect.Controls.Add(Me.PAN_PlotFunctions_PlotterList)
        Me.PAN_PlotFunctions_PlotterSelect.Controls.Add(Me.PAN_PlotFunctions_PaperSizeList)
        Me.PAN_PlotFunctions_PlotterSelect.Controls.Add(Me.L_PrintPlot_Plotter)
        Me.PAN_PlotFunctions_PlotterSelect.Dock = System.Windows.Forms.DockStyle.Top
        Me.PAN_PlotFunctions_PlotterSelect.Location = New System.Drawing.Point(0, 79)
        Me.PAN_PlotFunctions_PlotterSelect.Name = "PAN_PlotFunctions_PlotterSelect"
        Me.PAN_PlotFunctions_PlotterSelect.Size = New System.Drawing.Size(308, 23)
        Me.PAN_PlotFunctions_PlotterSelect.TabIndex = 28
        '
        'L_PrintPlot_Plotter
        '
        Me.L_PrintPlot_Plotter.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.L_PrintPlot_Plotter.Location = New System.Drawing.Point(0, 4)
        Me.L_PrintPlot_Plotter.Name = "L_PrintPlot_Plotter"
        Me.L_PrintPlot_Plotter.Size = New System.Drawing.Size(98, 17)
        Me.L_PrintPlot_Plotter.TabIndex = 30
        Me.L_PrintPlot_Plotter.Text = "Plotter:"
        '
        'PAN_PlotFunctions_DirSelect
        '
        Me.PAN_PlotFunctions_DirSelect.Controls.Add(Me.CMD_PlotFunctions_DirSelect)
        Me.PAN_PlotFunctions_DirSelect.Controls.Add(Me.TXT_PlotFunctions_Directory)
        Me.PAN_PlotFunctions_DirSelect.Controls.Add(Me.L_PlotPrintDirectory)
        Me.PAN_PlotFunctions_DirSelect.Dock = System.Windows.Forms.DockStyle.Top
        Me.PAN_PlotFunctions_DirSelect.Location = New System.Drawing.Point(0, 56)
        Me.PAN_PlotFunctions_DirSelect.Name = "PAN_PlotFunctions_DirSelect"
        Me.PAN_PlotFunctions_DirSelect.Size = New System.Drawing.Size(308, 23)
        Me.PAN_PlotFunctions_DirSelect.TabIndex = 27
        '
        'L_PlotPrintDirectory
        '
        Me.L_PlotPrintDirectory.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.L_PlotPrintDirectory.Location = New System.Drawing.Point(0, 3)
        Me.L_PlotPrintDirectory.Name = "L_PlotPrintDirectory"
        Me.L_PlotPrintDirectory.Size = New System.Drawing.Size(98, 17)
        Me.L_PlotPrintDirectory.TabIndex = 29
        Me.L_PlotPrintDirectory.Text = "Directory:"
        '
        'PAN_PlotFunctions_Main
        '
        Me.PAN_PlotFunctions_Main.Controls.Add(Me.Panel6)
        Me.PAN_PlotFunctions_Main.Controls.Add(Me.Panel4)
        Me.PAN_PlotFunctions_Main.Controls.Add(Me.Panel5)
        Me.PAN_PlotFunctions_Main.Dock = System.Windows.Forms.DockStyle.Top
        Me.PAN_PlotFunctions_Main.Location = New System.Drawing.Point(0, 18)
        Me.PAN_PlotFunctions_Main.Name = "PAN_PlotFunctions_Main"
        Me.PAN_PlotFunctions_Main.Size = New System.Drawing.Size(308, 38)
        Me.PAN_PlotFunctions_Main.TabIndex = 26
        '
        'Panel6
        '
        Me.Panel6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel6.Controls.Add(Me.CMD_PlotFunctions_EXEC)
        Me.Panel6.Controls.Add(Me.L_ScaleLineWeight)
        Me.Panel6.Controls.Add(Me.CHK_PlotFunctions_ScaleLineWeight)
        Me.Panel6.Location = New System.Drawing.Point(202, 0)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(126, 38)
        Me.Panel6.TabIndex = 26
        '
        'L_ScaleLineWeight
        '
        Me.L_ScaleLineWeight.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.L_ScaleLineWeight.Location = New System.Drawing.Point(-1, 20)
        Me.L_ScaleLineWeight.Name = "L_ScaleLineWeight"
        Me.L_ScaleLineWeight.Size = New System.Drawing.Size(82, 17)
        Me.L_ScaleLineWeight.TabIndex = 32
        Me.L_ScaleLineWeight.Text = "LineWeight"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.RAD_PlotFunctions_PlotMultipleDwgs)
        Me.Panel4.Controls.Add(Me.RAD_PlotFunctions_PlotCurrentDwg)
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(110, 38)
        Me.Panel4.TabIndex = 24
        '
        'RAD_PlotFunctions_PlotMultipleDwgs
        '
        Me.RAD_PlotFunctions_PlotMultipleDwgs.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.RAD_PlotFunctions_PlotMultipleDwgs.Location = New System.Drawing.Point(4, 20)
        Me.RAD_PlotFunctions_PlotMultipleDwgs.Name = "RAD_PlotFunctions_PlotMultipleDwgs"
        Me.RAD_PlotFunctions_PlotMultipleDwgs.Size = New System.Drawing.Size(106, 17)
        Me.RAD_PlotFunctions_PlotMultipleDwgs.TabIndex = 1
        Me.RAD_PlotFunctions_PlotMultipleDwgs.Text = "Multiple DWGs"
        Me.RAD_PlotFunctions_PlotMultipleDwgs.UseVisualStyleBackColor = True
        '
        'RAD_PlotFunctions_PlotCurrentDwg
        '
        Me.RAD_PlotFunctions_PlotCurrentDwg.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.RAD_PlotFunctions_PlotCurrentDwg.Location = New System.Drawing.Point(4, 3)
        Me.RAD_PlotFunctions_PlotCurrentDwg.Name = "RAD_PlotFunctions_PlotCurrentDwg"
        Me.RAD_PlotFunctions_PlotCurrentDwg.Size = New System.Drawing.Size(106, 17)
        Me.RAD_PlotFunctions_PlotCurrentDwg.TabIndex = 0
        Me.RAD_PlotFunctions_PlotCurrentDwg.TabStop = True
        Me.RAD_PlotFunctions_PlotCurrentDwg.Text = "CurrentDWG"
        Me.RAD_PlotFunctions_PlotCurrentDwg.UseVisualStyleBackColor = True
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.RAD_PlotFunctions_ToTiff)
        Me.Panel5.Controls.Add(Me.RAD_PlotFunctions_ToPlotter)
        Me.Panel5.Location = New System.Drawing.Point(112, 0)
        Me.Panel5.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(89, 38)
        Me.Panel5.TabIndex = 25
        '
        'RAD_PlotFunctions_ToTiff
        '
        Me.RAD_PlotFunctions_ToTiff.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.RAD_PlotFunctions_ToTiff.Location = New System.Drawing.Point(4, 20)
        Me.RAD_PlotFunctions_ToTiff.Name = "RAD_PlotFunctions_ToTiff"
        Me.RAD_PlotFunctions_ToTiff.Size = New System.Drawing.Size(85, 17)
        Me.RAD_PlotFunctions_ToTiff.TabIndex = 3
        Me.RAD_PlotFunctions_ToTiff.Text = "TIFF-File(s)"
        Me.RAD_PlotFunctions_ToTiff.UseVisualStyleBackColor = True
        '
        'RAD_PlotFunctions_ToPlotter
        '
        Me.RAD_PlotFunctions_ToPlotter.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.RAD_PlotFunctions_ToPlotter.Location = New System.Drawing.Point(4, 3)
        Me.RAD_PlotFunctions_ToPlotter.Name = "RAD_PlotFunctions_ToPlotter"
        Me.RAD_PlotFunctions_ToPlotter.Size = New System.Drawing.Size(85, 17)
        Me.RAD_PlotFunctions_ToPlotter.TabIndex = 2
        Me.RAD_PlotFunctions_ToPlotter.TabStop = True
        Me.RAD_PlotFunctions_ToPlotter.Text = "Plotter"
        Me.RAD_PlotFunctions_ToPlotter.UseVisualStyleBackColor = True
        '
        'L_ScaledPrintPlot
        '
        Me.L_ScaledPrintPlot.BackColor = System.Drawing.SystemColors.ControlDark
        Me.L_ScaledPrintPlot.Dock = System.Windows.Forms.DockStyle.Top
        Me.L_ScaledPrintPlot.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.L_ScaledPrintPlot.ForeColor = System.Drawing.SystemColors.InactiveBorder
        Me.L_ScaledPrintPlot.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.L_ScaledPrintPlot.Location = New System.Drawing.Point(0, 0)
        Me.L_ScaledPrintPlot.Margin = New System.Windows.Forms.Padding(0)
        Me.L_ScaledPrintPlot.Name = "L_ScaledPrintPlot"
        Me.L_ScaledPrintPlot.Size = New System.Drawing.Size(308, 18)
        Me.L_ScaledPrintPlot.TabIndex = 23
        Me.L_ScaledPrintPlot.Text = "Scaled Print/Plot"
        '
        'Panel7
        '
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel7.Location = New System.Drawing.Point(0, 250)
        Me.Panel7.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(310, 5)
        Me.Panel7.TabIndex = 26
        '
        'PAN_Tools
        '
        Me.PAN_Tools.AutoScroll = True
        Me.PAN_Tools.AutoScrollMinSize = New System.Drawing.Size(308, 227)
        Me.PAN_Tools.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PAN_Tools.Controls.Add(Me.PAN_HeatCircuit)
        Me.PAN_Tools.Controls.Add(Me.PAN_Space02)
        Me.PAN_Tools.Controls.Add(Me.PAN_PlantCodeAddOns)
        Me.PAN_Tools.Controls.Add(Me.PAN_Space01)
        Me.PAN_Tools.Controls.Add(Me.PAN_Tools1)
        Me.PAN_Tools.Controls.Add(Me.PAN_Interfaces)
        Me.PAN_Tools.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PAN_Tools.Location = New System.Drawing.Point(0, 255)
        Me.PAN_Tools.MinimumSize = New System.Drawing.Size(0, 20)
        Me.PAN_Tools.Name = "PAN_Tools"
        Me.PAN_Tools.Size = New System.Drawing.Size(310, 339)
        Me.PAN_Tools.TabIndex = 27
        '
        'PAN_HeatCircuit
        '
        Me.PAN_HeatCircuit.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PAN_HeatCircuit.Controls.Add(Me.CMD_HCPrint)
        Me.PAN_HeatCircuit.Controls.Add(Me.CMD_HCBlockInsert_HCPLine)
        Me.PAN_HeatCircuit.Controls.Add(Me.CMD_HCBlockInsert_HCEnd)
        Me.PAN_HeatCircuit.Controls.Add(Me.CMD_HCBlockInsert_HCDivDescription)
        Me.PAN_HeatCircuit.Controls.Add(Me.CMD_HCBlockInsert_HCStart)
        Me.PAN_HeatCircuit.Controls.Add(Me.PAN_HCLanguage_DE)
        Me.PAN_HeatCircuit.Controls.Add(Me.L_HeatingCircuit)
        Me.PAN_HeatCircuit.Controls.Add(Me.CMD_HCLayoutCreate)
        Me.PAN_HeatCircuit.Dock = System.Windows.Forms.DockStyle.Top
        Me.PAN_HeatCircuit.Location = New System.Drawing.Point(0, 164)
        Me.PAN_HeatCircuit.Name = "PAN_HeatCircuit"
        Me.PAN_HeatCircuit.Size = New System.Drawing.Size(308, 61)
        Me.PAN_HeatCircuit.TabIndex = 68
        '
        'PAN_HCLanguage_DE
        '
        Me.PAN_HCLanguage_DE.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PAN_HCLanguage_DE.Controls.Add(Me.OPT_HCLanguage_DE)
        Me.PAN_HCLanguage_DE.Controls.Add(Me.OPT_HCLanguage_EN)
        Me.PAN_HCLanguage_DE.Location = New System.Drawing.Point(2, 20)
        Me.PAN_HCLanguage_DE.Name = "PAN_HCLanguage_DE"
        Me.PAN_HCLanguage_DE.Size = New System.Drawing.Size(44, 38)
        Me.PAN_HCLanguage_DE.TabIndex = 70
        '
        'OPT_HCLanguage_DE
        '
        Me.OPT_HCLanguage_DE.AutoSize = True
        Me.OPT_HCLanguage_DE.Checked = True
        Me.OPT_HCLanguage_DE.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OPT_HCLanguage_DE.Location = New System.Drawing.Point(3, 0)
        Me.OPT_HCLanguage_DE.Name = "OPT_HCLanguage_DE"
        Me.OPT_HCLanguage_DE.Size = New System.Drawing.Size(39, 17)
        Me.OPT_HCLanguage_DE.TabIndex = 68
        Me.OPT_HCLanguage_DE.TabStop = True
        Me.OPT_HCLanguage_DE.Text = "DE"
        Me.OPT_HCLanguage_DE.UseVisualStyleBackColor = True
        '
        'OPT_HCLanguage_EN
        '
        Me.OPT_HCLanguage_EN.AutoSize = True
        Me.OPT_HCLanguage_EN.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OPT_HCLanguage_EN.Location = New System.Drawing.Point(3, 17)
        Me.OPT_HCLanguage_EN.Name = "OPT_HCLanguage_EN"
        Me.OPT_HCLanguage_EN.Size = New System.Drawing.Size(39, 17)
        Me.OPT_HCLanguage_EN.TabIndex = 69
        Me.OPT_HCLanguage_EN.Text = "EN"
        Me.OPT_HCLanguage_EN.UseVisualStyleBackColor = True
        '
        'L_HeatingCircuit
        '
        Me.L_HeatingCircuit.BackColor = System.Drawing.SystemColors.ControlDark
        Me.L_HeatingCircuit.Dock = System.Windows.Forms.DockStyle.Top
        Me.L_HeatingCircuit.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.L_HeatingCircuit.ForeColor = System.Drawing.SystemColors.InactiveBorder
        Me.L_HeatingCircuit.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.L_HeatingCircuit.Location = New System.Drawing.Point(0, 0)
        Me.L_HeatingCircuit.Margin = New System.Windows.Forms.Padding(0)
        Me.L_HeatingCircuit.Name = "L_HeatingCircuit"
        Me.L_HeatingCircuit.Size = New System.Drawing.Size(306, 18)
        Me.L_HeatingCircuit.TabIndex = 66
        Me.L_HeatingCircuit.Text = "Heating Circuit"
        '
        'PAN_Space02
        '
        Me.PAN_Space02.Dock = System.Windows.Forms.DockStyle.Top
        Me.PAN_Space02.Location = New System.Drawing.Point(0, 161)
        Me.PAN_Space02.Name = "PAN_Space02"
        Me.PAN_Space02.Size = New System.Drawing.Size(308, 3)
        Me.PAN_Space02.TabIndex = 72
        '
        'PAN_PlantCodeAddOns
        '
        Me.PAN_PlantCodeAddOns.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PAN_PlantCodeAddOns.Controls.Add(Me.PAN_WinGuardSepLine)
        Me.PAN_PlantCodeAddOns.Controls.Add(Me.L_WinGuard)
        Me.PAN_PlantCodeAddOns.Controls.Add(Me.L_PlantCodeHandling)
        Me.PAN_PlantCodeAddOns.Controls.Add(Me.CMD_TransferANLCODEtoSymbols)
        Me.PAN_PlantCodeAddOns.Controls.Add(Me.CMD_TransferCODETYPEtoSymbols)
        Me.PAN_PlantCodeAddOns.Controls.Add(Me.CMD_ElvoniaInternal_WinGuardPrepBatch)
        Me.PAN_PlantCodeAddOns.Controls.Add(Me.CMD_ElvoniaInternal_WinGuardPrep)
        Me.PAN_PlantCodeAddOns.Dock = System.Windows.Forms.DockStyle.Top
        Me.PAN_PlantCodeAddOns.Location = New System.Drawing.Point(0, 118)
        Me.PAN_PlantCodeAddOns.Name = "PAN_PlantCodeAddOns"
        Me.PAN_PlantCodeAddOns.Size = New System.Drawing.Size(308, 43)
        Me.PAN_PlantCodeAddOns.TabIndex = 69
        '
        'PAN_WinGuardSepLine
        '
        Me.PAN_WinGuardSepLine.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PAN_WinGuardSepLine.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.PAN_WinGuardSepLine.Location = New System.Drawing.Point(217, 0)
        Me.PAN_WinGuardSepLine.Name = "PAN_WinGuardSepLine"
        Me.PAN_WinGuardSepLine.Size = New System.Drawing.Size(1, 43)
        Me.PAN_WinGuardSepLine.TabIndex = 68
        '
        'L_WinGuard
        '
        Me.L_WinGuard.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.L_WinGuard.BackColor = System.Drawing.SystemColors.ControlDark
        Me.L_WinGuard.ForeColor = System.Drawing.SystemColors.InactiveBorder
        Me.L_WinGuard.Location = New System.Drawing.Point(201, 0)
        Me.L_WinGuard.Name = "L_WinGuard"
        Me.L_WinGuard.Size = New System.Drawing.Size(100, 18)
        Me.L_WinGuard.TabIndex = 67
        Me.L_WinGuard.Text = "WinGuard"
        Me.L_WinGuard.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'L_PlantCodeHandling
        '
        Me.L_PlantCodeHandling.BackColor = System.Drawing.SystemColors.ControlDark
        Me.L_PlantCodeHandling.Dock = System.Windows.Forms.DockStyle.Top
        Me.L_PlantCodeHandling.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.L_PlantCodeHandling.ForeColor = System.Drawing.SystemColors.InactiveBorder
        Me.L_PlantCodeHandling.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.L_PlantCodeHandling.Location = New System.Drawing.Point(0, 0)
        Me.L_PlantCodeHandling.Margin = New System.Windows.Forms.Padding(0)
        Me.L_PlantCodeHandling.Name = "L_PlantCodeHandling"
        Me.L_PlantCodeHandling.Size = New System.Drawing.Size(306, 18)
        Me.L_PlantCodeHandling.TabIndex = 65
        Me.L_PlantCodeHandling.Text = "PlantCode-AddOn's"
        '
        'PAN_Space01
        '
        Me.PAN_Space01.Dock = System.Windows.Forms.DockStyle.Top
        Me.PAN_Space01.Location = New System.Drawing.Point(0, 115)
        Me.PAN_Space01.Name = "PAN_Space01"
        Me.PAN_Space01.Size = New System.Drawing.Size(308, 3)
        Me.PAN_Space01.TabIndex = 71
        '
        'PAN_Tools1
        '
        Me.PAN_Tools1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PAN_Tools1.Controls.Add(Me.Panel14)
        Me.PAN_Tools1.Controls.Add(Me.Panel10)
        Me.PAN_Tools1.Controls.Add(Me.Panel8)
        Me.PAN_Tools1.Controls.Add(Me.L_Tools)
        Me.PAN_Tools1.Controls.Add(Me.CMD_UpdateReferencedBlockAtts)
        Me.PAN_Tools1.Controls.Add(Me.CMD_ElvoniaInternal_BlockDefUpdate)
        Me.PAN_Tools1.Controls.Add(Me.CMD_TextLesbarStart)
        Me.PAN_Tools1.Controls.Add(Me.CMD_ELVONIABlocks_setVisibleOFF)
        Me.PAN_Tools1.Controls.Add(Me.TXT_BlockNames_setVisible)
        Me.PAN_Tools1.Controls.Add(Me.CMD_ElvoniaInternal_ExtendLineToSymbol)
        Me.PAN_Tools1.Controls.Add(Me.CMD_XRefLayerColorDialog)
        Me.PAN_Tools1.Controls.Add(Me.CMD_ElvoniaInternal_LtgBlockSet2)
        Me.PAN_Tools1.Controls.Add(Me.CMD_ELVONIABlocks_setVisibleON)
        Me.PAN_Tools1.Controls.Add(Me.CMD_ElvoniaInternal_NeighboursLayerSet)
        Me.PAN_Tools1.Controls.Add(Me.CMD_LayerStrukturDialog)
        Me.PAN_Tools1.Controls.Add(Me.CMD_ElvoniaInternal_LtgLayerSet)
        Me.PAN_Tools1.Controls.Add(Me.CMD_AttVisibleON)
        Me.PAN_Tools1.Controls.Add(Me.CMD_ElvoniaInternal_LtgBlkSet)
        Me.PAN_Tools1.Controls.Add(Me.CMD_XRefBordersVisibleON)
        Me.PAN_Tools1.Controls.Add(Me.CMD_ElvoniaInternal_Rotate90_GeomCenter)
        Me.PAN_Tools1.Controls.Add(Me.CMD_AttVisibleOFF)
        Me.PAN_Tools1.Controls.Add(Me.CMD_ElvoniaInternal_Rotate90_BasePoint)
        Me.PAN_Tools1.Controls.Add(Me.CMD_XRefBordersVisibleOFF)
        Me.PAN_Tools1.Controls.Add(Me.CMD_ElvoniaInternal_AttAllMoveRotate_Reduktion)
        Me.PAN_Tools1.Controls.Add(Me.CMD_ElvoniaInternal_AttSetWidth)
        Me.PAN_Tools1.Controls.Add(Me.CMD_ElvoniaInternal_delEmptyText)
        Me.PAN_Tools1.Controls.Add(Me.CMD_ElvoniaInternal_Text2FirstAtt)
        Me.PAN_Tools1.Controls.Add(Me.CMD_ElvoniaInternal_AttAllRotate)
        Me.PAN_Tools1.Controls.Add(Me.L_ELVONIAInd_BlockHandling)
        Me.PAN_Tools1.Controls.Add(Me.CMD_ElvoniaInternal_AttAllMove)
        Me.PAN_Tools1.Controls.Add(Me.L_ELVONIAInd_AttributeHandling)
        Me.PAN_Tools1.Controls.Add(Me.CMD_ElvoniaInternal_AttExtEquipmentStart)
        Me.PAN_Tools1.Controls.Add(Me.CMD_ElvoniaInternal_Att2Spia)
        Me.PAN_Tools1.Controls.Add(Me.L_ELVONIAInd_SPIAHandling)
        Me.PAN_Tools1.Controls.Add(Me.L_ELVONIAInd_LayerHandling)
        Me.PAN_Tools1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PAN_Tools1.Location = New System.Drawing.Point(0, 0)
        Me.PAN_Tools1.Name = "PAN_Tools1"
        Me.PAN_Tools1.Size = New System.Drawing.Size(308, 115)
        Me.PAN_Tools1.TabIndex = 70
        '
        'Panel14
        '
        Me.Panel14.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Panel14.Location = New System.Drawing.Point(256, 60)
        Me.Panel14.Name = "Panel14"
        Me.Panel14.Size = New System.Drawing.Size(1, 54)
        Me.Panel14.TabIndex = 54
        '
        'Panel10
        '
        Me.Panel10.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel10.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Panel10.Location = New System.Drawing.Point(-1, 87)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(309, 1)
        Me.Panel10.TabIndex = 53
        '
        'Panel8
        '
        Me.Panel8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel8.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Panel8.Location = New System.Drawing.Point(-1, 60)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(309, 1)
        Me.Panel8.TabIndex = 52
        '
        'L_Tools
        '
        Me.L_Tools.BackColor = System.Drawing.SystemColors.ControlDark
        Me.L_Tools.Dock = System.Windows.Forms.DockStyle.Top
        Me.L_Tools.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.L_Tools.ForeColor = System.Drawing.SystemColors.InactiveBorder
        Me.L_Tools.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.L_Tools.Location = New System.Drawing.Point(0, 0)
        Me.L_Tools.Margin = New System.Windows.Forms.Padding(0)
        Me.L_Tools.Name = "L_Tools"
        Me.L_Tools.Size = New System.Drawing.Size(306, 18)
        Me.L_Tools.TabIndex = 24
        Me.L_Tools.Text = "Tools"
        '
        'L_ELVONIAInd_BlockHandling
        '
        Me.L_ELVONIAInd_BlockHandling.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.L_ELVONIAInd_BlockHandling.Location = New System.Drawing.Point(-1, 94)
        Me.L_ELVONIAInd_BlockHandling.Name = "L_ELVONIAInd_BlockHandling"
        Me.L_ELVONIAInd_BlockHandling.Size = New System.Drawing.Size(70, 17)
        Me.L_ELVONIAInd_BlockHandling.TabIndex = 43
        Me.L_ELVONIAInd_BlockHandling.Text = "Blocks:"
        '
        'L_ELVONIAInd_AttributeHandling
        '
        Me.L_ELVONIAInd_AttributeHandling.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.L_ELVONIAInd_AttributeHandling.Location = New System.Drawing.Point(0, 69)
        Me.L_ELVONIAInd_AttributeHandling.Name = "L_ELVONIAInd_AttributeHandling"
        Me.L_ELVONIAInd_AttributeHandling.Size = New System.Drawing.Size(70, 17)
        Me.L_ELVONIAInd_AttributeHandling.TabIndex = 42
        Me.L_ELVONIAInd_AttributeHandling.Text = "Attributes:"
        '
        'L_ELVONIAInd_SPIAHandling
        '
        Me.L_ELVONIAInd_SPIAHandling.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.L_ELVONIAInd_SPIAHandling.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.L_ELVONIAInd_SPIAHandling.Location = New System.Drawing.Point(223, 94)
        Me.L_ELVONIAInd_SPIAHandling.Name = "L_ELVONIAInd_SPIAHandling"
        Me.L_ELVONIAInd_SPIAHandling.Size = New System.Drawing.Size(52, 17)
        Me.L_ELVONIAInd_SPIAHandling.TabIndex = 45
        Me.L_ELVONIAInd_SPIAHandling.Text = "SPIA:"
        '
        'L_ELVONIAInd_LayerHandling
        '
        Me.L_ELVONIAInd_LayerHandling.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.L_ELVONIAInd_LayerHandling.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.L_ELVONIAInd_LayerHandling.Location = New System.Drawing.Point(223, 69)
        Me.L_ELVONIAInd_LayerHandling.Name = "L_ELVONIAInd_LayerHandling"
        Me.L_ELVONIAInd_LayerHandling.Size = New System.Drawing.Size(51, 17)
        Me.L_ELVONIAInd_LayerHandling.TabIndex = 44
        Me.L_ELVONIAInd_LayerHandling.Text = "Layer:"
        '
        'PAN_Interfaces
        '
        Me.PAN_Interfaces.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PAN_Interfaces.Controls.Add(Me.L_DataExchange)
        Me.PAN_Interfaces.Controls.Add(Me.Panel12)
        Me.PAN_Interfaces.Controls.Add(Me.CMD_PDS_Import)
        Me.PAN_Interfaces.Controls.Add(Me.TXT_PdsImport_DirectorySource)
        Me.PAN_Interfaces.Controls.Add(Me.TXT_PdsImport_DirectoryDest)
        Me.PAN_Interfaces.Controls.Add(Me.PAN_PdsImport_Type)
        Me.PAN_Interfaces.Controls.Add(Me.Label4)
        Me.PAN_Interfaces.Controls.Add(Me.Label2)
        Me.PAN_Interfaces.Controls.Add(Me.Label3)
        Me.PAN_Interfaces.Controls.Add(Me.CMD_PdsImport_DirectorySourceSelect)
        Me.PAN_Interfaces.Controls.Add(Me.Label1)
        Me.PAN_Interfaces.Controls.Add(Me.CMD_PdsImport_DirectoryDestSelect)
        Me.PAN_Interfaces.Controls.Add(Me.CHK_PdsImport_CurrentFileOnly)
        Me.PAN_Interfaces.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PAN_Interfaces.Location = New System.Drawing.Point(0, 227)
        Me.PAN_Interfaces.Name = "PAN_Interfaces"
        Me.PAN_Interfaces.Size = New System.Drawing.Size(308, 110)
        Me.PAN_Interfaces.TabIndex = 63
        '
        'L_DataExchange
        '
        Me.L_DataExchange.BackColor = System.Drawing.SystemColors.ControlDark
        Me.L_DataExchange.Dock = System.Windows.Forms.DockStyle.Top
        Me.L_DataExchange.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.L_DataExchange.ForeColor = System.Drawing.SystemColors.InactiveBorder
        Me.L_DataExchange.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.L_DataExchange.Location = New System.Drawing.Point(0, 1)
        Me.L_DataExchange.Margin = New System.Windows.Forms.Padding(0)
        Me.L_DataExchange.Name = "L_DataExchange"
        Me.L_DataExchange.Size = New System.Drawing.Size(306, 18)
        Me.L_DataExchange.TabIndex = 66
        Me.L_DataExchange.Text = "DataExchange"
        '
        'Panel12
        '
        Me.Panel12.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Panel12.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel12.Location = New System.Drawing.Point(0, 0)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(306, 1)
        Me.Panel12.TabIndex = 65
        '
        'PAN_PdsImport_Type
        '
        Me.PAN_PdsImport_Type.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PAN_PdsImport_Type.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PAN_PdsImport_Type.Controls.Add(Me.COMB_PdsImport_Type)
        Me.PAN_PdsImport_Type.Location = New System.Drawing.Point(113, 64)
        Me.PAN_PdsImport_Type.Name = "PAN_PdsImport_Type"
        Me.PAN_PdsImport_Type.Size = New System.Drawing.Size(191, 20)
        Me.PAN_PdsImport_Type.TabIndex = 60
        '
        'Label4
        '
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(49, 67)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(98, 17)
        Me.Label4.TabIndex = 61
        Me.Label4.Text = "Type:"
        '
        'Label2
        '
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(49, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(82, 17)
        Me.Label2.TabIndex = 54
        Me.Label2.Text = "Import from:"
        '
        'Label3
        '
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(49, 44)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(79, 17)
        Me.Label3.TabIndex = 57
        Me.Label3.Text = "Save to:"
        '
        'Label1
        '
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(1, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(70, 39)
        Me.Label1.TabIndex = 51
        Me.Label1.Text = "PDS/ ISketch:"
        '
        'ToolTipSubInfo
        '
        Me.ToolTipSubInfo.AutoPopDelay = 20000
        Me.ToolTipSubInfo.InitialDelay = 2000
        Me.ToolTipSubInfo.ReshowDelay = 2000
        Me.ToolTipSubInfo.ToolTipTitle = "Description"
        '
        'UC_SymbolicaMainUI
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoScroll = True
        Me.Controls.Add(Me.PAN_Tools)
        Me.Controls.Add(Me.Panel7)
        Me.Controls.Add(Me.PAN_PlotFunctions)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.PAN_RescaleAttributes)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.PAN_SingleCharToTextLine)
        Me.Controls.Add(Me.Panel2)
        Me.Name = "UC_SymbolicaMainUI"
        Me.Size = New System.Drawing.Size(310, 594)
        Me.PAN_SingleCharToTextLine.ResumeLayout(False)
        Me.PAN_SingleCharToTextLine.PerformLayout()
        Me.PAN_PlotFunctions_PlotterList.ResumeLayout(False)
        Me.PAN_PlotFunctions_PaperSizeList.ResumeLayout(False)
        Me.PAN_PlotFunctions_TiffSizeList.ResumeLayout(False)
        Me.PAN_RescaleAttributes.ResumeLayout(False)
        Me.PAN_RescaleAttributes.PerformLayout()
        Me.PAN_PlotFunctions.ResumeLayout(False)
        Me.PAN_PlotFunctions_TiffSelect.ResumeLayout(False)
        Me.PAN_PlotFunctions_PlotterSelect.ResumeLayout(False)
        Me.PAN_PlotFunctions_DirSelect.ResumeLayout(False)
        Me.PAN_PlotFunctions_DirSelect.PerformLayout()
        Me.PAN_PlotFunctions_Main.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.PAN_Tools.ResumeLayout(False)
        Me.PAN_HeatCircuit.ResumeLayout(False)
        Me.PAN_HCLanguage_DE.ResumeLayout(False)
        Me.PAN_HCLanguage_DE.PerformLayout()
        Me.PAN_PlantCodeAddOns.ResumeLayout(False)
        Me.PAN_Tools1.ResumeLayout(False)
        Me.PAN_Tools1.PerformLayout()
        Me.PAN_Interfaces.ResumeLayout(False)
        Me.PAN_Interfaces.PerformLayout()
        Me.PAN_PdsImport_Type.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
