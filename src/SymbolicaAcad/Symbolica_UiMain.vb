' Loads a palette-based user interface into the CAD host when the assembly starts, and provides
' commands that show, unload and drive it. On load, the nested initializer checks the license and
' derives the apps folder from the assembly's own location. It then loads resource strings, copies
' plot and font files into the host's folders, builds the palette with its tabs and switches on
' document events. Each of these steps runs only while no new error is reported for the message
' filter ID taken at the start. All state sits in shared fields of the outer class, so the
' initializer, the commands and the translation helpers share one palette, one set of controls and
' one resource-string object. myFinalize releases these and sets them to Nothing, which lets
' SymbolicaLoad rebuild the interface later. Resource strings must exist before the UI is built,
' and the palette must exist before its tabs are named.
Imports TORTERIO.TORTERIOTools
Imports TORTERIO.TORTERIOTools.TORTERIOMessaging
Imports TORTERIO.TORTERIOAcadConn

Imports Teigha.DatabaseServices
Imports Teigha.Runtime

Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput

Imports BrxMgd = Teigha
Imports System.IO

Namespace SymbolicaAcad
''' <summary>
''' Holds the shared UI state and the translation helpers, with the startup code and the commands as
''' nested classes that read and write the same private shared fields.
''' </summary>
Public Class Symbolica_UiMain

