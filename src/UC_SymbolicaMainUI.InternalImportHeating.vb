' Event handlers for the internal-tools, PDS import, heating-circuit and WinGuard preparation
' controls of the Symbolica main user control. Most buttons only start a named command through
' DocCommands.CommandStartFromInternal. A few first load an extra .NET module into the CAD session
' with NETLOAD, with FILEDIA set to 0 for that step, and then send a command to it. Handlers that
' can fail record the last exception message ID before they start and show any newer exception
' messages at the end. The PDS import handler copies the form values into shared DocCommands
' fields, checks the directories, stores the values in My.Settings and then runs
' DocCommands.PDSImport.
Imports Bricscad.ApplicationServices
Imports TORTERIO.TORTERIOAcadObj
Imports TORTERIO.TORTERIOAcadConn.TORTERIOAcConn
Imports TORTERIO.TORTERIOTools

Imports TORTERIO.TORTERIOAcadDb.TORTERIOAcDBObj

Imports TORTERIO.Symbolica.SymbolicaAcad

Partial Public Class UC_SymbolicaMainUI
    Inherits System.Windows.Forms.UserControl

#Region "ELVONIA-internal"

    Private Sub CMD_ElvoniaInternal_delEmptyText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_ElvoniaInternal_delEmptyText.Click

        ' The command name comes from the button name with the prefix removed, e.g.
        ' "CMD_ElvoniaInternal_delEmptyText" starts "delEmptyText". Renaming a button changes
        ' which command runs.
        DocCommands.CommandStartFromInternal(NameOf(CMD_ElvoniaInternal_delEmptyText).Replace("CMD_ElvoniaInternal_", ""))

    End Sub
    ''' <summary>
    ''' This uses the same button-name pattern, so the command started is
    ''' "AttAllMoveRotate_Reduktion".
    ''' </summary>
    Private Sub CMD_ElvoniaInternal_AttAllMoveRotate_Reduktion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_ElvoniaInternal_AttAllMoveRotate_Reduktion.Click

        DocCommands.CommandStartFromInternal(NameOf(CMD_ElvoniaInternal_AttAllMoveRotate_Reduktion).Replace("CMD_ElvoniaInternal_", ""))

    End Sub
    ''' <summary>
    ''' The handler name says Rotate90, but NameOf uses the button Rotate90_BasePoint, so the
    ''' command started is "Rotate90_BasePoint".
    ''' </summary>
    Private Sub CMD_ElvoniaInternal_Rotate90_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_ElvoniaInternal_Rotate90_BasePoint.Click

        DocCommands.CommandStartFromInternal(NameOf(CMD_ElvoniaInternal_Rotate90_BasePoint).Replace("CMD_ElvoniaInternal_", ""))

    End Sub
    Private Sub CMD_ElvoniaInternal_Rotate90_GeomCenter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_ElvoniaInternal_Rotate90_GeomCenter.Click

        DocCommands.CommandStartFromInternal(NameOf(CMD_ElvoniaInternal_Rotate90_GeomCenter).Replace("CMD_ElvoniaInternal_", ""))

    End Sub
    Private Sub CMD_ElvoniaInternal_LtgBlkSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_ElvoniaInternal_LtgBlkSet.Click

        DocCommands.CommandStartFromInternal(NameOf(CMD_ElvoniaInternal_LtgBlkSet).Replace("CMD_ElvoniaInternal_", ""))

    End Sub

    Private Sub CMD_ElvoniaInternal_LtgLayerSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_ElvoniaInternal_LtgLayerSet.Click

        DocCommands.CommandStartFromInternal(NameOf(CMD_ElvoniaInternal_LtgLayerSet).Replace("CMD_ElvoniaInternal_", ""))

    End Sub
    Private Sub CMD_ElvoniaInternal_NeighboursLayerSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_ElvoniaInternal_NeighboursLayerSet.Click

        DocCommands.CommandStartFromInternal(NameOf(CMD_ElvoniaInternal_NeighboursLayerSet).Replace("CMD_ElvoniaInternal_", ""))

    End Sub
    Private Sub CMD_ElvoniaInternal_LtgBlockSet2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_ElvoniaInternal_LtgBlockSet2.Click

        DocCommands.CommandStartFromInternal(NameOf(CMD_ElvoniaInternal_LtgBlockSet2).Replace("CMD_ElvoniaInternal_", ""))

    End Sub
    Private Sub CMD_ElvoniaInternal_ExtendLineToSymbol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_ElvoniaInternal_ExtendLineToSymbol.Click

        DocCommands.CommandStartFromInternal(NameOf(CMD_ElvoniaInternal_ExtendLineToSymbol).Replace("CMD_ElvoniaInternal_", ""))

    End Sub
    Private Sub CMD_LayerStrukturDialog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_LayerStrukturDialog.Click
        ' Exception messages added after this ID are the ones this click produced. The check at
        ' the end uses it to decide whether to show errors or to open the dialog.
        Dim pPreMessageID As Long = TORTERIOMessaging.MessagesLastID(TORTERIOMessaging.MsgTypes.Exception)

        Dim pIsLoaded As Boolean = False

        Dim pLayerStrukturDialogDLLName As String = "TORTERIO_LayerStrukturDialog.dll"
        ' The path is uppercased before Replace, so the folder name matches in any casing, e.g.
        ' "...\SymbolicaNet\bin" becomes "...\TORTERIO_LAYERSTRUKTURDIALOG\BIN".
        Dim pLayerStrukturDialogDLLDir As String = My.Application.Info.DirectoryPath.ToUpper.Replace("SYMBOLICANET", "TORTERIO_LAYERSTRUKTURDIALOG")

        ' The key is the main version plus the first minor digit padded to two places. For
        ' example, main "18" with minor "0..." gives "18_00". Only 18_00 on a 32-bit host switches
        ' to the version-specific DLL; every other key keeps the default name.
        Select Case AcadApp_VersionMain & "_" & Format(Val(Strings.Left(AcadApp_VersionMinor, 1)), "00")
            Case "18_00"
                If running32BIT(False) Then

                    pLayerStrukturDialogDLLName = "TORTERIO_LayerStrukturDialog_18_00.dll"

                End If
            Case "18_01"
            Case "18_02"
            Case Else
        End Select
        Dim pLayerStrukturDialogDLLPath As String = My.Computer.FileSystem.CombinePath(pLayerStrukturDialogDLLDir, pLayerStrukturDialogDLLName)

        ' If the DLL is missing from the derived folder, only a "not installed" message is added
        ' and nothing is loaded.
        If My.Computer.FileSystem.FileExists(pLayerStrukturDialogDLLPath) Then
            ' FILEDIA is saved here and restored in Finally, so the user's setting returns even
            ' when loading throws.
            Dim pFILEDIA As Integer = Application.GetSystemVariable("FILEDIA")
            Try
                ' With FILEDIA at 0, NETLOAD reads the path from the command string instead of
                ' opening a file dialog.
                Application.SetSystemVariable("FILEDIA", 0)

                If Not getAssemblyLoaded(pLayerStrukturDialogDLLName) Then
                    ' The path is sent with forward slashes. NETLOAD runs only when no loaded
                    ' assembly's CodeBase already ends with this DLL name.
                    AcSendCommand("_NETLOAD" & vbCr & pLayerStrukturDialogDLLPath.Replace("\", "/") & vbCr)

                End If

                ' This second check decides the outcome. If the DLL is still not found, an
                ' exception message is added, and that message stops the load command from being
                ' sent below.
                If getAssemblyLoaded(pLayerStrukturDialogDLLName) Then
                    pIsLoaded = True

                Else
                    TORTERIOMessaging.MessageAdd("Error loading TORTERIO_LayerStrukturDialog-DLL (2)", NameOf(CMD_LayerStrukturDialog_Click), Nothing, TORTERIOMessaging.MsgTypes.Exception, False, Nothing)
                End If

            Catch ex As Exception
                TORTERIOMessaging.MessageAdd("Error loading TORTERIO_LayerStrukturDialog-DLL", NameOf(CMD_LayerStrukturDialog_Click), ex, TORTERIOMessaging.MsgTypes.Exception, False, Nothing)
            Finally
                Application.SetSystemVariable("FILEDIA", pFILEDIA)
            End Try

        Else
            TORTERIOMessaging.MessageAdd("Error loading TORTERIO_LayerStrukturDialog-DLL, module not installed", NameOf(CMD_LayerStrukturDialog_Click), Nothing, TORTERIOMessaging.MsgTypes.Exception, False, Nothing)
        End If

        ' New exception messages take priority. When there are any, they are shown and the dialog
        ' command is not sent, even if the DLL did load.
        If TORTERIOMessaging.MessagesLastID(TORTERIOMessaging.MsgTypes.Exception) > pPreMessageID Then
            TORTERIOMessaging.MessagesShow(pPreMessageID, TORTERIOMessaging.MsgTypes.Exception, Nothing, False, False)

        ElseIf pIsLoaded Then
            ' The dialog is opened through the loaded module's own command, and only after a
            ' successful load.
            AcSendCommand("TORTERIO_LayerStrukturDialogLoad" & vbCr)

        End If

    End Sub

    Private Sub CMD_XRefLayerColorDialog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_XRefLayerColorDialog.Click

        ' Only "CMD_" is stripped here, so the command started is "XRefLayerColorDialog".
        DocCommands.CommandStartFromInternal(NameOf(CMD_XRefLayerColorDialog).Replace("CMD_", ""))

    End Sub
    Private Sub CMD_ElvoniaInternal_BlockDefUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_ElvoniaInternal_BlockDefUpdate.Click
        Dim pPreMessageID As Long = TORTERIOMessaging.MessagesLastID(TORTERIOMessaging.MsgTypes.Exception)

        ' This takes the last five characters of the application directory. For example, a path
        ' ending in "17x64" gives "bin_17x64", which matches the Like pattern below.
        Dim pBinFolderName As String = "bin_" & Strings.Right(My.Application.Info.DirectoryPath, 5)

        Dim pCurrentEventsState As Boolean = DocEvents.EventsActive

        Try

            If pBinFolderName Like "bin_17*" Then

                ' For a bin_17 folder, a LISP expression is sent to the command line instead of
                ' calling the code in-process.
                AcSendCommand("(TORTERIO_BlockDefUpdate)" & vbCr)

            Else
                ' Document events are off during the in-process update. Finally restores the state
                ' saved before the Try, whether or not the update throws.
                DocEvents.EventsActive = False
                BlockDefUpdateLoad.BlockDefUpdateCommands.BlockDefUpdate()

            End If

        Catch ex As Exception
            TORTERIOMessaging.MessageAdd("Unbekannter Fehler bei Aufruf von 'TORTERIO_BlockDefUpdate'", "TORTERIO.Symbolica.UC_SymbolicaMainUI.CMD_ElvoniaInternal_BlockDefUpdate_Click", ex, TORTERIOMessaging.MsgTypes.Exception, False, Nothing)

        Finally
            DocEvents.EventsActive = pCurrentEventsState
        End Try


        ' Any exception message added during the update, including the one from the Catch, is
        ' shown from the saved ID onward.
        If pPreMessageID < TORTERIOMessaging.MessagesLastID(TORTERIOMessaging.MsgTypes.Exception) Then
            TORTERIOMessaging.MessagesShow(pPreMessageID, TORTERIOMessaging.MsgTypes.Exception, Nothing, False, False)
        End If

    End Sub

#End Region


#Region "PDS-Import"

    Private Sub CMD_PdsImport_DirectorySourceSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_PdsImport_DirectorySourceSelect.Click

        Try

            ' The dialog opens at the folder currently typed in the text box. The text box changes
            ' only when the user confirms with OK.
            Dim pFBD As New Windows.Forms.FolderBrowserDialog
            pFBD.SelectedPath = TXT_PdsImport_DirectorySource.Text
            pFBD.ShowNewFolderButton = False

            If pFBD.ShowDialog() = Windows.Forms.DialogResult.OK Then

                TXT_PdsImport_DirectorySource.Text = pFBD.SelectedPath

            End If
            pFBD.Dispose()

        Catch ex As Exception
            MsgBox(Symbolica_UiMain.getResStr("Error selecting directory"))
        End Try


    End Sub
    Private Sub CMD_PdsImport_DirectoryDestSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_PdsImport_DirectoryDestSelect.Click

        Try

            Dim pFBD As New Windows.Forms.FolderBrowserDialog
            pFBD.SelectedPath = TXT_PdsImport_DirectoryDest.Text
            pFBD.ShowNewFolderButton = False

            If pFBD.ShowDialog() = Windows.Forms.DialogResult.OK Then

                TXT_PdsImport_DirectoryDest.Text = pFBD.SelectedPath

            End If
            pFBD.Dispose()

        Catch ex As Exception
            MsgBox(Symbolica_UiMain.getResStr("Error selecting directory"))
        End Try


    End Sub

    ''' <summary>
    ''' The form values go into the shared DocCommands fields before they are checked. They are
    ''' written even when the import is later cancelled.
    ''' </summary>
    Private Sub CMD_PdsImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_PDS_Import.Click
        Dim pProcess As Boolean = True
        DocCommands.PDSImport_CurrentDwgOnly = CHK_PdsImport_CurrentFileOnly.Checked
        DocCommands.PDSImport_DirSource = TXT_PdsImport_DirectorySource.Text
        DocCommands.PDSImport_DirDest = TXT_PdsImport_DirectoryDest.Text

        ' Any type text containing "DIMENSION ERASE", in any casing, runs as type "PDS" with
        ' dimension erasing on. Any other text is passed on uppercased, so "pds" becomes "PDS".
        If COMB_PdsImport_Type.Text.ToUpper.Contains("DIMENSION ERASE") Then
            DocCommands.PDSImport_Type = "PDS"
            DocCommands.PDSImport_eraseDimension = True
        Else
            DocCommands.PDSImport_Type = COMB_PdsImport_Type.Text.ToUpper
            DocCommands.PDSImport_eraseDimension = False
        End If

        ' The source directory is checked only when the import covers more than the current
        ' drawing. The empty Then branch means the path is valid.
        If Not CHK_PdsImport_CurrentFileOnly.Checked Then
            If DocCommands.PDSImport_DirSource IsNot Nothing _
                    AndAlso DocCommands.PDSImport_DirSource.Length > 0 _
                    AndAlso My.Computer.FileSystem.DirectoryExists(DocCommands.PDSImport_DirSource) Then
            Else
                MsgBox("Source-Directory does not exist, function cancelled")
                pProcess = False
            End If
        End If

        ' The destination is always checked, and the user is asked about creating it even if the
        ' source check has already cancelled the import.
        If DocCommands.PDSImport_DirDest IsNot Nothing _
                AndAlso DocCommands.PDSImport_DirDest.Length > 0 _
                AndAlso My.Computer.FileSystem.DirectoryExists(DocCommands.PDSImport_DirDest) Then
        Else

            ' Answering No cancels the import. Answering Yes creates the directory and then checks
            ' again that it exists.
            If MsgBox("Destination-directory does not exist, create?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Try
                    My.Computer.FileSystem.CreateDirectory(DocCommands.PDSImport_DirDest)

                    If Not My.Computer.FileSystem.DirectoryExists(DocCommands.PDSImport_DirDest) Then
                        MsgBox("Destination-Directory could not be created, function cancelled")
                        pProcess = False
                    End If

                Catch ex As Exception
                    MsgBox("Destination-Directory could not be created, function cancelled")
                    pProcess = False

                End Try
            Else
                pProcess = False
            End If
        End If

        ' The settings are updated only when every check passed, just before the import runs.
        If pProcess Then
            My.Settings.Symbolica_PdsImport_CurrentFileOnly = DocCommands.PDSImport_CurrentDwgOnly
            My.Settings.Symbolica_PdsImport_DirectorySource = DocCommands.PDSImport_DirSource
            My.Settings.Symbolica_PdsImport_DirectoryDest = DocCommands.PDSImport_DirDest
            ' The combo text is stored as shown, not the uppercased type passed to DocCommands.
            My.Settings.Symbolica_PdsImport_Type = COMB_PdsImport_Type.Text

            DocCommands.PDSImport()

        End If


    End Sub
    Private Sub CHK_PdsImport_CurrentFileOnly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHK_PdsImport_CurrentFileOnly.CheckedChanged
        ' When only the current drawing is imported, the source path is not used, so its text box
        ' and browse button are disabled.
        TXT_PdsImport_DirectorySource.Enabled = Not CHK_PdsImport_CurrentFileOnly.Checked
        CMD_PdsImport_DirectorySourceSelect.Enabled = Not CHK_PdsImport_CurrentFileOnly.Checked
    End Sub

#End Region


#Region "..."

    Private Sub CMD_TransferANLCODEtoSymbols_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_TransferANLCODEtoSymbols.Click

        ' Unlike most buttons here, this calls DocCommands directly instead of starting a command
        ' by name.
        DocCommands.transferANLCODEtoSymbols()

    End Sub
    Private Sub CMD_TransferCODETYPEtoSymbols_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_TransferCODETYPEtoSymbols.Click

        DocCommands.transferCODETYPEtoSymbols()

    End Sub


#End Region


#Region "Heating-Circuit"

    Private Sub CMD_HCLayoutCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_HCLayoutCreate.Click

        ' The heating-circuit buttons pass fixed command names instead of deriving them from the
        ' button name.
        DocCommands.CommandStartFromInternal("SymbolicaHeatingCircuit_CreateLayouts")

    End Sub

    Private Sub OPT_HCLanguage_DE_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OPT_HCLanguage_DE.CheckedChanged
        ' The setting is not written while pIsLoading is set, so filling the form does not
        ' overwrite the stored language.
        If Not pIsLoading Then
            If OPT_HCLanguage_DE.Checked Then
                My.Settings.OMVspec_HeatingBlockLanguage = "DE"
            Else
                My.Settings.OMVspec_HeatingBlockLanguage = "EN"
            End If

        End If
    End Sub
    Private Sub OPT_HCLanguage_EN_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OPT_HCLanguage_EN.CheckedChanged
        If Not pIsLoading Then
            ' Both language handlers derive the setting from the DE button. Whichever of the pair
            ' raises the event, the stored value is the same.
            If OPT_HCLanguage_DE.Checked Then
                My.Settings.OMVspec_HeatingBlockLanguage = "DE"
            Else
                My.Settings.OMVspec_HeatingBlockLanguage = "EN"
            End If

        End If
    End Sub

    Private Sub CMD_HCBlockInsert_HCStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_HCBlockInsert_HCStart.Click

        DocCommands.CommandStartFromInternal("SymbolicaHeatingCircuit_InsertBlock_HCStart")

    End Sub
    Private Sub CMD_HCBlockInsert_HCEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_HCBlockInsert_HCEnd.Click

        DocCommands.CommandStartFromInternal("SymbolicaHeatingCircuit_InsertBlock_HCEnd")

    End Sub
    Private Sub CMD_HCBlockInsert_HCDivDescription_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_HCBlockInsert_HCDivDescription.Click

        DocCommands.CommandStartFromInternal("SymbolicaHeatingCircuit_InsertBlock_HCDivDescription")

    End Sub
    Private Sub CMD_HCBlockInsert_HCPLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_HCBlockInsert_HCPLine.Click

        DocCommands.CommandStartFromInternal("SymbolicaHeatingCircuit_DrawPLine")

    End Sub
    Private Sub CMD_HCPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_HCPrint.Click
        DocCommands.CommandStartFromInternal("SymbolicaHeatingCircuit_PublishToPDF")

    End Sub

#End Region


#Region "ELVONIA-WinGuardPrep"

    ''' <summary>
    ''' One handler serves two buttons. The sender's Name chooses between the PrepWinguard and
    ''' wgbatch commands further down.
    ''' </summary>
    Private Sub CMD_ElvoniaInternal_WinGuardPrep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_ElvoniaInternal_WinGuardPrep.Click, CMD_ElvoniaInternal_WinGuardPrepBatch.Click
        Dim pPreMessageID As Long = TORTERIOMessaging.MessagesLastID(TORTERIOMessaging.MsgTypes.Exception)
        Dim pModuleDllName As String
        ' For example, version 18 with minor "2..." on 64-bit gives
        ' "TORTERIO_WinguardPrep_18_02_x64.dll".
        pModuleDllName = "TORTERIO_WinguardPrep_" & AcadApp_VersionMain & "_" & Format(Val(Strings.Left(AcadApp_VersionMinor, 1)), "00")
        ' A 64-bit host loads the "_x64" variant of the module.
        If Not running32BIT(False) Then pModuleDllName = pModuleDllName & "_x64"
        pModuleDllName = pModuleDllName & ".dll"


        ' The module folder is the application directory with "_WGP" appended. If it does not
        ' exist, the handler does nothing and adds no message.
        If My.Computer.FileSystem.DirectoryExists(My.Application.Info.DirectoryPath & "_WGP") Then
            Dim pFILEDIA As Integer = Application.GetSystemVariable("FILEDIA")
            ' The events state and FILEDIA are both captured before the Try and restored in
            ' Finally. The events state is therefore switched back when this handler returns.
            Dim pCurrentEventsState As Boolean = DocEvents.EventsActive
            Try
                Application.SetSystemVariable("FILEDIA", 0)
                If Not getAssemblyLoaded(pModuleDllName) Then
                    Dim pModuleDLLPath As String = My.Computer.FileSystem.CombinePath(My.Application.Info.DirectoryPath & "_WGP", pModuleDllName)
                    AcSendCommand("_NETLOAD" & vbCr & pModuleDLLPath.Replace("\", "/") & vbCr)

                End If

                If getAssemblyLoaded(pModuleDllName) Then

                    ' The string starts as twenty "0" characters, whose digit sum is 0.
                    Dim pRandomNumberString As String = Space(20).Replace(" ", "0")
                    Dim pRandomNrCount As Integer = 5000

                    ' Each pass first raises the digit sum to at least 103 and then lowers it to
                    ' at most 103. At most 5000 passes are made to reach exactly 103.
                    Do While Not getQSum(pRandomNumberString) = 103 AndAlso pRandomNrCount > 0

                        Try
                            ' While the sum is below 103, a random digit from 0 to 9 is written at
                            ' a random position.
                            While getQSum(pRandomNumberString) < 103
                                Dim pAddNr As String = CInt(Rnd() * 9).ToString
                                Dim pAddPos As Integer = CInt(Rnd() * 20)
                                If pAddPos = 0 Then
                                    pRandomNumberString = pAddNr & Mid(pRandomNumberString, 1)
                                ElseIf pAddPos = 19 Then
                                    pRandomNumberString = Mid(pRandomNumberString, 2, 19) & pAddNr
                                Else
                                    pRandomNumberString = Mid(pRandomNumberString, 1, pAddPos - 1) & pAddNr & Mid(pRandomNumberString, pAddPos + 1)
                                End If
                            End While

                            ' While the sum is above 103, a random position from 1 to 20 is
                            ' picked. Its digit is lowered by one only if it is above "0", so
                            ' zeros are left alone.
                            While getQSum(pRandomNumberString) > 103
                                Dim pAddPos As Integer = CInt(Rnd() * 19) + 1
                                Dim pAddNrStr As String = Mid(pRandomNumberString, pAddPos, 1)
                                If pAddNrStr > "0" Then

                                    pAddNrStr = CInt(Val(pAddNrStr) - 1).ToString
                                    If pAddPos = 0 Then
                                        pRandomNumberString = pAddNrStr & Mid(pRandomNumberString, 1)
                                    ElseIf pAddPos = 19 Then
                                        pRandomNumberString = Mid(pRandomNumberString, 2, 19) & pAddNrStr
                                    Else
                                        pRandomNumberString = Mid(pRandomNumberString, 1, pAddPos - 1) & pAddNrStr & Mid(pRandomNumberString, pAddPos + 1)
                                    End If

                                End If
                            End While

                        Catch ex As Exception

                        End Try

                        ' An exception inside a pass is swallowed by the empty Catch and only uses
                        ' up one of the 5000 passes.
                        pRandomNrCount = pRandomNrCount - 1
                    Loop

                    ' If no pass reached a sum of exactly 103, a fixed string is used instead.
                    If Not getQSum(pRandomNumberString) = 103 Then
                        pRandomNumberString = "0X07508X2X310786X7X4".Replace("X", "9")
                    End If

                    Select Case CType(sender, Windows.Forms.Control).Name
                        Case CMD_ElvoniaInternal_WinGuardPrep.Name
                            ' Document events are switched off before the command is sent. The
                            ' Finally block then restores the state saved at the start.
                            DocEvents.EventsActive = False
                            AcSendCommand("PrepWinguard" & vbCr & pRandomNumberString & vbCr)
                        Case CMD_ElvoniaInternal_WinGuardPrepBatch.Name
                            DocEvents.EventsActive = False
                            AcSendCommand("wgbatch" & vbCr & pRandomNumberString & vbCr)
                    End Select


                Else
                    TORTERIOMessaging.MessageAdd("Error loading assembly for Drawing-Preparation WGP", NameOf(CMD_ElvoniaInternal_WinGuardPrep_Click), Nothing, TORTERIOMessaging.MsgTypes.Exception, False, Nothing)
                End If

            Catch ex As Exception
                TORTERIOMessaging.MessageAdd("Error calling Drawing-Preparation WGP", NameOf(CMD_ElvoniaInternal_WinGuardPrep_Click), ex, TORTERIOMessaging.MsgTypes.Exception, False, Nothing)

            Finally
                DocEvents.EventsActive = pCurrentEventsState
                Application.SetSystemVariable("FILEDIA", pFILEDIA)
            End Try

        Else
        End If
        If pPreMessageID < TORTERIOMessaging.MessagesLastID(TORTERIOMessaging.MsgTypes.Exception) Then
            TORTERIOMessaging.MessagesShow(pPreMessageID, TORTERIOMessaging.MsgTypes.Exception, Nothing, False, False)
        End If

    End Sub
    ''' <summary>
    ''' Case-insensitive match on the end of CodeBase. A shorter name matches any loaded DLL ending
    ''' with it, e.g. "Dialog.dll" matches "TORTERIO_LayerStrukturDialog.dll".
    ''' </summary>
    Private Function getAssemblyLoaded(ByVal ChkStr As String) As Boolean
        ' The function returns True on the first loaded assembly whose CodeBase ends with the
        ' name, and False when none does.
        getAssemblyLoaded = False

        For Each pCurrentAssembly As System.Reflection.Assembly In My.Application.Info.LoadedAssemblies

            If pCurrentAssembly.CodeBase.ToUpper.EndsWith(ChkStr.ToUpper) Then
                getAssemblyLoaded = True
                Exit For
            End If


        Next
    End Function
    ''' <summary>
    ''' The function adds up Val of each character. A non-digit character counts as 0, so "0907"
    ''' gives 16.
    ''' </summary>
    Private Function getQSum(ByVal Str As String) As Integer
        getQSum = 0
        For Each c As Char In Str
            getQSum = getQSum + CInt(Val(c.ToString))
        Next
    End Function


#End Region




    Private Sub COMB_PdsImport_Type_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles COMB_PdsImport_Type.SelectedIndexChanged
        ' Changing the selection saves the type setting at once. The import button, by contrast,
        ' stores it only when the import goes ahead.
        My.Settings.Symbolica_PdsImport_Type = COMB_PdsImport_Type.Text
        My.Settings.Save()

    End Sub
End Class
