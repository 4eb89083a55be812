' Binds the Symbolica palette's plot, text-tool and ELVONIA-helper controls to persisted settings,
' and starts document commands from its buttons. Load fills the controls from My.Settings while
' pIsLoading is True, so the CheckedChanged and TextChanged handlers that fire during filling do
' not write the same values back. The plotter list is filled first; selecting its first entry
' refills the paper-size list through the SelectedIndexChanged handler.
' updatePlotFunctionsVisibility keeps the radio buttons and sub-panels consistent and resizes the
' plot panel. Read-only properties expose the current option values to other code. Most buttons
' hand a command name to DocCommands.CommandStartFromInternal.
Imports TORTERIO.TORTERIOTools.TORTERIOMessaging
Imports TORTERIO.TORTERIOAcadConn.TORTERIOAcConn
Imports TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain

Partial Public Class UC_SymbolicaMainUI
    Inherits System.Windows.Forms.UserControl

  ''' <summary>
  ''' Restores the saved UI state when the control loads. pIsLoading must stay True until every
  ''' control is filled, because setting Checked or Text here raises the change handlers, which save
  ''' settings only when the flag is False.
  ''' </summary>
  Private Sub UC_SymbolicaMainUI_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    pIsLoading = True
    ' These ELVONIA interface controls are made visible on every load, with no condition.
    PAN_Interfaces.Visible = True
    PAN_WinGuardSepLine.Visible = True
    L_WinGuard.Visible = True
    CMD_ElvoniaInternal_WinGuardPrep.Visible = True
    CMD_ElvoniaInternal_WinGuardPrepBatch.Visible = True
    L_ELVONIAInd_LayerHandling.Visible = True
    L_ELVONIAInd_SPIAHandling.Visible = True
    Panel14.Visible = True
    CMD_ElvoniaInternal_LtgLayerSet.Visible = True
    CMD_ElvoniaInternal_LtgBlockSet2.Visible = True
    CMD_ElvoniaInternal_AttExtEquipmentStart.Visible = True
    CMD_ElvoniaInternal_Att2Spia.Visible = True

    ' Plot Functions
    RAD_PlotFunctions_PlotCurrentDwg.Checked = My.Settings.AppForm_RAD_PlotFunctions_PlotCurrentDwg
    ' Each pair of radio buttons is driven by one Boolean setting and its negation, so exactly one
    ' of each pair starts checked.
    RAD_PlotFunctions_PlotMultipleDwgs.Checked = Not My.Settings.AppForm_RAD_PlotFunctions_PlotCurrentDwg
    RAD_PlotFunctions_ToPlotter.Checked = My.Settings.AppForm_RAD_PlotFunctions_ToPlotter
    RAD_PlotFunctions_ToTiff.Checked = Not My.Settings.AppForm_RAD_PlotFunctions_ToPlotter

    ' PdsImport Funktionen
    TXT_PdsImport_DirectorySource.Text = My.Settings.Symbolica_PdsImport_DirectorySource
    TXT_PdsImport_DirectoryDest.Text = My.Settings.Symbolica_PdsImport_DirectoryDest
    CHK_PdsImport_CurrentFileOnly.Checked = My.Settings.Symbolica_PdsImport_CurrentFileOnly
    ' HC Block Sprache
    Select Case My.Settings.OMVspec_HeatingBlockLanguage
      ' A language value other than "DE" or "EN" leaves both options as the designer set them.
      Case "DE" : OPT_HCLanguage_DE.Checked = True
      Case "EN" : OPT_HCLanguage_EN.Checked = True
    End Select

    ' PDS Import Typ
    If Not String.IsNullOrEmpty(My.Settings.Symbolica_PdsImport_Type) Then
      Try
        COMB_PdsImport_Type.SelectedItem = My.Settings.Symbolica_PdsImport_Type
        ' A type that is not in the list selects nothing, and the first type is taken then too.
        If COMB_PdsImport_Type.SelectedIndex < 0 Then COMB_PdsImport_Type.SelectedIndex = 0
      Catch ex As Exception
        ' If assigning the saved type throws, the first entry is selected instead, just as with an
        ' empty setting.
        COMB_PdsImport_Type.SelectedIndex = 0
      End Try
    Else
      COMB_PdsImport_Type.SelectedIndex = 0
    End If

    ' Plot-Verzeichnis
    If My.Computer.FileSystem.DirectoryExists(My.Settings.Symbolica_PlotFunctionsFolder) Then
      TXT_PlotFunctions_Directory.Text = My.Settings.Symbolica_PlotFunctionsFolder
    Else
      ' A saved plot folder that no longer exists falls back to the drive root, so the folder
      ' dialog always has a valid starting path.
      TXT_PlotFunctions_Directory.Text = "C:\"
    End If

    ' Plotter
    fillPlotDevices()

    ' Tiff-Seizes fillen
    fillPageSizes("ELVONIA_TiffFileOut.pc3", COMB_PlotFunctions_TiffSizeList, False)

    ' Runs after both lists are filled, so the panel height matches the radio states restored
    ' above.
    updatePlotFunctionsVisibility()

    ' From here on, user changes to the radios and the plot folder are saved to My.Settings.
    pIsLoading = False
  End Sub

  ''' <summary>
  ''' Enables the layer-structure dialog button only when that dialog exists. The PaletteSet
  ''' argument is not read.
  ''' </summary>
  Public Sub setOwnCombos(ByRef PalSet As Bricscad.Windows.PaletteSet)

    CMD_LayerStrukturDialog.Enabled = SymbolicaAcad.Symbolica_UiMain.TORTERIOLayerStructureDialogExists()

  End Sub

  ''' <summary>
  ''' Disposes the control only once; a second call finds IsDisposed True and does nothing.
  ''' </summary>
  Public Sub myFinalize()

    If Not Me.IsDisposed Then
      MyBase.Dispose()
    End If
  End Sub