#Region "FieldsAndProperties"
    ''''''''''' nur für Debug - automatischen Load beim StartUp 
    Const AutoLoad As Boolean = True

    ''' <summary>
    ''' The one palette set for the session. Nothing means the UI has not been built or was
    ''' unloaded, and SymbolicaLoad uses exactly this test to decide whether to rebuild.
    ''' </summary>
    Private Shared pSymbolicaPalette As Bricscad.Windows.PaletteSet
    ''' <summary>
    ''' Each tab control is created at most once by InitializeValues_UserInterface and kept until
    ''' myFinalize sets it back to Nothing.
    ''' </summary>
    Private Shared pSymbolicaMainUI As UC_SymbolicaMainUI
    Private Shared pSymbolicaELVONIAExport As UC_SymbolicaELVONIAExport
    Private Shared pSymbolicaProperties As UC_SymbolicaProperties
    Private Shared pSymbolicaDevEnv As UC_SymbolicaDevEnv
    Private Shared pSymbolicaELVONIADwgToPartner As UC_SymbolicaELVONIADwgToPartner

    ''' <summary>
    ''' Created by InitializeValues_ResStrings. myFinalize does not release it, so translations stay
    ''' available across an unload and a later SymbolicaLoad.
    ''' </summary>
    Private Shared pResStrings As TORTERIOResStrings

    ''' <summary>
    ''' Starts True so that Initialize runs the license check once. Once the check fails, it stays
    ''' False and SymbolicaLoad refuses to build anything.
    ''' </summary>
    Private Shared isRegistered As Boolean = True
    ''' <summary>
    ''' Decides whether the fifth tab is added to the palette and whether translateUserControls
    ''' names and translates it.
    ''' </summary>
    Friend Shared isRegisteredOMVinternalTools As Boolean = True
#End Region


    ''' <summary>
    ''' Before InitializeValues_ResStrings has run, the key itself is returned. For example,
    ''' getResStr("MainMenu") yields "MainMenu", so early messages still show readable text.
    ''' </summary>
    Public Shared Function getResStr(Str As String) As String
        If pResStrings IsNot Nothing Then
            Return pResStrings.getResStr([str])
        Else
            Return [str]
        End If
    End Function

    ''' <summary>
    ''' Renames the palette tabs by index, so the indexes must match the order in which
    ''' InitializeValues_UserInterface adds them: main menu 0, export 1, properties 2, development
    ''' 3, exchange 4. It needs both the palette and pResStrings to exist, or the indexing throws.
    ''' </summary>
    Public Shared Function translateUserControls() As Boolean
        Dim ret As Boolean = True

        Dim nTab As Integer = 0

        pSymbolicaPalette(nTab).Name = getResStr("MainMenu")
        nTab += 1
        pSymbolicaPalette(nTab).Name = getResStr("ELVONIAExport")
        nTab += 1
        pSymbolicaPalette(nTab).Name = getResStr("AppProperties")
        nTab += 1
        pSymbolicaPalette(nTab).Name = getResStr("DevEnv")

        ' Index 4 exists only when the exchange tab was added. That tab is added under the same
        ' flag, which keeps this access within range.
        If isRegisteredOMVinternalTools Then
            pSymbolicaPalette(4).Name = getResStr("ELVONIADwgExchange")
        End If
        ' The two tool tip objects of these controls are passed along so their texts are
        ' translated together with the controls.
        pResStrings.translateControls(pSymbolicaMainUI, {pSymbolicaMainUI.ToolTipMain, pSymbolicaMainUI.ToolTipSubInfo})
        pResStrings.translateControls(pSymbolicaELVONIAExport, {pSymbolicaELVONIAExport.ToolTipMain, pSymbolicaELVONIAExport.ToolTipSubInfo})
        pResStrings.translateControls(pSymbolicaProperties)
        pResStrings.translateControls(pSymbolicaDevEnv)
        If isRegisteredOMVinternalTools Then
            pResStrings.translateControls(pSymbolicaELVONIADwgToPartner)
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Translates any other form with the same resource-string object. It relies on pResStrings
    ''' having been created by the startup code.
    ''' </summary>
    Public Shared Function translateForm(ByRef FormObj As Windows.Forms.Form, Optional ByRef ToolTips As Windows.Forms.ToolTip() = Nothing) As Boolean
        Dim ret As Boolean = True

        pResStrings.translateControls(FormObj, ToolTips)

        Return ret
    End Function

    ''' <summary>
    ''' Each of these three properties returns Nothing before the UI is built and after an unload.
    ''' The ExportDms commands go through ExportUI.
    ''' </summary>
    Public Shared ReadOnly Property MainUI As UC_SymbolicaMainUI
        Get
            Return pSymbolicaMainUI
        End Get
    End Property

    Public Shared ReadOnly Property ExportUI As UC_SymbolicaELVONIAExport
        Get
            Return pSymbolicaELVONIAExport
        End Get
    End Property

    Public Shared ReadOnly Property ExchangeUI As UC_SymbolicaELVONIADwgToPartner
        Get
            Return pSymbolicaELVONIADwgToPartner
        End Get
    End Property


    ''' <summary>
    ''' The result depends on TORTERIOAcadAppsPath, which Initialize sets; before that it checks
    ''' under the stored setting.
    ''' </summary>
    Public Shared Function TORTERIOLayerStructureDialogExists() As Boolean
        Return My.Computer.FileSystem.DirectoryExists(My.Computer.FileSystem.CombinePath(My.Settings.TORTERIOAcadAppsPath, "TORTERIO_LayerStrukturDialog"))
    End Function

    Public Class SymbolicaInitialize
        Implements Teigha.Runtime.IExtensionApplication

        ''' <summary>
        ''' Runs when the host loads the assembly. Each later step is guarded by MessagesErrOccured
        ''' against lMessagesFilterID, so the first step that records an error stops all the steps
        ''' after it. The Boolean results of the InitializeValues_ functions are not used here.
        ''' </summary>
        Sub Initialize() Implements BrxMgd.Runtime.IExtensionApplication.Initialize
            Dim bDebug As Boolean = False

            ' Taken before any work, so that only messages added during this load count as errors
            ' at the checks below.
            Dim lMessagesFilterID As Long = MessagesLastID(MsgTypes.mfilter_Files)
            ' The file's last write time, formatted as yyyyMMdd, is one of the inputs to the
            ' registration check.
            Dim fi As New System.IO.FileInfo(Reflection.Assembly.GetExecutingAssembly().Location)


            If Symbolica_UiMain.isRegistered Then
                ' A machine whose upper-cased name contains DEVWORKSTATION counts as registered
                ' without calling the registration check. OrElse also skips the check in that
                ' case.
                Symbolica_UiMain.isRegistered = My.Computer.Name.ToUpper Like "*DEVWORKSTATION*" OrElse _
                                                TORTERIO.RegUpdate.Registration.Registration.TORTERIO_isregistered("SYMBOLICA_OMVintern", "5007", My.Application.Info.Version.Major.ToString(), fi.LastWriteTime.ToString("yyyyMMdd"), False, False, "", False)
            End If

            If Symbolica_UiMain.isRegistered Then
                If bDebug Then MsgBox("SYMBOLICA loading (1)")
                ' Nothing else loads unless the connection to the host succeeds. A failed
                ' connection only adds a message, which the final check then shows.
                If TORTERIOAcConn.AcConnect Then
                    If bDebug Then MsgBox("SYMBOLICA loading (2)")

                    Dim sExecutingAssembly As String, sTORTERIOPath1 As String, sTORTERIOPath2 As String, sTORTERIOPath3 As String
                    sExecutingAssembly = Reflection.Assembly.GetExecutingAssembly().Location
                    ' Climbs three folders up from the assembly file. For example,
                    ' C:\A\B\C\D\x.dll gives C:\A\B\C\D, then C:\A\B\C, then C:\A\B, and the
                    ' setting becomes "C:\A\B\". Every later file path is built on this setting.
                    sTORTERIOPath1 = Left(sExecutingAssembly, sExecutingAssembly.LastIndexOf("\"))
                    sTORTERIOPath2 = Left(sTORTERIOPath1, sTORTERIOPath1.LastIndexOf("\"))
                    sTORTERIOPath3 = Left(sTORTERIOPath2, sTORTERIOPath2.LastIndexOf("\"))
                    My.Settings.TORTERIOAcadAppsPath = sTORTERIOPath3 & "\"

                    If bDebug Then MsgBox("SYMBOLICA loading (3)")

                    Symbolica_UiMain.isRegisteredOMVinternalTools = True

                    If bDebug Then MsgBox("SYMBOLICA loading (4)")
                    Try
                        ' This step must come first: getResStr falls back to raw keys until it has
                        ' run, and the resource database path depends on the apps path set just
                        ' above.
                        If Not MessagesErrOccured(lMessagesFilterID) Then SymbolicaInitialize.InitializeValues_ResStrings()
                        If bDebug Then MsgBox("SYMBOLICA loading (5)")
                        If Not MessagesErrOccured(lMessagesFilterID) Then TORTERIOAcConn.AcSendMessage(getResStr("Loading Symbolica-Modules:"), True, False, True)
                        If bDebug Then MsgBox("SYMBOLICA loading (6)")
                        If Not MessagesErrOccured(lMessagesFilterID) Then SymbolicaInitialize.InitializeValues_BlockCalcAtt()
                        If bDebug Then MsgBox("SYMBOLICA loading (7)")
                        If Not MessagesErrOccured(lMessagesFilterID) Then SymbolicaInitialize.InitializeValues_Lisp()
                        If bDebug Then MsgBox("SYMBOLICA loading (8)")
                        If Not MessagesErrOccured(lMessagesFilterID) Then SymbolicaInitialize.InitializeValues_PrintConfigFiles()
                        If bDebug Then MsgBox("SYMBOLICA loading (9)")
                        If Not MessagesErrOccured(lMessagesFilterID) Then SymbolicaInitialize.InitializeValues_PrintConfigFiles2()
                        If bDebug Then MsgBox("SYMBOLICA loading (10a)")
                        If Not MessagesErrOccured(lMessagesFilterID) Then SymbolicaInitialize.InitializeValues_FontFiles()
                        If bDebug Then MsgBox("SYMBOLICA loading (10b)")
                        ' The UI is translated right after it is built, because
                        ' translateUserControls indexes tabs that only exist once
                        ' InitializeValues_UserInterface has added them.
                        If Not MessagesErrOccured(lMessagesFilterID) Then
                            SymbolicaInitialize.InitializeValues_UserInterface()
                            translateUserControls()
                        End If
                        If bDebug Then MsgBox("SYMBOLICA loading (11)")
                        If Not MessagesErrOccured(lMessagesFilterID) Then SymbolicaInitialize.InitializeValues_AcadEvents()
                        If bDebug Then MsgBox("SYMBOLICA loading (12)")
                        ' SymbolicaLoad finds the palette already built here, so it only attaches
                        ' missing events and shows the palette.
                        If Not MessagesErrOccured(lMessagesFilterID) Then Symbolica_UiMain.SymbolicaCommands.SymbolicaLoad()
                    Catch ex As System.Exception
                        ' An exception from any step lands here as a message, so the final check
                        ' below still shows it and tears the module down.
                        TORTERIOMessaging.MessageAdd(getResStr("Could not initialize SYMBOLICA"),
                                                "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaInitialize.Initialize",
                                                ex, MsgTypes.mfilter_Files, False, Nothing)
                    End Try
                Else
                    TORTERIOMessaging.MessageAdd(getResStr("Could not initialize SYMBOLICA (TORTERIOAcConn)"),
                                            "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaInitialize.Initialize",
                                            Nothing, MsgTypes.mfilter_Files, False, Nothing)
                End If
            Else
                ' A failed license adds a message and clears the flag, so the SymbolicaLoad
                ' command refuses to build the UI later.
                TORTERIOMessaging.MessageAdd("Error registering/activating SYMBOLICA-License" & vbCrLf & "Please contact the software vendor (hotline@vendor.example)", "Lizenztest SYMBOLICA_ELVONIA", Nothing, MsgTypes.mfilter_Files, False, Nothing)
                Symbolica_UiMain.isRegistered = False
            End If


            ' On any recorded error the messages are shown and everything built so far is
            ' released. Only a license failure also throws, so the load itself fails.
            If MessagesErrOccured(lMessagesFilterID) Then
                MessagesShow(lMessagesFilterID, MsgTypes.mfilter_Files, Nothing, False, False)
                Terminate()

                If Not Symbolica_UiMain.isRegistered Then Throw New Exception("Licensing Error")
            End If

            If bDebug Then MsgBox("SYMBOLICA loading (6)")
        End Sub


        ''' <summary>
        ''' Also called from Initialize after a failed load, so it must cope with fields that were
        ''' never set. myFinalize checks each one for Nothing.
        ''' </summary>
        Sub Terminate() Implements BrxMgd.Runtime.IExtensionApplication.Terminate
            myFinalize()
        End Sub


        ''' <summary>
        ''' Releases any earlier resource object before creating a new one, so a repeated call does
        ''' not leave two open. The result is whatever IsInitialized reports after the SQLite
        ''' resource file has been opened in the configured language.
        ''' </summary>
        Public Shared Function InitializeValues_ResStrings() As Boolean
            '' create the TORTERIOResStrings-Object
            If pResStrings IsNot Nothing Then
                pResStrings.myFinalize()
                pResStrings = Nothing
            End If

            pResStrings = New TORTERIOResStrings
            ' The database path is the apps path joined directly with the resource file name
            ' setting. This relies on TORTERIOAcadAppsPath ending in a backslash, as Initialize
            ' writes it.
            pResStrings.setResDatabase_SQLite(My.Settings.TORTERIOAcadAppsPath & My.Settings.ResourceFileName, My.Settings.SymbolicaLanguageCode, False)

            Return (pResStrings.IsInitialized)
        End Function

        Public Shared Function InitializeValues_BlockCalcAtt() As Boolean
            Dim bRet As Boolean = False


            Try
                ' Hands the shared resource-string object to TORTERIOBlockCalcAtt, so its texts
                ' come out in the same language.
                TORTERIOBlockCalcAtt.ResStrings = pResStrings

                TORTERIOAcConn.AcSendMessage("TORTERIOBlockCalcAtt " & getResStr("loaded"), True, False, True)
            Catch ex As System.Exception
                TORTERIOMessaging.MessageAdd("Error initializing TORTERIOBlockCalcAtt",
                                        "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaInitialize.InitializeValues_BlockCalcAtt",
                                        ex, MsgTypes.mfilter_Files, False, Nothing)
            End Try

            Return bRet
        End Function

        ''' <summary>
        ''' Returns True, and the Try block is empty.
        ''' </summary>
        Public Shared Function InitializeValues_Lisp() As Boolean
            Dim bRet As Boolean = True

            Try
                '' Register Lisp-Functions
            Catch ex As System.Exception
                TORTERIOMessaging.MessageAdd("Error initializing LispFunctions",
                                        "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaInitialize.InitializeValues_Lisp",
                                        ex, MsgTypes.mfilter_Files, False, Nothing)
            End Try

            Return bRet
        End Function

        ''' <summary>
        ''' Copies the TIFF plot configuration, its .pmp file and the black-and-white plot style
        ''' into the host's printer folders, overwriting copies already there. The first missing
        ''' source file throws, so the copies after it are skipped and the function returns False.
        ''' </summary>
        Public Shared Function InitializeValues_PrintConfigFiles() As Boolean
            Dim bRet As Boolean = False

            Try
                Dim sSourceFolder As String = My.Settings.TORTERIOAcadAppsPath & "SymbolicaNET\PlotDescriptions\"
                Dim acad As BricscadApp.AcadApplication = TORTERIOAcConn.AcadAppCOM
                Dim sFileName As String = ""

                'TIFF-Plotter
                sFileName = "ELVONIA_TiffFileOut.pc3"
                My.Computer.FileSystem.CopyFile(sSourceFolder & sFileName, acad.Preferences.Files.PrinterConfigPath & "\" & sFileName, True)
                'TIFF-PMP
                sFileName = "TIFF Version 6 (CCITT G4 2D-Komprimierung).pmp"
                ' The .pmp file goes into the PMP subfolder of the printer configuration path,
                ' next to its .pc3.
                My.Computer.FileSystem.CopyFile(sSourceFolder & sFileName, acad.Preferences.Files.PrinterConfigPath & "\PMP\" & sFileName, True)
                'schwarz-weiß-ctb
                sFileName = "ELVONIA_BlackWhite.ctb"
                My.Computer.FileSystem.CopyFile(sSourceFolder & sFileName, acad.Preferences.Files.PrinterStyleSheetPath & "\" & sFileName, True)

                bRet = True
            Catch ex As System.Exception
                TORTERIOMessaging.MessageAdd("Error preparing plot-config-files",
                                        "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaInitialize.InitializeValues_PrintConfigFiles",
                                        ex, MsgTypes.mfilter_Files, False, Nothing)
            End Try

            Return bRet
        End Function

        ''' <summary>
        ''' The PDF pair is optional. A missing .pc3 or .pmp returns False without any message, so
        ''' startup continues.
        ''' </summary>
        Public Shared Function InitializeValues_PrintConfigFiles2() As Boolean
            Dim bRet As Boolean = False

            Try
                Dim sSourceFolder As String = My.Settings.TORTERIOAcadAppsPath & "SymbolicaNET\PlotDescriptions\"
                Dim acad As BricscadApp.AcadApplication = TORTERIOAcConn.AcadAppCOM
                Dim sFileName As String = ""

                sFileName = "ELVONIA_PdfFileOut_AdobePro9.pc3"
                If My.Computer.FileSystem.FileExists(sSourceFolder & sFileName) Then
                    My.Computer.FileSystem.CopyFile(sSourceFolder & sFileName, acad.Preferences.Files.PrinterConfigPath & "\" & sFileName, True)
                    bRet = True
                End If
                ' The .pmp is copied only when its source is there as well.
                sFileName = "ELVONIA_PdfFileOut_AdobePro9.pmp"
                ' A missing .pc3 leaves bRet False, so the .pmp is skipped. A copied .pc3 with a
                ' missing .pmp also gives False, although the .pc3 copy stays in place.
                If bRet AndAlso My.Computer.FileSystem.FileExists(sSourceFolder & sFileName) Then
                    My.Computer.FileSystem.CopyFile(sSourceFolder & sFileName, acad.Preferences.Files.PrinterConfigPath & "\PMP\" & sFileName, True)
                Else
                    bRet = False
                End If
            Catch ex As System.Exception
                ' Unlike the missing-file cases, an exception here does add a message.
                TORTERIOMessaging.MessageAdd2("Error preparing plot-config-files", ex, MsgTypes.mfilter_Files, False, Nothing)
                bRet = False
            End Try

            Return bRet
        End Function

        ''' <summary>
        ''' Copies every *.shx file from the apps fonts folder into each support-path entry that
        ''' ends in \FONTS and lacks it. If no such folder holds them afterwards, the fonts go to the
        ''' first user support folder instead. An empty source folder returns False with no message.
        ''' </summary>
        Public Shared Function InitializeValues_FontFiles() As Boolean
            Dim bRet As Boolean = False

            Try
                '' get the font_filepath
                Dim sSourceFolder As String = My.Computer.FileSystem.CombinePath(My.Settings.TORTERIOAcadAppsPath, "SymbolicaNET\fonts\")
                ' Only the top level of the fonts folder is searched. When it holds no .shx file,
                ' nothing else runs and the function returns False.
                Dim collFontFiles As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(sSourceFolder, FileIO.SearchOption.SearchTopLevelOnly, "*.shx")
                If collFontFiles IsNot Nothing AndAlso collFontFiles.Count > 0 Then
                    '' get the supportfile-path
                    Dim acad As BricscadApp.AcadApplication = TORTERIOAcConn.AcadAppCOM
                    Dim sSuppPath As String = acad.Preferences.Files.SupportPath
                    ' The Contains and EndsWith tests below read each entry upper-cased and with
                    ' slashes replaced, so they match regardless of case and separator, while the
                    ' fonts are copied into the entry as written. Entries ending in a backslash
                    ' do not match EndsWith.
                    Dim sSuppPaths() As String = sSuppPath.Split(";"c)
                    Dim sUserFontFolder As String = ""
                    Dim bCopied As Boolean = False

                    For Each sSuppFolder As String In sSuppPaths
                        ' For example, "c:/users/u/support" becomes the key "C:\USERS\U\SUPPORT".
                        ' It qualifies as the user folder, but only if no earlier entry did.
                        Dim sSuppFolderKey As String = sSuppFolder.ToUpper.Replace("/", "\")
                        If String.IsNullOrWhiteSpace(sUserFontFolder) AndAlso sSuppFolderKey.Contains("\USERS\") AndAlso
                           sSuppFolderKey.EndsWith("\SUPPORT") Then
                            sUserFontFolder = sSuppFolder
                        End If

                        ' With a fonts source of a.shx and b.shx, and an entry "D:\cad\Fonts" that
                        ' already holds a.shx, only b.shx is copied. bAllCopied stays True and
                        ' that entry counts.
                        If sSuppFolderKey.EndsWith("\FONTS") Then
                            ' copyFile copies only a missing font and is True whenever the font is
                            ' there afterwards, so fonts copied at an earlier start count. The folder
                            ' counts only when it holds every font.
                            Dim bAllCopied As Boolean = True
                            For Each sFontFilePath As String In collFontFiles
                                ' copyFile is called before the AndAlso test, so a failed font
                                ' does not stop the attempt on the remaining fonts.
                                bAllCopied = copyFile(sFontFilePath, sSuppFolder) AndAlso bAllCopied
                            Next
                            bCopied = bCopied OrElse bAllCopied
                        End If
                    Next

                    ' The fallback runs only when no fonts folder holds the fonts.
                    If Not bCopied Then
                        ' If no entry matched the user support pattern, the fallback does nothing
                        ' and bCopied stays False.
                        If Not String.IsNullOrEmpty(sUserFontFolder) Then
                            bCopied = True
                            For Each sFontFilePath As String In collFontFiles
                                ' The user folder counts only when every font is present there
                                ' afterwards.
                                bCopied = copyFile(sFontFilePath, sUserFontFolder) AndAlso bCopied
                            Next
                        End If
                    End If

                    If bCopied Then
                        bRet = True
                    Else
                        ' The message lists every font that was to be copied, one per line, after
                        ' the heading.
                        TORTERIOMessaging.MessageAdd2("Error copying font(s) to support folder" & vbCrLf & Join(collFontFiles.ToArray(), vbCrLf), Nothing, CType(160, MsgTypes), False, Nothing)
                        bRet = False
                    End If
                End If
            Catch ex As System.Exception
                TORTERIOMessaging.MessageAdd2("Error preparing font-files", ex, CType(160, MsgTypes), False, Nothing)
                bRet = False
            End Try

            Return bRet
        End Function

        ''' <summary>
        ''' Never overwrites an existing destination file. The result is simply whether a file of
        ''' that name exists in DestFolder afterwards, so fonts placed there earlier also count as
        ''' success. Any exception is recorded as a message and gives False.
        ''' </summary>
        Private Shared Function copyFile(ByVal SourceFileName As String, ByVal DestFolder As String) As Boolean
            Dim bRet As Boolean = False

            Try
                ' The destination keeps the source's file name, placed inside DestFolder.
                Dim sDestFilePath As String = My.Computer.FileSystem.CombinePath(DestFolder, My.Computer.FileSystem.GetFileInfo(SourceFileName).Name)

                If Not My.Computer.FileSystem.FileExists(sDestFilePath) Then
                    My.Computer.FileSystem.CopyFile(SourceFileName, sDestFilePath)
                End If

                bRet = My.Computer.FileSystem.FileExists(sDestFilePath)
            Catch ex As System.Exception
                TORTERIOMessaging.MessageAdd2("Error copying file '" & SourceFileName & "' to '" & DestFolder, ex, CType(160, MsgTypes), False, Nothing)
                bRet = False
            End Try

            Return bRet
        End Function

        ''' <summary>
        ''' Builds the palette and its tabs, reusing any controls and palette that already exist.
        ''' The tab captions are read from the resources before the UI culture changes, so they
        ''' follow the resource language setting.
        ''' </summary>
        Public Shared Function InitializeValues_UserInterface() As Boolean
            Dim sMainMenu As String = getResStr("MainMenu")
            Dim sELVONIAExport As String = getResStr("ELVONIAExport")
            Dim sAppProperties As String = getResStr("AppProperties")
            Dim sDevEnv As String = getResStr("DevEnv")
            Dim sOMVsend As String = getResStr("ELVONIADwgExchange")
            Dim bRet As Boolean = True

            Try
                ' This ID is not used again in this function.
                Dim lMessagesFilterID As Long = MessagesLastID(MsgTypes.mfilter_Files)

                If Not (My.Settings.SymbolicaLanguageCode Is Nothing) AndAlso
                   (My.Settings.SymbolicaLanguageCode.Length > 0) Then
                    Try
                        '' CultureInfo anpassen '' "en-US")
                        My.Application.ChangeUICulture(My.Settings.SymbolicaLanguageCode)
                    Catch ex As System.Exception
                        TORTERIOMessaging.MessageAdd("Language-Setting Error, language code '" & My.Settings.SymbolicaLanguageCode & "' not supported on this System",
                                                "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaInitialize.InitializeValues_UserInterface",
                                                Err, MsgTypes.mfilter_Files, False, Nothing)
                        '' Standardsprache setzen
                        My.Application.ChangeUICulture("en-US")
                        My.Settings.SymbolicaLanguageCode = "en-US"
                        My.Settings.Save()
                    End Try
                Else
                    Try
                        Try
                            ' An empty or missing setting is replaced by en-US. The Finally block
                            ' saves it even if changing the culture fails.
                            My.Settings.SymbolicaLanguageCode = "en-US"
                            My.Application.ChangeUICulture(My.Settings.SymbolicaLanguageCode)
                        Catch ex As System.Exception
                            TORTERIOMessaging.MessageAdd("Language-Setting Error, language code '" & My.Settings.SymbolicaLanguageCode & "' not supported on this System",
                                                    "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaInitialize.InitializeValues_UserInterface",
                                                    Err, MsgTypes.mfilter_Files, False, Nothing)
                        End Try
                    Finally
                        My.Settings.Save()
                    End Try
                End If


                Try
                    ' Controls are created only when missing. After myFinalize has set them to
                    ' Nothing, a later call creates fresh ones.
                    If pSymbolicaMainUI Is Nothing Then pSymbolicaMainUI = New UC_SymbolicaMainUI
                    If pSymbolicaELVONIAExport Is Nothing Then pSymbolicaELVONIAExport = New UC_SymbolicaELVONIAExport
                    If pSymbolicaProperties Is Nothing Then pSymbolicaProperties = New UC_SymbolicaProperties
                    If pSymbolicaDevEnv Is Nothing Then pSymbolicaDevEnv = New UC_SymbolicaDevEnv
                    If pSymbolicaELVONIADwgToPartner Is Nothing Then pSymbolicaELVONIADwgToPartner = New UC_SymbolicaELVONIADwgToPartner

                Catch ex As System.Exception
                    TORTERIOMessaging.MessageAdd(getResStr("Error initializing SYMBOLICA-Palettes"),
                                            "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaInitialize.InitializeValues_UserInterface",
                                            Err, MsgTypes.mfilter_Files, False, Nothing)
                    bRet = False
                End Try

                ' A failed connection is only recorded as a message. It does not change bRet, so
                ' the palette is still built.
                If Not TORTERIOAcConn.AcConnect() Then
                    TORTERIOMessaging.MessageAdd(getResStr("Error initializing the AutoCAD-Interface"),
                                            "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaInitialize.InitializeValues_UserInterface",
                                            Nothing, MsgTypes.mfilter_Files, False, Nothing)
                End If

                If bRet AndAlso (pSymbolicaPalette Is Nothing) Then
                    ' The fixed Guid lets the host recognise the palette set as the same one
                    ' across sessions. The caption comes from the resources.
                    pSymbolicaPalette = New Bricscad.Windows.PaletteSet(getResStr("SymbolicaMainUIPal"), New Guid("443F045E-5B30-4850-B373-184B146DC70A"))

                    pSymbolicaPalette.Size = New Drawing.Size(310, 600)
                    ' AcadApp_VersionMain is compared with "18" as a string. Docking is switched
                    ' off when the host's main version falls below that value.
                    If TORTERIOAcConn.AcadApp_VersionMain < "18" Then
                        pSymbolicaPalette.DockEnabled = False
                    End If

                    ' The properties control does not take part in this call. The other four
                    ' controls are handed the palette they live in.
                    pSymbolicaMainUI.setOwnCombos(pSymbolicaPalette)
                    pSymbolicaELVONIAExport.setOwnCombos(pSymbolicaPalette)
                    pSymbolicaDevEnv.setOwnCombos(pSymbolicaPalette)
                    pSymbolicaELVONIADwgToPartner.setOwnCombos(pSymbolicaPalette)

                    If bRet Then
                        Try
                            ' Tabs are added in a fixed order, and each only while every earlier
                            ' tab succeeded. A failure stops the tabs after it, and this order
                            ' defines the indexes used by translateUserControls.
                            pSymbolicaPalette.Add(sMainMenu, pSymbolicaMainUI)
                            TORTERIOAcConn.AcSendMessage("SYMBOLICA-" & sMainMenu & " " & getResStr("loaded"), True, False, True)
                        Catch ex As System.Exception
                            TORTERIOMessaging.MessageAdd(getResStr("Symbolica loading") & "(" & sMainMenu & ") - " & getResStr("Error"),
                                                    "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaInitialize.InitializeValues_UserInterface",
                                                    ex, MsgTypes.mfilter_Files, False, Nothing)
                            bRet = False
                        End Try
                    End If
                    If bRet Then
                        Try
                            pSymbolicaPalette.Add(sELVONIAExport, pSymbolicaELVONIAExport)
                            TORTERIOAcConn.AcSendMessage("SYMBOLICA-" & sELVONIAExport & " " & getResStr("loaded"), True, False, True)
                        Catch ex As System.Exception
                            TORTERIOMessaging.MessageAdd(getResStr("Symbolica loading") & "(" & sELVONIAExport & ") - " & getResStr("Error"),
                                                    "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaInitialize.InitializeValues_UserInterface",
                                                    ex, MsgTypes.mfilter_Files, False, Nothing)
                            bRet = False
                        End Try
                    End If
                    If bRet Then
                        Try
                            pSymbolicaPalette.Add(sAppProperties, pSymbolicaProperties)
                            TORTERIOAcConn.AcSendMessage("SYMBOLICA-" & sAppProperties & " " & getResStr("loaded"), True, False, True)
                        Catch ex As System.Exception
                            TORTERIOMessaging.MessageAdd(getResStr("Symbolica loading") & "(" & sAppProperties & ") - " & getResStr("Error"),
                                                    "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaInitialize.InitializeValues_UserInterface",
                                                    ex, MsgTypes.mfilter_Files, False, Nothing)
                            bRet = False
                        End Try
                    End If
                    If bRet Then
                        Try
                            pSymbolicaPalette.Add(sDevEnv, pSymbolicaDevEnv)
                            TORTERIOAcConn.AcSendMessage("SYMBOLICA-" & sDevEnv & " " & getResStr("loaded"), True, False, True)
                        Catch ex As System.Exception
                            TORTERIOMessaging.MessageAdd(getResStr("Symbolica loading") & "(" & sDevEnv & ") - " & getResStr("Error"),
                                                    "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaInitialize.InitializeValues_UserInterface",
                                                    ex, MsgTypes.mfilter_Files, False, Nothing)
                            bRet = False
                        End Try
                    End If
                    ' The exchange tab also requires isRegisteredOMVinternalTools, matching the
                    ' guard in translateUserControls.
                    If bRet AndAlso isRegisteredOMVinternalTools Then
                        Try
                            pSymbolicaPalette.Add(sOMVsend, pSymbolicaELVONIADwgToPartner)
                            TORTERIOAcConn.AcSendMessage("SYMBOLICA-" & sOMVsend & " " & getResStr("loaded"), True, False, True)
                        Catch ex As System.Exception
                            TORTERIOMessaging.MessageAdd(getResStr("Symbolica loading") & "(" & sOMVsend & ") - " & getResStr("Error"),
                                                    "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaInitialize.InitializeValues_UserInterface",
                                                    ex, MsgTypes.mfilter_Files, False, Nothing)
                            bRet = False
                        End Try
                    End If
                End If
            Catch ex As System.Exception
                TORTERIOMessaging.MessageAdd(getResStr("Error initializing SYMBOLICA-Userinterface"),
                                        "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaInitialize.InitializeValues_UserInterface",
                                        ex, MsgTypes.mfilter_Files, False, Nothing)
                bRet = False
            End Try

            Return bRet
        End Function

        ''' <summary>
        ''' Links the document events to the host's document collection and switches them on.
        ''' SymbolicaLoad calls this again when the collection has been cleared by an unload.
        ''' </summary>
        Public Shared Function InitializeValues_AcadEvents() As Boolean
            Dim bRet As Boolean = True

            Try
                DocEvents.AcadDocColl = TORTERIOAcConn.AcadDocCOLL
                DocEvents.EventsActive = True
            Catch ex As System.Exception
                TORTERIOMessaging.MessageAdd(getResStr("Symbolica loading") & " AcadEvents-" & getResStr("Error"),
                                        "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaInitialize.InitializeValues_AcadEvents",
                                        ex, MsgTypes.mfilter_Files, False, Nothing)
                bRet = False
            End Try


            Return bRet
        End Function

        ''' <summary>
        ''' Each step runs even if an earlier one fails. Settings are saved before anything is
        ''' released, and the palette is closed and disposed before the controls it contains are
        ''' finalized. Every field is set back to Nothing, so a later SymbolicaLoad rebuilds from
        ''' scratch.
        ''' </summary>
        Public Shared Sub myFinalize()
            ''' keine Ausgabe von Messages möglich im Finalize
            ''' Fehlerbehandlung sinnlos
            ''' Falls TORTERIO.Symbolic.My.Settings.*.Save()-Aufruf kritisch ist, dann versuchen,
            ''' einen speziellen Variablen-Bereich für SYMBOLICA einzurichten, oder sonstige Lösung finden
            On Error Resume Next

            My.Settings.Save()

            ' Releasing the document events is what leaves DocEvents.AcadDocColl empty for
            ' SymbolicaLoad to test.
            DocEvents.myFinalize()

            If Not pSymbolicaPalette Is Nothing AndAlso
               Not pSymbolicaPalette.IsDisposed Then
                pSymbolicaPalette.Close()
                pSymbolicaPalette.Dispose()
                pSymbolicaPalette = Nothing
            End If
            If Not pSymbolicaELVONIADwgToPartner Is Nothing Then
                pSymbolicaELVONIADwgToPartner.myFinalize()
                pSymbolicaELVONIADwgToPartner = Nothing
            End If
            If Not pSymbolicaDevEnv Is Nothing Then
                pSymbolicaDevEnv.myFinalize()
                pSymbolicaDevEnv = Nothing
            End If
            If Not pSymbolicaProperties Is Nothing Then
                pSymbolicaProperties.myFinalize()
                pSymbolicaProperties = Nothing
            End If
            If Not pSymbolicaELVONIAExport Is Nothing Then
                pSymbolicaELVONIAExport.myFinalize()
                pSymbolicaELVONIAExport = Nothing
            End If
            If Not pSymbolicaMainUI Is Nothing Then
                pSymbolicaMainUI.myFinalize()
                pSymbolicaMainUI = Nothing
            End If

            ' The host connection is released last, after everything that might still use it.
            TORTERIOAcConn.AcDisConnect()

            On Error GoTo 0
        End Sub
    End Class

    Public Class SymbolicaCommands

        <CommandMethod("SymbolicaLoad")> _
        Public Shared Sub SymbolicaLoad()
            Dim lMessagesFilterID As Long = MessagesLastID(MsgTypes.mfilter_Files)


            If Symbolica_UiMain.isRegistered Then
                Try
                    Dim bRet As Boolean = True

                    ' The UI is built and translated only on the first call or after an unload.
                    If bRet AndAlso (pSymbolicaPalette Is Nothing) Then bRet = SymbolicaInitialize.InitializeValues_UserInterface() AndAlso translateUserControls()

                    If bRet AndAlso Not (pSymbolicaPalette Is Nothing) Then
                        ' Events detached by SymbolicaUnLoad are attached again.
                        If DocEvents.AcadDocColl Is Nothing Then SymbolicaInitialize.InitializeValues_AcadEvents()
                        ' Index 0 is the main menu tab, by the order in which tabs are added.
                        pSymbolicaPalette.Activate(0)
                        pSymbolicaPalette.Visible = True
                        If pSymbolicaPalette.Dock <> Bricscad.Windows.DockSides.None Then
                            ' For hosts whose main version is below "18", a docked palette is
                            ' undocked and placed at 100,100 on screen.
                            If TORTERIOAcConn.AcadApp_VersionMain < "18" Then
                                pSymbolicaPalette.DockEnabled = Bricscad.Windows.DockSides.None
                                pSymbolicaPalette.Dock = Bricscad.Windows.DockSides.None
                                pSymbolicaPalette.Location = New Drawing.Point(100, 100)
                            End If
                        End If
                    Else
                        TORTERIOMessaging.MessageAdd("Error loading Symbolica-UserInterface",
                                                "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaCommands.SymbolicaLoad",
                                                Nothing, MsgTypes.mfilter_Files, False, Nothing)
                    End If
                Catch ex As System.Exception
                    TORTERIOMessaging.MessageAdd("Error loading Symbolica-UserInterface",
                                            "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaCommands.SymbolicaLoad",
                                            ex, MsgTypes.mfilter_Files, False, Nothing)
                End Try
            Else
                TORTERIOMessaging.MessageAdd("Error registering/activating SYMBOLICA-License" & vbCrLf & "Please contact the software vendor (hotline@vendor.example)", "Lizenztest SYMBOLICA_ELVONIA", Nothing, MsgTypes.mfilter_Files, False, Nothing)
            End If

            If MessagesErrOccured(lMessagesFilterID) Then
                MessagesShow(lMessagesFilterID, MsgTypes.mfilter_Files, Nothing, False, False)
                ' Also releases the palette and the controls, so the next call starts over with a
                ' full build.
                SymbolicaInitialize.myFinalize()
            End If
        End Sub

        <CommandMethod("SymbolicaUnLoad")> _
        Public Shared Sub SymbolicaUnLoad()
            ' After this, DocEvents.AcadDocColl and the palette are both empty, so SymbolicaLoad
            ' rebuilds the UI and attaches the events again.
            SymbolicaInitialize.myFinalize()
        End Sub

        <CommandMethod("SymbolicaCommand", CommandFlags.UsePickSet + CommandFlags.Session +
                                           CommandFlags.Interruptible + CommandFlags.NoBlockEditor)> _
        Public Shared Sub SymbolicaCommand()
            ' Runs in session context and accepts a pick set. The work is done by DocCommands.
            DocCommands.CommandStartFromCommandLine()
        End Sub

        <CommandMethod("SymbolicaUnDock")> _
        Public Shared Sub SymbolicaUnDock()
            ' Passes the palette as it stands, which is Nothing before a load or after an unload.
            TORTERIOAcConn.PaletteSetUnDock(pSymbolicaPalette)
        End Sub

        <CommandMethod("SymbolicaShowMessages")> _
        Public Shared Sub SymbolicaShowMessages()
            ' Shows all recorded messages, with no filter ID or type restriction.
            MessagesShow(-1, 0, Nothing, False, False)
        End Sub

        <CommandMethod("SymbolicaPlotInternal", CommandFlags.Session)> _
        Public Shared Sub SymbolicaPlotInternal()
            DocCommands.SymbolicaPlot()
        End Sub


        <CommandMethod("AN_TempTest")> _
        Public Shared Sub AN_TempTest()
            ' The last message ID is compared before and after filling the plot devices, and the
            ' messages are shown only when new ones were added.
            Dim lMsgCounter As Long = MessagesLastID(MsgTypes.mfilter_Files)

            pSymbolicaMainUI.fillPlotDevices()
            If lMsgCounter < MessagesLastID(MsgTypes.mfilter_Files) Then MessagesShow(-1, 0, Nothing, False, False)
        End Sub


        <CommandMethod("ExportDms", CommandFlags.Session)>
        Public Shared Sub ExportDms()
            ' Messages are cleared first, so only this export's messages remain. Document event
            ' handling is switched off during the export and restored afterwards.
            TORTERIOMessaging.clearMessages()
            Dim EventsActiveBefore As Boolean = DocEvents.EventsActive
            DocEvents.EventsActive = False
            ' Passing False runs the full export. ExportDms_CSVOnly passes True for the CSV-only
            ' variant.
            ExportUI.ExportDms(False)
            DocEvents.EventsActive = EventsActiveBefore
        End Sub

        <CommandMethod("ExportDmsCSVOnly")>
        Public Shared Sub ExportDms_CSVOnly()
            TORTERIOMessaging.clearMessages()
            Dim EventsActiveBefore As Boolean = DocEvents.EventsActive
            DocEvents.EventsActive = False
            ExportUI.ExportDms(True)
            DocEvents.EventsActive = EventsActiveBefore
        End Sub

        <CommandMethod("ExportDmsBRICS", CommandFlags.Session)>
        Public Shared Sub ExportDmsBRICS()
            TORTERIOMessaging.clearMessages()
            Dim EventsActiveBefore As Boolean = DocEvents.EventsActive
            DocEvents.EventsActive = False
            Dim acadEdit As Bricscad.EditorInput.Editor = TORTERIOAcConn.AcadDocEditor_Current
            ' Spaces are allowed, so paths that contain blanks can be typed as one answer.
            Dim pstropts As New PromptStringOptions("File to load as XRef: ") With {.AllowSpaces = True}
            Dim lstFilename As New List(Of String)

            ' Prompts until the answer is blank or EndOfList in any letter case. Existing files
            ' are collected, and any other name is logged while the prompting continues. For
            ' example, the answers a.dwg (existing), missing.dwg and endoflist give a list holding
            ' only a.dwg, plus one message.
            Do
                Dim p1res As PromptResult = acadEdit.GetString(pstropts)
                If p1res IsNot Nothing AndAlso p1res.Status = PromptStatus.OK Then
                    If Not String.IsNullOrWhiteSpace(p1res.StringResult) Then
                        If My.Computer.FileSystem.FileExists(p1res.StringResult) Then
                            lstFilename.Add(p1res.StringResult)
                        Else
                            ' This test is reached only when no file of that name exists, so an
                            ' existing file called EndOfList would be collected instead of ending
                            ' the list.
                            If p1res.StringResult.ToUpper = "EndOfList".ToUpper Then
                                Exit Do
                            End If
                            TORTERIOMessaging.MessageAdd2("Invalid filename send to load as XRef for PDF export ('" & p1res.StringResult & "').",
                                                     Nothing,
                                                     MsgTypes.mfilter_Files, False, Nothing)
                        End If
                    Else
                        Exit Do
                    End If
                Else
                    TORTERIOMessaging.MessageAdd2("No filename send to load as XRef for PDF export.",
                                             Nothing,
                                             MsgTypes.mfilter_Files, False, Nothing)
                End If
            Loop

            ' The export runs only when at least one existing file was entered. In either case the
            ' event state from before the command is restored.
            If lstFilename.Count > 0 Then
                DocEvents.EventsActive = False
                ExportUI.ExportDmsBRICS(lstFilename)
            Else
                TORTERIOMessaging.MessageAdd2("No filename(s) send to load as XRef for PDF export.",
                                         Nothing,
                                         MsgTypes.mfilter_Files, False, Nothing)
            End If
            DocEvents.EventsActive = EventsActiveBefore
        End Sub

        <CommandMethod("ExportDms_SetDbConnection", CommandFlags.Session)>
        Public Shared Sub ExportDms_SetDbConnection()
            Dim lMessagesFilterID As Long = MessagesLastID(MsgTypes.mfilter_Files)

            Dim dlg As F_DbConnectSettings = Nothing

            Try
                dlg = New F_DbConnectSettings

                If Bricscad.ApplicationServices.Application.ShowModalDialog(dlg) = Windows.Forms.DialogResult.OK Then
                    ' Taken again after OK, so the messages shown at the end are only those
                    ' recorded after the dialog closed.
                    lMessagesFilterID = MessagesLastID(MsgTypes.mfilter_Files)

                    My.Settings.OMVspec_TagDbConnectType = dlg.COMB_ConnectionType.Text
                    Select Case dlg.COMB_ConnectionType.Text
                        Case "R1_MDB"
                            TORTERIOMessaging.MessageAdd("R1_MDB not supported currently",
                                                    "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaCommands.ExportDms_SetDbConnection",
                                                    Nothing, MsgTypes.mfilter_Files, False, Nothing)
                        Case "R1_SQLITE"
                            TORTERIOMessaging.MessageAdd("R1_SQLITE not supported currently",
                                                    "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaCommands.ExportDms_SetDbConnection",
                                                    Nothing, MsgTypes.mfilter_Files, False, Nothing)
                        Case "R2_SQLITE"
                            My.Settings.OMVspec_TagDbConnect_R2QueryStr_SQLite = dlg.TXT_QueryStr.Text
                            My.Settings.Save()
                        Case "R2_ORACLE"
                            My.Settings.OMVspec_TagDbConnect_R2ConnStr_Oracle = dlg.TXT_ConnectionString.Text
                            My.Settings.OMVspec_TagDbConnect_R2QueryStr_Oracle = dlg.TXT_QueryStr.Text
                            My.Settings.Save()
                    End Select
                End If
            Catch ex As System.Exception
                TORTERIOMessaging.MessageAdd("Unknown error occured",
                                        "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaCommands.ExportDms_SetDbConnection",
                                        ex, MsgTypes.mfilter_Files, False, Nothing)
            Finally
                ' The dialog is disposed in every case, including after an exception.
                If Not dlg Is Nothing Then
                    If Not dlg.IsDisposed Then dlg.Dispose()
                    dlg = Nothing
                End If
            End Try

            ' Messages are shown only when new ones were added after the ID taken last.
            If MessagesLastID(MsgTypes.mfilter_Files) > lMessagesFilterID Then
                MessagesShow(lMessagesFilterID, MsgTypes.mfilter_Files, Nothing, False, False)
            End If
        End Sub

        <CommandMethod("ExportMessagesCritical",
                       CommandFlags.UsePickSet + CommandFlags.Session +
                       CommandFlags.Interruptible + CommandFlags.NoBlockEditor)>
        Public Shared Sub ExportMessagesCritical()
            ' Asks for a file path and writes the recorded messages to it, replacing any existing
            ' file. Messages are cleared only after the export has run. A blank answer does
            ' nothing.
            Dim acDocActive As Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            Dim pstropts As New PromptStringOptions(vbCrLf & "Export-FileName") With {.AllowSpaces = True}
            Dim p1res As PromptResult = acDocActive.Editor.GetString(pstropts)
            Dim sFilePath As String

            If p1res.Status = PromptStatus.OK AndAlso p1res.StringResult.Trim.Length > 0 Then
                sFilePath = p1res.StringResult
                ' FileInfo resolves a relative name against the current directory, and the missing
                ' folder is created before the export.
                Dim sFolderPath As String = My.Computer.FileSystem.GetFileInfo(sFilePath).Directory.FullName

                If Not My.Computer.FileSystem.DirectoryExists(sFolderPath) Then
                    My.Computer.FileSystem.CreateDirectory(sFolderPath)
                End If

                If My.Computer.FileSystem.FileExists(sFilePath) Then
                    My.Computer.FileSystem.DeleteFile(sFilePath)
                End If


                ' This check fails when a file still exists at the path after the delete, and a
                ' note is then written to the command line instead of exporting.
                If Not My.Computer.FileSystem.FileExists(sFilePath) Then
                    TORTERIOMessaging.exportMessages(sFilePath, MsgTypes.mfilter_Files, False, False, True, -1)
                    TORTERIOMessaging.clearMessages()
                Else
                    TORTERIOAcConn.AcSendMessage(vbCrLf & sFilePath & " not writeable, ExportMessage failed", True, False, True)
                End If
            End If
        End Sub

        <CommandMethod("ExportMessagesClear",
                       CommandFlags.UsePickSet + CommandFlags.Session +
                       CommandFlags.Interruptible + CommandFlags.NoBlockEditor)>
        Public Shared Sub ExportMessagesClear()
            ' Removes all recorded messages without showing them.
            TORTERIOMessaging.clearMessages()
        End Sub

        <CommandMethod("SYMBOLICA_TestAdobeRemoteServer")>
        Public Shared Sub SYMBOLICA_TestAdobeRemoteServer()
            ' Calls the test routine of TORTERIOAdobeInterface.
            TORTERIOAdobeInterface.testAdobeRemoteServer()
        End Sub
    End Class
End Class
End Namespace