#Region "DWG.Functions"

#Region "Tolerance and sizes"

  Public ReadOnly Property SingleCharToTextLine_Tolerance As Double
    Get
      ' Val only accepts a period as the decimal separator, so a typed comma is swapped first:
      ' "0,25" becomes "0.25", which gives 0.25. Empty text gives 0.
      Return Val(TXT_SingleCharToTextLine_Tolerance.Text.Replace(CChar(","), CChar(".")))
    End Get
  End Property

  Public ReadOnly Property SingleCharToTextLine_AlignFit As Boolean
    Get
      Return CHK_SingleCharToTextLine_AlignFit.Checked
    End Get
  End Property

  Public ReadOnly Property RescaleAttributes_ScaleAttPos As Boolean
    Get
      Return CHK_RescaleAttributes_ScaleAttPos.Checked
    End Get
  End Property

  Public ReadOnly Property RescaleAttributes_ScaleFactor As Double
    Get
      ' Parsed the same way as the tolerance; the LostFocus check keeps this value above zero, so
      ' "" or "0" becomes 1.
      Return Val(TXT_RescaleAttributes_ScaleFactor.Text.Replace(CChar(","), CChar(".")))
    End Get
  End Property

  Public ReadOnly Property RescaleAttributes_SetTextWidth As Boolean
    Get
      Return CHK_RescaleAttributes_SetTextWidth.Checked
    End Get
  End Property

#End Region

#Region "Plot-Functions"
  Public ReadOnly Property PlotFilesDirectory As String
    Get
      If RAD_PlotFunctions_PlotCurrentDwg.Checked Then
        ' An empty string means no folder is used, because only the current drawing is plotted.
        Return ""
      Else
        Return TXT_PlotFunctions_Directory.Text
      End If
    End Get
  End Property

  Public ReadOnly Property PlotToPlotter As Boolean
    Get
      Return RAD_PlotFunctions_ToPlotter.Checked
    End Get
  End Property

  Public ReadOnly Property PlotConfigName As String
    Get
      If PlotToPlotter Then
        Return COMB_PlotFunctions_PlotterList.Text
      Else
        ' For TIFF output, the configuration name comes from the settings value, while Load fills
        ' the TIFF size list from the literal pc3 name; the chosen media name is only meaningful
        ' for the configuration that the list was built from.
        Return My.Settings.ELVONIATiffPlotPC3Name
      End If
    End Get
  End Property

  Public ReadOnly Property PlotMediaName As String
    Get
      If PlotToPlotter Then
        ' The combo boxes hold the localized media names produced in fillPageSizes, not the
        ' canonical names.
        Return COMB_PlotFunctions_PaperSizeList.Text
      Else
        Return COMB_PlotFunctions_TiffSizeList.Text
      End If
    End Get
  End Property

  Public ReadOnly Property PlotScaleLineWeights As Boolean
    Get
      Return CHK_PlotFunctions_ScaleLineWeight.Checked
    End Get
  End Property

  Public ReadOnly Property PlotSingle As Boolean
    Get
      Return RAD_PlotFunctions_PlotCurrentDwg.Checked
    End Get
  End Property

#End Region

#Region "DWG.Functions-Buttons"

  Private Sub CMD_SingleCharToTextLine_EXEC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_SingleCharToTextLine_EXEC.Click
    DocCommands.CommandStartFromInternal("SingleCharToTextLine")
  End Sub

  Private Sub CMD_RescaleAttributes_EXEC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_RescaleAttributes_EXEC.Click
    DocCommands.CommandStartFromInternal("RescaleAttributes")
  End Sub

  Private Sub CMD_UpdateReferencedBlockAtts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_UpdateReferencedBlockAtts.Click
    DocCommands.CommandStartFromInternal("UpdateReferencedBlockAtts")
  End Sub

  Private Sub CMD_TextLesbarStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_TextLesbarStart.Click
    DocCommands.CommandStartFromInternal("TextLesbar")
  End Sub

  Private Sub CMD_ELVONIABlocks_setVisibleOFF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_ELVONIABlocks_setVisibleOFF.Click
    DocCommands.CommandStartFromInternal("setBlocksVisibleOFF")
  End Sub

  Private Sub CMD_ELVONIABlocks_setVisibleON_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_ELVONIABlocks_setVisibleON.Click
    DocCommands.CommandStartFromInternal("setBlocksVisibleON")
  End Sub

#End Region

  ''' <summary>
  ''' Saves the radio state only after loading. It always re-runs the visibility logic, including
  ''' during Load.
  ''' </summary>
  Private Sub RAD_PlotFunctions_PlotCurrentDwg_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RAD_PlotFunctions_PlotCurrentDwg.CheckedChanged
    If Not pIsLoading Then
      My.Settings.AppForm_RAD_PlotFunctions_PlotCurrentDwg = RAD_PlotFunctions_PlotCurrentDwg.Checked
    End If
    updatePlotFunctionsVisibility()
  End Sub

  Private Sub RAD_PlotFunctions_ToPlotter_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RAD_PlotFunctions_ToPlotter.CheckedChanged
    If Not pIsLoading Then
      My.Settings.AppForm_RAD_PlotFunctions_ToPlotter = RAD_PlotFunctions_ToPlotter.Checked
    End If
    updatePlotFunctionsVisibility()
  End Sub

  ''' <summary>
  ''' Enforces the rule that TIFF output only goes with plotting the current drawing, shows the
  ''' sub-panels that match the radio states, and sizes the outer panel to fit them.
  ''' </summary>
  Private Sub updatePlotFunctionsVisibility()
    Me.SuspendLayout()

    ' TIFF output can be chosen only in the ELVONIA version and only when plotting the current
    ' drawing.
    RAD_PlotFunctions_ToTiff.Enabled = My.Settings.ELVONIAVersion AndAlso RAD_PlotFunctions_PlotCurrentDwg.Checked

    ' When multiple drawings and TIFF are both selected, checking the plotter radio raises its
    ' CheckedChanged handler, which calls this method again. That nested call sets the panel
    ' visibility, and this call then only recomputes the height.
    If My.Settings.ELVONIAVersion AndAlso RAD_PlotFunctions_PlotMultipleDwgs.Checked AndAlso RAD_PlotFunctions_ToTiff.Checked Then
      ' bei tiff immer single
      RAD_PlotFunctions_ToPlotter.Checked = True
      ' und Rest wird über Changed der Buttons erledigt (aufruf dieser Funktion)
    Else
      ' Each sub-panel is shown only while its radio button is checked.
      PAN_PlotFunctions_DirSelect.Visible = RAD_PlotFunctions_PlotMultipleDwgs.Checked
      PAN_PlotFunctions_PlotterSelect.Visible = RAD_PlotFunctions_ToPlotter.Checked
      PAN_PlotFunctions_TiffSelect.Visible = RAD_PlotFunctions_ToTiff.Checked
    End If

    ' The height is a 2-pixel margin plus every visible sub-panel. For example, with Main at top 5
    ' and height 60, and 30 and 40 pixel directory and plotter panels visible, the result is 5 +
    ' 60 + 2 + 30 + 40 = 137.
    Dim subPanelsHeight As Integer = 2

    If PAN_PlotFunctions_DirSelect.Visible Then subPanelsHeight += PAN_PlotFunctions_DirSelect.height
    If PAN_PlotFunctions_PlotterSelect.Visible Then subPanelsHeight += PAN_PlotFunctions_PlotterSelect.height
    If PAN_PlotFunctions_TiffSelect.Visible Then subPanelsHeight += PAN_PlotFunctions_TiffSelect.height

    PAN_PlotFunctions.height = PAN_PlotFunctions_Main.top + PAN_PlotFunctions_Main.height + subPanelsHeight

    Me.ResumeLayout()
  End Sub

  Private Sub COMB_PlotFunctions_PlotterList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles COMB_PlotFunctions_PlotterList.SelectedIndexChanged
    ' Remembers the newest message ID before refilling, so that only messages added by the refill
    ' are shown afterwards.
    Dim tlastMsgID As Long = MessagesLastID(TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.All)

    Call fillPageSizes(COMB_PlotFunctions_PlotterList.Text, COMB_PlotFunctions_PaperSizeList, True)

    If tlastMsgID < MessagesLastID(TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.All) Then
      Call MessagesShow(tlastMsgID, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.All, Nothing, False, False)
    End If
  End Sub

  ''' <summary>
  ''' Rebuilds the plotter list from the model-space layout's device names and selects the first
  ''' entry, which triggers the paper-size refill. Returns True only if at least one device was
  ''' added; on any failure the list stays empty and a message is queued.
  ''' </summary>
  Public Function fillPlotDevices() As Boolean
    Dim ret As Boolean = False

    COMB_PlotFunctions_PlotterList.Items.Clear()

    ' Fill plotter and papersize
    Try
      Dim acadDoc As BricscadApp.IAcadDocument = AcadDocCOM
      Dim msLayout As BricscadDb.AcadModelSpace = acadDoc.ModelSpace
      Dim layout As BricscadDb.AcadLayout = msLayout.Layout

      If Not layout Is Nothing Then
        Dim PlotDevices() As String = layout.GetPlotDeviceNames
        ' An empty array has an upper bound of -1, so this test catches both a Nothing result and
        ' an empty device list.
        If Not PlotDevices Is Nothing AndAlso Not PlotDevices.GetUpperBound(0) < 0 Then
          For Each PlotDev As String In PlotDevices
            ' The "none" placeholder entries, in German or English and matched case-insensitively,
            ' and any name matching *DEFAULT*SYSTEM* are never offered.
            If PlotDev.ToUpper <> "KEIN" AndAlso PlotDev.ToUpper <> "NONE" Then
              If PlotDev.ToUpper Like "*DEFAULT*SYSTEM*" Then Continue For
              COMB_PlotFunctions_PlotterList.Items.Add(PlotDev)
            End If
          Next
          ' If every device was filtered out, this counts as "No plotter available", the same as
          ' an empty device list.
          If COMB_PlotFunctions_PlotterList.Items.Count > 0 Then
            COMB_PlotFunctions_PlotterList.SelectedIndex = 0
            ret = True
          Else
            MessageAdd(getResStr("No plotter available"), "TORTERIO.Symbolica.UC_SymbolicaMainUI.fillPlotDevices", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
          End If
        Else
          MessageAdd(getResStr("No plotter available"), "TORTERIO.Symbolica.UC_SymbolicaMainUI.fillPlotDevices", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
        End If

      Else
        MessageAdd(getResStr("Error getting plotter-list"), "TORTERIO.Symbolica.UC_SymbolicaMainUI.fillPlotDevices", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
      End If

    Catch ex As Exception
      MessageAdd(getResStr("Error getting plotter-list"), "TORTERIO.Symbolica.UC_SymbolicaMainUI.fillPlotDevices", ex, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
    End Try

    Return ret
  End Function

  ''' <summary>
  ''' Fills DestComboBox with the paper sizes of PlotterName by briefly switching the model-space
  ''' layout to that plotter. sendErrMsg chooses the message type: True queues errors as
  ''' MsgTypes.All and False as Warning. Returns True only when at least one size was added and the
  ''' first one selected.
  ''' </summary>
  Public Function fillPageSizes(ByVal PlotterName As String, ByRef DestComboBox As ComboBox, ByVal sendErrMsg As Boolean) As Boolean
    Dim ret As Boolean = False

    DestComboBox.Items.Clear()

    '   Fill plotter and papersize
    Try
      Dim acadDoc As BricscadApp.IAcadDocument = AcadDocCOM
      Dim msLayout As BricscadDb.AcadModelSpace = acadDoc.ModelSpace
      Dim layout As BricscadDb.AcadLayout = msLayout.Layout

      If Not layout Is Nothing Then
        ' Plotter einstellen; the drawing's own plotter is set back below
        Dim OrgConfigName As String = layout.ConfigName
        ' The device info is refreshed before and after the switch, so the media names below
        ' belong to the new plotter and not to the one that was cached.
        layout.RefreshPlotDeviceInfo()
        layout.ConfigName = PlotterName   ' Plotter einstellen
        layout.RefreshPlotDeviceInfo()

        ' Get Canonical media names for current device
        Dim PaperSizeNames() As String
        ' Canonical names identify media independently of the UI language; each one is turned into
        ' the display name below.
        PaperSizeNames = layout.GetCanonicalMediaNames


        If Not PaperSizeNames Is Nothing AndAlso Not PaperSizeNames.GetUpperBound(0) < 0 Then
          For Each PaperSize As String In PaperSizeNames
            ' The combo box gets the locale name, which is the text later returned by
            ' PlotMediaName.
            DestComboBox.Items.Add(layout.GetLocaleMediaName(PaperSize))
          Next
          If DestComboBox.Items.Count > 0 Then
            DestComboBox.SelectedIndex = 0
            ret = True
          End If
        Else
          If sendErrMsg Then
            MessageAdd(getResStr("Error getting papersize-list for plotter: '" & PlotterName & "'"), "TORTERIO.Symbolica.UC_SymbolicaMainUI.fillPageSizes", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
          Else
            MessageAdd(getResStr("Error getting papersize-list for plotter: '" & PlotterName & "'"), "TORTERIO.Symbolica.UC_SymbolicaMainUI.fillPageSizes", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Warning, False, Nothing)
          End If
        End If
        ' Puts the layout's own plotter back, so filling the list does not change the drawing's
        ' plot configuration.
        layout.ConfigName = OrgConfigName
      Else
        If sendErrMsg Then
          MessageAdd(getResStr("Error getting papersize-list for plotter: '" & PlotterName & "'"), "TORTERIO.Symbolica.UC_SymbolicaMainUI.fillPageSizes", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
        Else
          MessageAdd(getResStr("Error getting papersize-list for plotter: '" & PlotterName & "'"), "TORTERIO.Symbolica.UC_SymbolicaMainUI.fillPageSizes", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Warning, False, Nothing)
        End If
      End If

    Catch ex As Exception
      If sendErrMsg Then
        MessageAdd(getResStr("Error getting papersize-list for plotter: '" & PlotterName & "'"), "TORTERIO.Symbolica.UC_SymbolicaMainUI.fillPageSizes", ex, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
      Else
        MessageAdd(getResStr("Error getting papersize-list for plotter: '" & PlotterName & "'"), "TORTERIO.Symbolica.UC_SymbolicaMainUI.fillPageSizes", ex, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Warning, False, Nothing)
      End If
    End Try

    Return ret
  End Function

  ''' <summary>
  ''' The trailing carriage return submits the command as if Enter were pressed. The string is
  ''' queued to the active document rather than run inside this click handler.
  ''' </summary>
  Private Sub CMD_PlotFunctions_EXEC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_PlotFunctions_EXEC.Click
    ' Internal-Command launch via SendStringToExecute; DocCommands.SymbolicaPlot shows the plot's messages
    AcadDocument_Current.SendStringToExecute("SymbolicaPlotInternal" & vbCr, True, True, True)
  End Sub
#End Region

#Region "Extra-DWG-Functions"

#Region "Extra-DWG-Functions-Buttons"

  ''' <summary>
  ''' Like the other buttons, this passes a fixed command name to
  ''' DocCommands.CommandStartFromInternal, which carries out the work.
  ''' </summary>
  Private Sub CMD_AttVisibleOFF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_AttVisibleOFF.Click
    DocCommands.CommandStartFromInternal("setAttVisibleOFF")
  End Sub

  Private Sub CMD_AttVisibleON_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_AttVisibleON.Click
    DocCommands.CommandStartFromInternal("setAttVisibleON")
  End Sub

  Private Sub CMD_XRefBordersVisibleOFF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_XRefBordersVisibleOFF.Click
    DocCommands.CommandStartFromInternal("setXRefBordersVisibleOFF")
  End Sub

  Private Sub CMD_XRefBordersVisibleON_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_XRefBordersVisibleON.Click
    DocCommands.CommandStartFromInternal("setXRefBordersVisibleON")
  End Sub

#End Region

#End Region

#Region "Value Restrictions"

  ''' <summary>
  ''' Shared by both numeric text boxes. It lets through digits, one comma and Backspace; any other
  ''' key is swallowed by setting e.Handled. A second comma is rejected when the text already
  ''' contains one.
  ''' </summary>
  Private Sub TXT_SingleCharToTextLine_Tolerance_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TXT_SingleCharToTextLine_Tolerance.KeyPress, TXT_RescaleAttributes_ScaleFactor.KeyPress
    Dim TextBox1 As TextBox = CType(sender, TextBox)
    ' "e.KeyChar <> ControlChars.Back" allows using the Backspace key
    If "01234567890,".IndexOf(e.KeyChar) >= 0 OrElse e.KeyChar = Chr(Keys.Back) Then
      'Ein zweites Komma wird abgewiesen
      If e.KeyChar = "," AndAlso TextBox1.Text.IndexOf(",") >= 0 Then
        e.Handled = True
      End If
    Else
      'Belegt die Eingabe der Buchstabentasten und Sonderzeichen. Der Backspace ist ausgenommen!
      e.Handled = True
    End If
  End Sub

  ''' <summary>
  ''' On leaving the tolerance box, empty text becomes "0", and the text is then rewritten as the
  ''' parsed number, so "1,50" is stored as that number's string form.
  ''' </summary>
  Private Sub TXT_VerifyToZero(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_SingleCharToTextLine_Tolerance.LostFocus
    Dim TextBox1 As TextBox = CType(sender, TextBox)
    'Prüfung auf Vacant
    If TextBox1.Text.Trim().Length = 0 Then TextBox1.Text = "0"
    'Save Value
    TextBox1.Text = Val(TextBox1.Text.Replace(CChar(","), CChar("."))).ToString()
  End Sub

  ''' <summary>
  ''' On leaving the scale box, empty text or any value of zero or less becomes "1", so the scale
  ''' factor can never be zero or negative. For example, "0,0" parses to 0 and is replaced by "1".
  ''' </summary>
  Private Sub TXT_VerifyToOne(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_RescaleAttributes_ScaleFactor.LostFocus
    Dim TextBox1 As TextBox = CType(sender, TextBox)
    'Prüfung auf Vacant
    If TextBox1.Text.Trim().Length = 0 Then TextBox1.Text = "1"
    'Prüfung auf Zero
    If Val(TextBox1.Text.Replace(CChar(","), CChar("."))) <= 0 Then TextBox1.Text = "1"
    'Save Value
    TextBox1.Text = Val(TextBox1.Text.Replace(CChar(","), CChar("."))).ToString()
  End Sub

#End Region

  ''' <summary>
  ''' Opens the folder browser at the current plot folder. Accepting it sets the text box, whose
  ''' TextChanged handler then saves the choice.
  ''' </summary>
  Private Sub CMD_PlotFunctions_DirSelect_Click(sender As Object, e As EventArgs) Handles CMD_PlotFunctions_DirSelect.Click
    Try
      Dim objDialog As New FolderBrowserDialog
      objDialog.SelectedPath = TXT_PlotFunctions_Directory.Text
      objDialog.ShowNewFolderButton = False
      If objDialog.ShowDialog = DialogResult.OK Then
        TXT_PlotFunctions_Directory.Text = objDialog.SelectedPath
      End If
      objDialog.Dispose()
    Catch ex As Exception
      MsgBox(getResStr("Error selecting directory"))
    End Try

  End Sub
  ''' <summary>
  ''' Saves only after loading, only for non-blank text and only for a folder that exists, so
  ''' partial paths typed by hand are never persisted.
  ''' </summary>
  Private Sub TXT_PlotFunctions_Directory_TextChanged(sender As Object, e As EventArgs) Handles TXT_PlotFunctions_Directory.TextChanged
    If Not pIsLoading AndAlso Not String.IsNullOrWhiteSpace(TXT_PlotFunctions_Directory.Text) Then
      If My.Computer.FileSystem.DirectoryExists(TXT_PlotFunctions_Directory.Text) Then
        My.Settings.Symbolica_PlotFunctionsFolder = TXT_PlotFunctions_Directory.Text
        My.Settings.Save()
      End If
    End If
  End Sub

#Region "ELVONIA - Interface-Funktionen"

#Region "ELVONIA - Interface-Funktionen - WinGuard"

  ''' <summary>
  ''' Unlike the other buttons, this sends a parenthesized expression to the command line through
  ''' the document's COM SendCommand.
  ''' </summary>
  Private Sub CMD_ElvoniaInternal_AttExtEquipmentStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_ElvoniaInternal_AttExtEquipmentStart.Click
    AcadDocCOM.SendCommand("(AttExt_EQUIP)" & vbCr)
  End Sub
#End Region

#Region "ELVONIA - Interface-Funktionen - SPIA"

  ''' <summary>
  ''' Starts the attribute-to-SPIA split command through the same internal command launcher.
  ''' </summary>
  Private Sub CMD_ElvoniaInternal_Att2Spia_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CMD_ElvoniaInternal_Att2Spia.Click
    DocCommands.CommandStartFromInternal("AttributesSplitLayer")
  End Sub

#End Region

#Region "ELVONIA - Internals"

#Region "ELVONIA - Internals - Attributes related"

  ''' <summary>
  ''' Each ELVONIA attribute button starts the internal command whose name it passes.
  ''' </summary>
  Private Sub CMD_ElvoniaInternal_AttSetWidth_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CMD_ElvoniaInternal_AttSetWidth.Click
    DocCommands.CommandStartFromInternal("AttSetWidth")
  End Sub

  Private Sub CMD_ElvoniaInternal_AttAllMove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_ElvoniaInternal_AttAllMove.Click
    DocCommands.CommandStartFromInternal("AttAllMove")
  End Sub

  Private Sub CMD_ElvoniaInternal_AttAllRotate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_ElvoniaInternal_AttAllRotate.Click
    DocCommands.CommandStartFromInternal("AttAllRotate")
  End Sub
#End Region

  ''' <summary>
  ''' Starts the text-to-first-attribute command through the same internal launcher.
  ''' </summary>
  Private Sub CMD_ElvoniaInternal_Text2FirstAtt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CMD_ElvoniaInternal_Text2FirstAtt.Click
    DocCommands.CommandStartFromInternal("Text2FirstAtt")
  End Sub

#End Region

#End Region

End Class
