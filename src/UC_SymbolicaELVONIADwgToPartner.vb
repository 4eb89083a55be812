Imports TORTERIO.TORTERIOTools.TORTERIOString

Imports System.Diagnostics.Debug

Imports TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain
Imports TORTERIO.TORTERIOAcadConn

Imports Teigha.DatabaseServices
Imports System.Collections.ObjectModel


''' <summary>
''' Panel with two parts: preparing drawings and their xrefs for a partner, and the compare section,
''' whose buttons only show a notice in BricsCAD.
''' </summary>
Public Class UC_SymbolicaELVONIADwgToPartner

#Region "class-level declarations"
    ' subdirectory-name for the xref-duplicates in the destination-directory
    Private Const DestDir_XRefSubDirName As String = "XRef"

    ' file-suffix for differences-dwg that will be created
    Private Const CompareFileNameSuffix As String = "_TORTERIOCompareResult"

    ' flag that is set to 'true' during form_load initial settings
    Private pIsInitializing As Boolean = False

    ''' <summary>
    ''' Last directory listed into the checklist; used to skip rescanning when the text is set to
    ''' the same path.
    ''' </summary>
    Private pLastSourceDir As String = ""

    ' flat collection of xref-filenames that are involved into the dwg
    Private pXRefNameColl As Collection = Nothing

#End Region

#Region "UI-Form-Event-Routines"

    ''' <summary>
    ''' pIsInitializing makes the source TextChanged handler fill the list even though the control
    ''' may not take focus yet during load.
    ''' </summary>
    Private Sub UC_SymbolicaELVONIADwgToPartner_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' '''''''''''''''''''''
        ' Set Form Level Variables
        pIsInitializing = True

        ' '''''''''''''''''''''
        ' initial Form settings
        TXT_Prepare_Directory.Text = My.Settings.Symbolica_AppFormELVONIADwgPrepareSource
        ' The destination handler writes the setting back only when the control can take focus.
        TXT_Prepare_DestDir.Text = My.Settings.Symbolica_AppFormELVONIADwgPrepareDest
        ' The grid edits DwgCompareResultProps, whose properties read and write My.Settings
        ' directly.
        PG_ResultProps.SelectedObject = New DwgCompareResultProps

        ' '''''''''''''''''''''''''
        ' signalize form-init finished
        pIsInitializing = False

    End Sub

    Public Sub setOwnCombos(ByRef PalSet As Bricscad.Windows.PaletteSet)
    End Sub

    ''' <summary>
    ''' Guards against disposing twice.
    ''' </summary>
    Public Sub myFinalize()
        ' '''''''''''''''''''''''''''''''''''''''''''''
        ' clear form-variables
        If Not IsDisposed Then
            Dispose()
        End If
    End Sub

    Private Sub CMD_Prepare_DirSelect_Click(sender As Object, e As EventArgs) Handles CMD_Prepare_DirSelect.Click
        ' '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' open FolderBrowserDialog for user-selection of source-directory
        Try
            Dim BrowseForFolderObj As New FolderBrowserDialog
            Dim BrowseForFolderResult As DialogResult

            ' Setting the text on OK triggers TextChanged, which rescans the directory and stores
            ' it in the settings.
            BrowseForFolderObj.SelectedPath = TXT_Prepare_Directory.Text
            BrowseForFolderObj.ShowNewFolderButton = False
            BrowseForFolderResult = BrowseForFolderObj.ShowDialog()
            If BrowseForFolderResult = Windows.Forms.DialogResult.OK Then
                TXT_Prepare_Directory.Text = BrowseForFolderObj.SelectedPath
            End If
            BrowseForFolderObj.Dispose()
        Catch ex As Exception
            MsgBox(getResStr("Error selecting directory"))
        End Try
    End Sub

    Private Sub CMD_Prepare_DestDirSelect_Click(sender As Object, e As EventArgs) Handles CMD_Prepare_DestDirSelect.Click
        ' '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' open FolderBrowserDialog for user-selection of target-directory
        Try
            Dim BrowseForFolderObj As New FolderBrowserDialog
            Dim BrowseForFolderResult As DialogResult

            ' The dialog cannot create folders; a missing destination is offered for creation when
            ' the preparation starts.
            BrowseForFolderObj.SelectedPath = TXT_Prepare_DestDir.Text
            BrowseForFolderObj.ShowNewFolderButton = False
            BrowseForFolderResult = BrowseForFolderObj.ShowDialog()
            If BrowseForFolderResult = Windows.Forms.DialogResult.OK Then
                TXT_Prepare_DestDir.Text = BrowseForFolderObj.SelectedPath
            End If
            BrowseForFolderObj.Dispose()
        Catch ex As Exception
            MsgBox(getResStr("Error selecting directory"))
        End Try
    End Sub

    Private Sub TXT_Prepare_Directory_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles TXT_Prepare_Directory.MouseDoubleClick
        pLastSourceDir = ""
        ' Clearing the remembered directory lets the same path pass the equality check, so the
        ' list is read from disk again.
        TXT_Prepare_Directory_TextChanged(Nothing, Nothing)
    End Sub

    Friend Sub TXT_Prepare_Directory_TextChanged(sender As Object, e As EventArgs) Handles TXT_Prepare_Directory.TextChanged
        ' The early exit applies only after loading. While pIsInitializing is True, the list is
        ' always filled, even before the control can take focus. Afterwards, setting the same
        ' directory again does nothing.
        If (Not Me.CanFocus OrElse pLastSourceDir = TXT_Prepare_Directory.Text) AndAlso pIsInitializing = False Then Exit Sub
        My.Settings.Symbolica_AppFormELVONIADwgPrepareSource = TXT_Prepare_Directory.Text
        pLastSourceDir = TXT_Prepare_Directory.Text

        ' '''''''''''''''''''''''''''''''''''''''''''''
        ' clear listbox
        CHKLstBox_DwgsToPrepare.Items.Clear()

        ' '''''''''''''''''''''''''''''''''''''''''''''
        ' fill listbox with all dwg-files in the specified directory
        If TXT_Prepare_Directory.Text.Length > 0 Then
            With My.Computer
                If .FileSystem.DirectoryExists(TXT_Prepare_Directory.Text) Then
                    Dim DirList As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = .FileSystem.GetFiles(TXT_Prepare_Directory.Text, FileIO.SearchOption.SearchTopLevelOnly, "*.dwg")
                    If DirList IsNot Nothing AndAlso DirList.Count > 0 Then
                        Try
                            With CHKLstBox_DwgsToPrepare
                                .SuspendLayout()
                                For Each File As String In DirList
                                    ' Only the file name is listed, e.g. "C:\a\b.dwg" gives "b.dwg".
                                    ' All entries start checked.
                                    .Items.Add(IO.Path.GetFileName(File), True)
                                Next
                            End With
                        Catch ex As Exception
                            ' nothing special
                        Finally
                            CHKLstBox_DwgsToPrepare.ResumeLayout()
                        End Try
                    End If
                End If
            End With
        End If

    End Sub

    Friend Sub TXT_Prepare_DestDir_TextChanged(sender As Object, e As EventArgs) Handles TXT_Prepare_DestDir.TextChanged
        If Not Me.CanFocus Then Exit Sub ' if the control cannot take the focus, the text has not been changed by the user
        ' '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' save new target-folder to user-settings
        My.Settings.Symbolica_AppFormELVONIADwgPrepareDest = TXT_Prepare_DestDir.Text
    End Sub

    Private Sub CMD_CheckAll_Click(sender As Object, e As EventArgs) Handles CMD_CheckAll.Click

        For ChkPtr As Integer = 0 To CHKLstBox_DwgsToPrepare.Items.Count - 1
            CHKLstBox_DwgsToPrepare.SetItemChecked(ChkPtr, True)
        Next

    End Sub

    Private Sub CMD_UncheckAll_Click(sender As Object, e As EventArgs) Handles CMD_UncheckAll.Click

        For ChkPtr As Integer = 0 To CHKLstBox_DwgsToPrepare.Items.Count - 1
            CHKLstBox_DwgsToPrepare.SetItemChecked(ChkPtr, False)
        Next

    End Sub

    ''' <summary>
    ''' Runs the whole preparation. NoErrorFound is True while every stage so far has succeeded, and
    ''' each stage runs only while it stays True. The order matters: xrefs are copied first, then
    ''' drawings, and only when all copies exist are their reference paths rewritten, because that
    ''' step opens the copies and matches them against the original names.
    ''' </summary>
    Private Sub CMD_PrepareStart_Click(sender As Object, e As EventArgs) Handles CMD_PrepareStart.Click
        ' ''''''''''''
        ' check errors

        ' get last message-id
        Dim LastMsgID As Long = TORTERIO.TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.All)

        Dim DwgItems As Collection = Nothing
        Dim XRefItems As Collection = Nothing

        Try
            ' ''''''''''''''''''''''''''''
            ' check for other error-causes
            '
            ' [1] min 1 file must be defined to operate with
            Dim NoErrorFound As Boolean = True
            If CHKLstBox_DwgsToPrepare.CheckedItems.Count > 0 Then
                NoErrorFound = True
            Else
                NoErrorFound = False
                TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd(getResStr("no Drawings defined"), "TORTERIO.Symbolica.UC_SymbolicaELVONIADwgToPartner.CMD_PrepareStart_Click", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
            End If

            ' [2] new projectnumber must be filled
            If NoErrorFound Then
                If TXT_PrepareProjNr.Text.Trim.Length > 0 Then
                    NoErrorFound = True
                Else
                    NoErrorFound = False
                    TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd(getResStr("no projectnumber defined"), "TORTERIO.Symbolica.UC_SymbolicaELVONIADwgToPartner.CMD_PrepareStart_Click", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
                End If
            End If

            ' [3] a destination-directory has to be defined
            If NoErrorFound Then
                If TXT_Prepare_DestDir.Text.Trim.Length > 0 Then
                    NoErrorFound = True
                Else
                    NoErrorFound = False
                    TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd(getResStr("no destination-directory specified"), "TORTERIO.Symbolica.UC_SymbolicaELVONIADwgToPartner.CMD_PrepareStart_Click", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
                End If
            End If

            ' [4] prepare target-directory if necessary
            If NoErrorFound Then
                If My.Computer.FileSystem.DirectoryExists(TXT_Prepare_DestDir.Text) = False Then
                    ' Only Yes continues. The existence check afterwards stops the run if creating
                    ' the folder did not work.
                    NoErrorFound = (MsgBox(getResStr("Destination-directory does not exist, create it?"), MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes)
                    If NoErrorFound Then My.Computer.FileSystem.CreateDirectory(TXT_Prepare_DestDir.Text)
                    If NoErrorFound Then NoErrorFound = My.Computer.FileSystem.DirectoryExists(TXT_Prepare_DestDir.Text)
                End If
            End If

            ' [5] ckeck if destination-dir is empty (else ask user for deleting all dwg-files)
            If NoErrorFound Then
                ' Searches all subfolders, including the XRef folder of an earlier run. Any DWG
                ' left anywhere below the destination stops the run.
                Dim FilesInDir As ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(TXT_Prepare_DestDir.Text, FileIO.SearchOption.SearchAllSubDirectories, "*.dwg")
                NoErrorFound = (FilesInDir Is Nothing OrElse FilesInDir.Count = 0)
                If Not NoErrorFound Then
                    NoErrorFound = (MsgBox(getResStr("Destination-directory contains DWG-files, delete?"), MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes)
                    If NoErrorFound Then
                        For Each FileToDelete As String In FilesInDir
                            Try
                                My.Computer.FileSystem.DeleteFile(FileToDelete)
                            Catch ex As Exception
                                TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd(getResStr("File could not be deleted: ") & FileToDelete, "TORTERIO.Symbolica.UC_SymbolicaELVONIADwgToPartner.CMD_PrepareStart_Click", ex, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
                            End Try
                        Next
                    End If
                    ' Listed again after deleting. Files that could not be deleted, or a No or
                    ' Cancel answer, leave DWGs in place and stop the run.
                    FilesInDir = My.Computer.FileSystem.GetFiles(TXT_Prepare_DestDir.Text, FileIO.SearchOption.SearchAllSubDirectories, "*.dwg")
                    NoErrorFound = (FilesInDir Is Nothing OrElse FilesInDir.Count = 0)
                End If
            End If

            ' '''''''''''''''''''''''''''''''''''''''''
            ' collect all files to scan into a list
            '
            If NoErrorFound Then
                DwgItems = New Collection()
                ' loop over selected files and open them
                For Each FileName As String In CHKLstBox_DwgsToPrepare.CheckedItems
                    ' The list holds bare file names, so the full source path is rebuilt from the
                    ' current directory text. Every drawing gets version "00".
                    DwgItems.Add(New DwgItem(My.Computer.FileSystem.CombinePath(TXT_Prepare_Directory.Text, FileName), TXT_Prepare_DestDir.Text, TXT_PrepareProjNr.Text.Trim, "00"))
                Next
                NoErrorFound = (DwgItems.Count > 0)
            End If

            ' '''''''''''''''''''''''''''''''''''''''''
            ' scan dwgs for embedded drawing-numbers
            '
            If NoErrorFound Then
                XRefItems = getXRefs(DwgItems)

                ' show info-form for changing
                If XRefItems IsNot Nothing AndAlso XRefItems.Count > 0 Then
                    ' Stays False unless the overview dialog is closed with OK and the numbers are
                    ' accepted or ContinueOnXRefError is set. Closing the dialog any other way
                    ' stops the run.
                    NoErrorFound = False

                    Dim XRefInfoForm As New F_ELVONIAXrefOverview
                    XRefInfoForm.setLocation(Bricscad.ApplicationServices.Application.MainWindow)
                    translateForm(XRefInfoForm, Nothing)

                    If XRefInfoForm.setXRefs(XRefItems) Then
                        ' Messages gathered while collecting xrefs, such as missing files, are
                        ' shown before the dialog. LastMsgID then moves on so they are not shown a
                        ' second time at the end.
                        If TORTERIO.TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.All) > LastMsgID Then
                            TORTERIO.TORTERIOTools.TORTERIOMessaging.MessagesShow(LastMsgID, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.All, Nothing, False, False)
                            LastMsgID = TORTERIO.TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.All)
                        End If

                        XRefInfoForm.myShowAsDialog()

                        If XRefInfoForm.ButtonPressed_OK Then
                            If XRefInfoForm.ValuesOK Then
                                ' OK pressed and doc-numbers checked
                                NoErrorFound = True
                            Else
                                ' OK pressed and doc-numbers not OK
                                If My.Settings.Symbolica_DwgPrepare_ContinueOnXRefError Then
                                    TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd(getResStr("Datapreparation maybe invalid due to incorrect filenames/numbers"), "TORTERIO.Symbolica.UC_SymbolicaELVONIADwgToPartner.CMD_PrepareStart_Click", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
                                    NoErrorFound = True
                                Else
                                    TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd(getResStr("Dataprepare cancelled due to incorrect filenames/numbers"), "TORTERIO.Symbolica.UC_SymbolicaELVONIADwgToPartner.CMD_PrepareStart_Click", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
                                End If
                            End If
                        End If
                    Else
                        TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd(getResStr("Error filling XRef-information"), "TORTERIO.Symbolica.UC_SymbolicaELVONIADwgToPartner.CMD_PrepareStart_Click", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
                    End If

                    If XRefInfoForm IsNot Nothing Then
                        If Not XRefInfoForm.IsDisposed Then XRefInfoForm.Dispose()
                        XRefInfoForm = Nothing
                    End If

                Else
                    ' No xrefs at all is not an error; the drawings are still prepared.
                    NoErrorFound = True
                End If
            End If

            ' ''''''''''''''''''''''''''''''''''''''''
            ' copy xrefs to prepare-dir and
            '    - save xrefs with new file-names and modified titleblock-attributes into 'prepare-dir'
            If NoErrorFound AndAlso XRefItems IsNot Nothing AndAlso XRefItems.Count > 0 Then
                ' An XRefItem whose file was not found fails here and is logged. Whether the run
                ' goes on depends on ContinueOnXRefError.
                For Each XRefItem As XRefItem In XRefItems
                    If Not prepareXRef(XRefItem.XRefFullName, XRefItem.XRefFullFileNameChanged, XRefItem.XRef_ELVONIADwgNr, XRefItem.XRef_ELVONIADwgNr_isChanged) Then
                        TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd(getResStr("Error creating XRef-duplicate") & vbCr & vbLf & XRefItem.XRefFullName & vbCr & vbLf & My.Computer.FileSystem.CombinePath(TXT_Prepare_DestDir.Text, XRefItem.XRefFileNameChanged_wExt), "TORTERIO.Symbolica.UC_SymbolicaELVONIADwgToPartner.CMD_PrepareStart_Click", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
                        If Not My.Settings.Symbolica_DwgPrepare_ContinueOnXRefError Then
                            NoErrorFound = False
                            Exit For
                        End If
                    End If
                Next
            End If

            ' ''''''''''''''''''''''''''''''''''''''''
            ' - save new dwgs with new file-names and modified titleblock-attributes into 'prepare-dir'
            If NoErrorFound Then
                If DwgItems IsNot Nothing AndAlso DwgItems.Count > 0 Then
                    For Each DwgItem As DwgItem In DwgItems
                        TORTERIOAcConn.AcSendMessage(vbCr & getResStr("preparing file:") & " " & DwgItem.SourceFileName_wExt, True, False, True)
                        If Not prepareDwg(DwgItem) Then
                            If Not My.Settings.Symbolica_DwgPrepare_ContinueOnDwgError Then
                                NoErrorFound = False
                                Exit For
                            End If
                        End If
                    Next
                End If
            End If

            ' ''''''''''''''''''''''
            ' set dwg- and xref-paths
            If NoErrorFound Then
                ' set XRef-paths
                If XRefItems IsNot Nothing AndAlso XRefItems.Count > 0 Then
                    For Each XRefItem As XRefItem In XRefItems
                        If Not prepareXRefXRefPaths(XRefItem, XRefItems) Then
                            If Not My.Settings.Symbolica_DwgPrepare_ContinueOnXRefError Then
                                NoErrorFound = False
                                Exit For
                            End If
                        End If
                    Next
                End If

                ' set dwg-paths
                If DwgItems IsNot Nothing AndAlso DwgItems.Count > 0 Then
                    For Each DwgItem As DwgItem In DwgItems
                        If Not prepareDwgXRefPaths(DwgItem, XRefItems) Then
                            If Not My.Settings.Symbolica_DwgPrepare_ContinueOnDwgError Then
                                NoErrorFound = False
                                Exit For
                            End If
                        End If
                    Next
                End If
            End If

            Debug.Print("")

        Catch ex As Exception
            ' Any unexpected exception ends the run, but the messages collected so far are still
            ' shown below.
            TORTERIOTools.TORTERIOMessaging.MessageAdd(getResStr("unknown Error"), "TORTERIO.Symbolica.UC_SymbolicaELVONIADwgToPartner.CMD_PrepareStart_Click", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
        End Try

        ' '''''''''''''''''''''''''''''''''''''
        ' show messages if there are any
        If TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOTools.TORTERIOMessaging.MsgTypes.All) > LastMsgID Then TORTERIOTools.TORTERIOMessaging.MessagesShow(LastMsgID, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, Nothing, False, False)
        ' send finishing-message to commandline
        TORTERIOAcConn.AcSendCommandPrompt()
    End Sub

    Private Sub CMD_DrawingCompareStart_Click(sender As Object, e As EventArgs) Handles CMD_DrawingCompareStart.Click
        ' ''''''''''''''''''''''
        ' last used Message-ID
        Dim LastMsgID As Long = TORTERIO.TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.All)

        MsgBox("Function 'ELVONIADwgToPartner/DrawingCompareStart' not available in BricsCAD, cancelled.")

    End Sub

    Private Sub CMD_OpenOrigDrawing_Click(sender As Object, e As EventArgs) Handles CMD_OpenOrigDrawing.Click
        ' ''''''''''''''''''''''
        ' last used Message-ID
        Dim LastMsgID As Long = TORTERIO.TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.All)

        MsgBox("Function 'ELVONIADwgToPartner/OpenOrigDrawing' not available in BricsCAD, cancelled.")

    End Sub

#End Region


#Region "private supportive routines"
    ' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''' '
    ' private / internal supportive routines                                '
    '                                                                       '
    ' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''' '

#Region "supportive classes"

    ''' <summary>
    '''     Helperclass for JOBS that have to be done when a dwg is readable
    ''' </summary>
    ''' <remarks></remarks>
    Friend Class DwgItem
        Private pSourceFullFileName As String = ""
        Private pDestDir As String = ""
        Private pNewProjNr As String = ""
        Private pNewVerNr As String = ""


        Sub New(ByVal FullFileName As String, ByVal DestDir As String, ByVal NewProjNr As String, ByVal NewVerNr As String)
            pSourceFullFileName = FullFileName
            pDestDir = DestDir
            pNewProjNr = NewProjNr
            pNewVerNr = NewVerNr
        End Sub

        Public ReadOnly Property SourceFullFileName As String
            Get
                Return pSourceFullFileName
            End Get
        End Property
        Public ReadOnly Property SourceFileName_wExt As String
            Get
                Return TORTERIOAcTools.getFileName(pSourceFullFileName, True)
            End Get
        End Property
        Public ReadOnly Property SourceFileName_oExt As String
            Get
                Return TORTERIOAcTools.getFileName(pSourceFullFileName, False)
            End Get
        End Property

        Public ReadOnly Property DestFileNameChanged_wExt As String
            Get
                ' Built as <NewProjNr>_<dwg-nr part>_<NewVerNr>[_<description>].dwg. This is
                ' computed on every read, so a source name that does not fit the structure logs a
                ' message each time this or DestFullFileNameChanged is read.
                Dim ReturnValue As String = pNewProjNr & "_" & getELVONIADwgNr_fromFileName(pSourceFullFileName) & "_" & pNewVerNr
                Dim Description As String = getELVONIADescriptionPart(pSourceFullFileName)
                If Description IsNot Nothing AndAlso Description.Length > 0 Then
                    ReturnValue = ReturnValue & "_" & Description
                End If
                ReturnValue = ReturnValue & ".dwg"
                Return ReturnValue
            End Get
        End Property
        Public ReadOnly Property DestFullFileNameChanged As String
            Get
                Return My.Computer.FileSystem.CombinePath(pDestDir, DestFileNameChanged_wExt)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Helperclass for JOBS that have to be done when a xref is readable
    ''' </summary>
    ''' <remarks></remarks>
    Friend Class XRefItem
        Private pNewProjNr As String
        Private pDwgFullFileName As String = ""
        Private pXRefFullFileName As String = ""
        Private pELVONIAProjNr As String = ""
        Private pELVONIADwgNrOrig As String = ""
        Private pELVONIADwgNrChanged As String = ""
        Private pELVONIARevNr As String = ""
        Private pELVONIAFileNameDescriptionPart As String = ""
        Private pDestDir As String = ""

        ''' <summary>
        ''' A name starting with "\\" or holding ':' after its first character is used as it is. Any
        ''' other name is taken relative to the referencing drawing's directory.
        ''' </summary>
        Public Sub New(ByVal DwgFullFileName As String, ByVal XRefFullName As String, ByVal NewProjNr As String, ByVal DestDir As String)

            ' Must be set before the path resolution below, because DwgDirName is derived from it.
            pDwgFullFileName = DwgFullFileName
            pXRefFullFileName = XRefFullName
            pNewProjNr = NewProjNr

            ' if XRef-filename is not full-qualified then add-dir of dwg
            If pXRefFullFileName.StartsWith("\\") OrElse pXRefFullFileName.IndexOf(":") > 0 Then
                ' complete network-path

            ElseIf pXRefFullFileName.StartsWith(".") Then
                ' probably: ".\xxxx.dwg"
                pXRefFullFileName = My.Computer.FileSystem.CombinePath(DwgDirName, pXRefFullFileName)

            Else
                ' probably: "xxxx.dwg"
                pXRefFullFileName = My.Computer.FileSystem.CombinePath(DwgDirName, pXRefFullFileName)

            End If

            ' check if xref can be found
            If Not My.Computer.FileSystem.FileExists(pXRefFullFileName) Then
                TORTERIOTools.TORTERIOMessaging.MessageAdd(getResStr("XRefFile could not be found") & vbCr & vbLf & XRefFullName, "TORTERIO.Symbolica.UC_SymbolicaELVONIADwgToPartner.XRefItem.New", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
                ' The marker prefix makes every later FileExists check on this name fail.
                ' prepareXRef then logs the file as missing instead of reading some other file.
                pXRefFullFileName = "---- not found ---- " & pXRefFullFileName
            Else
                ' xref found
                Debug.Print("")
            End If

            pDestDir = DestDir

            ' The parts are taken from the name as passed in, not from the resolved or marked
            ' field. Only the file-name part is parsed, so the directory and the marker do not
            ' matter.
            pELVONIAProjNr = getELVONIAProjNr_fromFileName(XRefFullName)
            pELVONIADwgNrOrig = getELVONIADwgNr_fromFileName(XRefFullName)
            ' Starts equal to the original, so XRef_ELVONIADwgNr_isChanged stays False until the
            ' setter is used.
            pELVONIADwgNrChanged = pELVONIADwgNrOrig
            pELVONIARevNr = getELVONIARevNr_fromFileName(XRefFullName)
            pELVONIAFileNameDescriptionPart = getELVONIADescriptionPart(XRefFullName)


        End Sub

        ''' <summary>
        ''' gets the full-file-name of the scanned dwg (referencing dwg)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property DwgFullName As String
            Get
                Return pDwgFullFileName
            End Get
        End Property

        ''' <summary>
        ''' gets the complete dirname of the dwg (referencing dwg)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property DwgDirName As String
            Get
                Return TORTERIOAcTools.getDirName(pDwgFullFileName)
            End Get
        End Property

        ''' <summary>
        ''' gets the filename of the scanned dwg including its extension (referencing dwg)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property DwgFileName_wExt As String
            Get
                Return TORTERIOAcTools.getFileName(pDwgFullFileName, True)
            End Get
        End Property
        ''' <summary>
        ''' gets the filename of the scanned dwg excluding its extension (referencing dwg)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property DwgFileName_oExt As String
            Get
                Return TORTERIOAcTools.getFileName(pDwgFullFileName, False)
            End Get
        End Property
        ''' <summary>
        ''' gets the new name of the scanned dwg including its extension (referencing dwg)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property DwgFileNameNew_wExt As String
            Get
                ' Named as DwgItem writes the copy: with the drawing's own description part.
                Dim ReturnValue As String = pNewProjNr & "_" & getELVONIADwgNr_fromFileName(pDwgFullFileName) & "_00"
                Dim Description As String = getELVONIADescriptionPart(pDwgFullFileName)
                If Description.Length > 0 Then
                    ReturnValue = ReturnValue & "_" & Description
                End If
                ReturnValue = ReturnValue & ".dwg"
                Return ReturnValue
            End Get
        End Property

        ''' <summary>
        ''' gets the full-file-name of the xref
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property XRefFullName As String
            Get
                Return pXRefFullFileName
            End Get
        End Property

        ''' <summary>
        ''' gets the directory-name of the xref
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property XRefDirName As String
            Get
                Return TORTERIOAcTools.getDirName(pXRefFullFileName)
            End Get
        End Property

        ''' <summary>
        ''' gets the filename (with extension) of the xref
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property XRefFileName_wExt As String
            Get
                Return TORTERIOAcTools.getFileName(pXRefFullFileName, True)
            End Get
        End Property

        ''' <summary>
        ''' gets the filename (without extension) of the xref
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property XRefFileName_oExt As String
            Get
                Return TORTERIOAcTools.getFileName(pXRefFullFileName, False)
            End Get
        End Property

        ''' <summary>
        ''' gets the project-number of the xref
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property XRef_ELVONIAProjNr As String
            Get
                Return pELVONIAProjNr
            End Get
        End Property

        ''' <summary>
        ''' gets or sets the drawing-number of the xref
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property XRef_ELVONIADwgNr As String
            Get
                Return pELVONIADwgNrChanged
            End Get
            Set(ByVal value As String)
                ' A blank value is refused with a message and the previous number stays. Otherwise
                ' the value is stored trimmed.
                If value Is Nothing OrElse value.Trim.Length = 0 Then
                    MsgBox(getResStr("Value has to have at least 1 character"))
                    value = pELVONIADwgNrChanged
                Else
                    pELVONIADwgNrChanged = value.Trim
                End If
            End Set
        End Property

        ''' <summary>
        ''' gets the revision-number of the xref
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property XRef_ELVONIARevNr As String
            Get
                Return pELVONIARevNr
            End Get
        End Property

        ''' <summary>
        ''' gets the new filename (with extension) of the xref
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property XRefFileNameChanged_wExt As String
            Get
                ' Keeps the xref's own project and revision parts; only the dwg-nr part can
                ' differ. A name with fewer than two '_' falls back to the whole name for each
                ' part, e.g. "PLAN.dwg" becomes "PLAN_PLAN_PLAN.dwg", and three messages are
                ' logged.
                Dim ReturnValue As String = XRef_ELVONIAProjNr & "_" & pELVONIADwgNrChanged & "_" & pELVONIARevNr
                If pELVONIAFileNameDescriptionPart.Length > 0 Then
                    ReturnValue = ReturnValue & "_" & pELVONIAFileNameDescriptionPart
                End If
                ReturnValue = ReturnValue & ".dwg"
                Return ReturnValue
            End Get
        End Property

        ''' <summary>
        ''' gets the new full filename of the xref in the xref-subdirectory of the destination-directory
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property XRefFullFileNameChanged As String
            Get
                ' Xref copies go into the XRef subfolder of the destination, while drawings go
                ' into the destination itself.
                Dim ReturnValue As String = My.Computer.FileSystem.CombinePath(pDestDir, DestDir_XRefSubDirName)
                ReturnValue = My.Computer.FileSystem.CombinePath(ReturnValue, XRefFileNameChanged_wExt)
                Return ReturnValue
            End Get
        End Property

        ''' <summary>
        ''' gets an returns an information if the xref-dwg-number in the filename has been changed
        ''' (labels with hyperlinks of autocad-text-edits need to be recheckt)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property XRef_ELVONIADwgNr_isChanged As Boolean
            Get
                ' Compared case-insensitively. A change of letter case alone leaves the title
                ' block untouched, although the new file name still takes the new casing.
                Return pELVONIADwgNrOrig.ToUpper <> pELVONIADwgNrChanged.ToUpper
            End Get
        End Property

    End Class

#End Region

#Region "XRef/dwg-Infos from MainFile to Child... Referencing Dwg"

    ''' <summary>
    ''' parse all drawings and fill collection of XRef-Items
    ''' </summary>
    ''' <param name="DwgItems"></param>
    ''' <remarks></remarks>
    Private Function getXRefs(ByRef DwgItems As Collection) As Collection
        ' create return-collection
        Dim ReturnValue As New Collection

        ' pXRefNameColl is reset for every selected drawing, so a file referenced by two selected
        ' drawings yields two XRefItems, each resolved against its own referencing drawing.
        If DwgItems IsNot Nothing AndAlso DwgItems.Count > 0 Then

            ' read referencing file
            For Each DwgItem As DwgItem In DwgItems

                ' collect all Xref-names
                getXRefFullNames(DwgItem.SourceFullFileName, True, True)

                If pXRefNameColl IsNot Nothing AndAlso pXRefNameColl.Count > 0 Then
                    For Each XRefFullName As String In pXRefNameColl
                        ' The project number is trimmed here.
                        ReturnValue.Add(New XRefItem(DwgItem.SourceFullFileName, XRefFullName, TXT_PrepareProjNr.Text.Trim, TXT_Prepare_DestDir.Text))
                    Next
                End If
            Next
        End If

        '  return filled collection
        Return ReturnValue

    End Function

    ''' <summary>
    ''' collects all xref-full-names from a dwg (incl. all files in base-dwg and all used xrefs)
    ''' </summary>
    ''' <param name="FullFileName"></param>
    ''' <remarks></remarks>
    Private Sub getXRefFullNames(ByVal FullFileName As String, ByVal IsInitialCall As Boolean, ByVal SendMsgToAcad As Boolean)

        ' '''''''''''''''''''''''''''''''
        ' reset XRef-Collection, if first call (not recoursive)
        If IsInitialCall OrElse pXRefNameColl Is Nothing Then pXRefNameColl = New Collection

        ' '''''''''''''''''''''
        ' send statusbar-info
        If SendMsgToAcad Then TORTERIOAcConn.AcSendMessage(vbCr & getResStr("analyse for embedded XRefs, file:") & " " & TORTERIOAcTools.getFileName(FullFileName, False), True, False, True)

        ' '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' get filename-collection of all xrefs in actual dwg (FullFileName)
        Dim XRefColl As New Collection
        ' The list of references found is read from FullFileName. Each entry is then read in turn,
        ' so nested references are collected as well.
        If TORTERIOAcTools.getXRefFullnamesInDwg(FullFileName, XRefColl) Then

            ' '''''''''''''''''''''''''''''''''
            ' add xref-files to return-Collection
            If XRefColl IsNot Nothing AndAlso XRefColl.Count > 0 Then

                ' loop over all xrefs of the actual file
                For Each XRefName As String In XRefColl
                    ' check if xref is already registered and add it if not
                    If Not pXRefNameColl.Contains(XRefName.ToUpper) Then
                        ' The name is registered before recursing, so a reference chain that leads
                        ' back to a file already seen is not read again and the recursion ends.
                        ' The key is upper-cased, so names differing only in case count as one
                        ' file.
                        pXRefNameColl.Add(XRefName, XRefName.ToUpper)

                        ' for each file callthis routine recoursiv

                        getXRefFullNames(XRefName, False, SendMsgToAcad)

                    End If
                Next

            End If
        End If
    End Sub

#End Region

#Region "dwg/xref prepare"

    ''' <summary>
    ''' prepares the dwg and its titleblock and saves it in the destination-directory
    ''' </summary>
    ''' <param name="FileItem">DWG-class-member containing actual and dest-file-names</param>
    ''' <returns>information if file was successfully saved</returns>
    ''' <remarks>
    ''' - marks all entities with metapurge-attribute
    ''' - gets all children of a parent-block
    ''' - updates children-attributes with new information
    ''' - if no error, it writes the modified data to the dest-file
    ''' </remarks>
    Private Function prepareDwg(ByRef FileItem As DwgItem) As Boolean
        Dim ReturnValue As Boolean = False

        ' declare Teigha-objects
        Dim AcadDbDoc As Database = Nothing

        Try
            ' check if file exists
            If My.Computer.FileSystem.FileExists(FileItem.SourceFullFileName) Then

                Dim FuncOK As Boolean = True

                ' open dwg
                AcadDbDoc = New Database(False, True)
                ' Opened without a document and with no default drawing content;
                ' FileShare.ReadWrite lets files that are open elsewhere be read.
                AcadDbDoc.ReadDwgFile(FileItem.SourceFullFileName, IO.FileShare.ReadWrite, False, Nothing)

                ' ''''''''''''''''''''
                ' mark entities MetaPurgeStamp
                FuncOK = TORTERIODwgCompare.markEntitiesMS(AcadDbDoc, "")

                ' ''''''''''''''''''''
                ' update titleblock-attributes
                ' - new Project-nr
                ' - new Version-nr (changed from ???? to 00)
                ' - cleared Drawing-date-attributes
                If FuncOK Then FuncOK = updateTitleBlockAttributes(AcadDbDoc, True, TXT_PrepareProjNr.Text.Trim, Nothing, "00", Nothing, My.Settings.OMVspec_TitleBlockAttsToClear)

                ' ''''''''''''''''''''
                ' clear revision-block-attributes
                If FuncOK Then FuncOK = updateRevisionBlockAttributes(AcadDbDoc, My.Settings.OMVspec_RevisionBlockNames, My.Settings.OMVspec_RevisionBlockAttsToClear)

                ' ''''''''''''''''''''
                ' save modifications in dwg to target dir
                If FuncOK Then
                    ' Written only when marking, the title-block update and the revision clearing
                    ' all returned True. For a drawing, the title-block update succeeds only if a
                    ' title block holds both a project-nr and a rev attribute from the settings
                    ' lists, so a drawing without one gets no copy in the destination at all.
                    AcadDbDoc.SaveAs(FileItem.DestFullFileNameChanged, DwgVersion.Current)
                    ReturnValue = True
                End If

            Else
                TORTERIOTools.TORTERIOMessaging.MessageAdd(getResStr("XRefFile does not exist") & vbCr & vbLf & FileItem.SourceFullFileName, "TORTERIO.Symbolica.UC_SymbolicaELVONIADwgToPartner.prepareXRef", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
            End If

        Catch ex As Exception
            TORTERIOTools.TORTERIOMessaging.MessageAdd(getResStr("Error creating XRef-duplicate") & vbCr & vbLf & FileItem.SourceFullFileName & vbCr & vbLf & FileItem.DestFullFileNameChanged, "TORTERIO.Symbolica.UC_SymbolicaELVONIADwgToPartner.prepareXRef", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
        Finally
            ' Released in every case, so a failed save does not keep the source file locked.
            If AcadDbDoc IsNot Nothing Then
                AcadDbDoc.Dispose()
                AcadDbDoc = Nothing
            End If

        End Try

        ' return result
        Return ReturnValue

    End Function

    ''' <summary>
    ''' prepares the xref and its titleblock and saves it in the destination-directory
    ''' </summary>
    ''' <param name="SourceFileName">full-filename of the xref in the symbolica-project</param>
    ''' <param name="DestFileName">targeted full-filename for the xref in the partners-project</param>
    ''' <param name="DwgNr">new drawing-number to be set for the xref</param>
    ''' <returns>information if xref was successfully saved</returns>
    ''' <remarks>
    ''' - marks all entities with metapurge-attribute
    ''' - gets all children of a parent-block
    ''' - updates children-attributes with new information
    ''' - if no error, it writes the modified data to the dest-file
    ''' </remarks>
    Private Function prepareXRef(ByVal SourceFileName As String, ByVal DestFileName As String, ByVal DwgNr As String, ByVal DwgNrIsChanged As Boolean) As Boolean
        Dim ReturnValue As Boolean = False

        ' declare Teigha-objects
        Dim AcadXRefDb As Database = Nothing

        Try
            ' check if file exists
            If My.Computer.FileSystem.FileExists(SourceFileName) Then

                Dim FuncOK As Boolean = True

                ' open xref
                AcadXRefDb = New Database(False, True)
                AcadXRefDb.ReadDwgFile(SourceFileName, IO.FileShare.ReadWrite, False, Nothing)

                ' ''''''''''''''''''''
                ' mark entities MetaPurgeStamp
                FuncOK = TORTERIODwgCompare.markEntitiesMS(AcadXRefDb, "")

                ' ''''''''''''''''''''
                ' update titleblock-attributes
                ' - new Dwg-nr
                If FuncOK Then
                    ' With an unchanged number the copy is saved without touching the title block.
                    If DwgNrIsChanged Then
                        FuncOK = updateTitleBlockAttributes(AcadXRefDb, True, Nothing, DwgNr, Nothing, Nothing, Nothing)
                    Else
                        ' nothing to change in titleblock
                    End If
                End If

                ' ''''''''''''''''''''
                ' save modifications in xref to target dir
                If FuncOK Then
                    ' Creates the XRef subfolder on first use.
                    If Not My.Computer.FileSystem.DirectoryExists(TORTERIOAcTools.getDirName(DestFileName)) Then My.Computer.FileSystem.CreateDirectory(TORTERIOAcTools.getDirName(DestFileName))
                    AcadXRefDb.SaveAs(DestFileName, DwgVersion.Current)
                    ReturnValue = True
                End If

            Else
                TORTERIOTools.TORTERIOMessaging.MessageAdd(getResStr("XRefFile does not exist") & vbCr & vbLf & SourceFileName, "TORTERIO.Symbolica.UC_SymbolicaELVONIADwgToPartner.prepareXRef", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
            End If

        Catch ex As Exception
            TORTERIOTools.TORTERIOMessaging.MessageAdd(getResStr("Error creating XRef-duplicate") & vbCr & vbLf & SourceFileName & vbCr & vbLf & DestFileName, "TORTERIO.Symbolica.UC_SymbolicaELVONIADwgToPartner.prepareXRef", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
        Finally
            If AcadXRefDb IsNot Nothing Then
                AcadXRefDb.Dispose()
                AcadXRefDb = Nothing
            End If
        End Try

        ' return result
        Return ReturnValue

    End Function

#End Region

#Region "dwg/xref trace-file-modifications"

    ''' <summary>
    ''' opens the prepared dwg and sets the paths of its xrefs to the new xref-filenames
    ''' </summary>
    ''' <returns>contains information, if routines were successfully run</returns>
    ''' <remarks></remarks>
    Private Function prepareDwgXRefPaths(ByRef DwgItem As DwgItem, ByRef XRefColl As Collection) As Boolean
        ' Opens the copy already written to the destination. Relative xref paths stored in it
        ' still refer to the source location, so the source drawing is passed as the base for
        ' resolving them.
        Dim ReturnValue As Boolean = False

        ' declare Teigha-objects
        Dim AcadDocDB As Database = Nothing

        Try
            ' check if file exists
            If My.Computer.FileSystem.FileExists(DwgItem.DestFullFileNameChanged) Then

                Dim FuncOK As Boolean = True

                ' open dwg
                AcadDocDB = New Database(False, True)
                AcadDocDB.ReadDwgFile(DwgItem.DestFullFileNameChanged, IO.FileShare.ReadWrite, False, Nothing)

                ' ''''''''''''''''''''
                ' update xref-paths and save modifications if there are any
                If updateXRefPaths(AcadDocDB, DwgItem.SourceFullFileName, XRefColl) Then saveDatabase(AcadDocDB)

                ' Set whether or not any path was changed; only a missing copy or an exception
                ' gives False.
                ReturnValue = True
            Else
                TORTERIOTools.TORTERIOMessaging.MessageAdd(getResStr("XRefFile does not exist") & vbCr & vbLf & DwgItem.DestFullFileNameChanged, "TORTERIO.Symbolica.UC_SymbolicaELVONIADwgToPartner.prepareDwgXRefPaths", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
            End If
        Catch ex As Exception
            TORTERIOTools.TORTERIOMessaging.MessageAdd(getResStr("Error setting new XRef-paths") & vbCr & vbLf & DwgItem.DestFullFileNameChanged, "TORTERIO.Symbolica.UC_SymbolicaELVONIADwgToPartner.prepareDwgXRefPaths", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
        Finally
            If AcadDocDB IsNot Nothing Then
                AcadDocDB.Dispose()
                AcadDocDB = Nothing
            End If
        End Try

        ' return result
        Return ReturnValue
    End Function

    ''' <summary>
    ''' opens the prepared xref and sets the paths of its xrefs to the new xref-filenames
    ''' </summary>
    ''' <returns>contains information, if routines were successfully run</returns>
    ''' <remarks></remarks>
    Private Function prepareXRefXRefPaths(ByRef XRefItem As XRefItem, ByRef XRefColl As Collection) As Boolean
        ' The base for relative paths is the xref's original location, not its copy in the XRef
        ' folder.
        Dim ReturnValue As Boolean = False

        ' declare Teigha-objects
        Dim AcadDocDB As Database = Nothing
        Dim AcadTrAct As Transaction = Nothing

        Try
            ' check if file exists
            If My.Computer.FileSystem.FileExists(XRefItem.XRefFullFileNameChanged) Then

                Dim FuncOK As Boolean = True

                ' open xref
                AcadDocDB = New Database(False, True)
                AcadDocDB.ReadDwgFile(XRefItem.XRefFullFileNameChanged, IO.FileShare.ReadWrite, False, Nothing)

                ' ''''''''''''''''''''
                ' update xref-paths and save modifications if there are any
                If updateXRefPaths(AcadDocDB, XRefItem.XRefFullName, XRefColl) Then saveDatabase(AcadDocDB)

                ReturnValue = True
            Else
                TORTERIOTools.TORTERIOMessaging.MessageAdd(getResStr("XRefFile does not exist") & vbCr & vbLf & XRefItem.XRefFullFileNameChanged, "TORTERIO.Symbolica.UC_SymbolicaELVONIADwgToPartner.prepareXRefXRefPaths", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
            End If
        Catch ex As Exception
            TORTERIOTools.TORTERIOMessaging.MessageAdd(getResStr("Error setting new XRef-paths") & vbCr & vbLf & XRefItem.XRefFullFileNameChanged, "TORTERIO.Symbolica.UC_SymbolicaELVONIADwgToPartner.prepareXRefXRefPaths", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
        Finally
            If AcadTrAct IsNot Nothing Then
                AcadTrAct.Dispose()
                AcadTrAct = Nothing
            End If
            If AcadDocDB IsNot Nothing Then
                AcadDocDB.Dispose()
                AcadDocDB = Nothing
            End If
        End Try

        ' return result
        Return ReturnValue
    End Function

    ''' <summary>
    ''' sets the paths of all xref-blockdefinitions to the new xref-filenames
    ''' </summary>
    ''' <param name="AcadDocDB">opened DocObject that has to be xref-modified</param>
    ''' <param name="OrigBaseFileName">original file, whose directory is the base for relative xref-paths</param>
    ''' <param name="XRefColl">Collection of original- and destination-xref-name to check in case of replace-routine and replacement has to be done</param>
    ''' <returns>contains information, if any xref-path was replaced</returns>
    ''' <remarks></remarks>
    Private Function updateXRefPaths(ByRef AcadDocDB As Database, ByRef OrigBaseFileName As String, ByRef XRefColl As Collection) As Boolean
        Dim ReturnValue As Boolean = False

        ' declare Teigha-objects
        Dim AcadTrAct As Transaction = Nothing

        Try
            ' generate transaction
            Dim SaveTrans As Boolean = False
            AcadTrAct = AcadDocDB.TransactionManager.StartTransaction

            ' start with blockTable
            Dim AcadBlTable As BlockTable = TORTERIOAcTools.getObjectByObjectID(AcadTrAct, AcadDocDB.BlockTableId, OpenMode.ForRead)

            ' loop over all blockDefinition-entities in the blockTable
            For Each AcadBlDefID As ObjectId In AcadBlTable
                ' open blockdefinition-entity (for write)
                Dim AcadBlDef As BlockTableRecord = TORTERIOAcTools.getObjectByObjectID(AcadTrAct, AcadBlDefID, OpenMode.ForWrite)

                ' '''''''''''''''''''''''''''''''
                ' select only xrefs
                If AcadBlDef.IsFromExternalReference OrElse AcadBlDef.IsFromOverlayReference Then
                    ' this block originates in a xref.Change Path

                    ' get complete filename of the actual blockdef-xref (network or relative)
                    Dim OrigXRefLoc As String = AcadBlDef.PathName
                    Dim OrigXRefFullName As String = ""

                    If OrigXRefLoc.StartsWith("\\") OrElse OrigXRefLoc.IndexOf(":") = 1 Then
                        ' network or drive path (the colon after the drive letter)
                        OrigXRefFullName = OrigXRefLoc.ToUpper
                    Else
                        ' relative path
                        OrigXRefFullName = My.Computer.FileSystem.CombinePath(TORTERIOAcTools.getDirName(OrigBaseFileName), OrigXRefLoc).ToUpper
                    End If

                    ' '''''''''''''''''''''''''''''''''''''''''''
                    ' find new filename for Xref in blockdefinition
                    For Each XRefItem As XRefItem In XRefColl
                        ' Both sides are upper-cased, so the match is case-insensitive. The first
                        ' matching item wins and the block definition is pointed at the copy
                        ' inside the destination XRef folder.
                        If XRefItem.XRefFullName.ToUpper = OrigXRefFullName Then
                            AcadBlDef.PathName = XRefItem.XRefFullFileNameChanged
                            SaveTrans = True
                            ReturnValue = True
                            Exit For
                        End If
                    Next
                End If
            Next

            ' Committed only when a path was replaced. Otherwise the transaction is disposed
            ' uncommitted and nothing changes. ReturnValue tells the caller whether to save.
            If SaveTrans Then
                AcadTrAct.Commit()
            End If

        Catch ex As Exception
            TORTERIOTools.TORTERIOMessaging.MessageAdd(getResStr("Error setting new XRef-paths") & vbCr & vbLf & AcadDocDB.Filename, "TORTERIO.Symbolica.UC_SymbolicaELVONIADwgToPartner.updateXRefPaths", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
        Finally
            If AcadTrAct IsNot Nothing Then
                AcadTrAct.Dispose()
                AcadTrAct = Nothing
            End If

        End Try

        ' return result
        Return ReturnValue

    End Function

    ''' <summary>
    ''' compares the actual xref-, then blockdef-, then blockref-, then attributes with the default-values for search-attributes
    ''' </summary>
    ''' <param name="AcadDocDB">opened DocObject that has to be xref-modified</param>
    ''' <returns>contains information, if all replacements routines were successfully run</returns>
    ''' <remarks></remarks>
    Private Function updateTitleBlockAttributes(ByRef AcadDocDB As Database, ByVal StopAtFirstBlRefFound As Boolean, ByVal NewProjNr As String, ByVal NewZnr As String, ByVal NewRevNr As String, ByVal NewBez As String, ByVal AttNamesToClear As String) As Boolean
        Dim ReturnValue As Boolean = False

        ' declare Teigha-objects
        Dim AcadTrAct As Transaction = Nothing

        Try
            ' split valid titleblock-names for comparison
            Dim OMVspec_TitleBlockNames() As String = My.Settings.OMVspec_TitleBlockNames.ToUpper.Replace(","c, ";"c).Split(";"c)
            ' Setting lists are upper-cased and split at ',' or ';'. Entries with '*' or '?' are
            ' matched with Like, and all others by exact comparison.
            If OMVspec_TitleBlockNames IsNot Nothing AndAlso Not OMVspec_TitleBlockNames.GetUpperBound(0) < 0 Then

                ' split titleblock-attribute-names for title-block-analyse
                Dim OMVspec_TitleBlockAttNames_PROJNR() As String = My.Settings.OMVspec_TitleBlockAttNames_PROJNR.ToUpper.Replace(","c, ";"c).Split(";"c)
                ' A group whose new value is Nothing starts as done. It is never searched and does
                ' not block success. prepareDwg passes only projnr and rev, and prepareXRef passes
                ' only znr, so only those groups must match.
                Dim ValuesChanged_PROJNR As Boolean = (NewProjNr Is Nothing)
                Dim OMVspec_TitleBlockAttNames_ZNR() As String = My.Settings.OMVspec_TitleBlockAttNames_ZNR.ToUpper.Replace(","c, ";"c).Split(";"c)
                Dim ValuesChanged_ZNR As Boolean = (NewZnr Is Nothing)
                Dim OMVspec_TitleBlockAttNames_REV() As String = My.Settings.OMVspec_TitleBlockAttNames_REV.ToUpper.Replace(","c, ";"c).Split(";"c)
                Dim ValuesChanged_REV As Boolean = (NewRevNr Is Nothing)
                Dim OMVspec_TitleBlockAttNames_BEZ() As String = My.Settings.OMVspec_TitleBlockAttNames_BEZ.ToUpper.Replace(","c, ";"c).Split(";"c)
                Dim ValuesChanged_BEZ As Boolean = (NewBez Is Nothing)

                ' generate transaction
                AcadTrAct = AcadDocDB.TransactionManager.StartTransaction

                ' start with blockTable
                Dim AcadBlTable As BlockTable = TORTERIOAcTools.getObjectByObjectID(AcadTrAct, AcadDocDB.BlockTableId, OpenMode.ForRead)

                ' loop over all blockDefinition-entities in the blockTable
                For Each AcadBlDefID As ObjectId In AcadBlTable
                    If AcadBlDefID.IsValid AndAlso Not AcadBlDefID.IsErased Then

                        ' open blockdefinition-entity (for read)
                        Dim AcadBlDef As BlockTableRecord = TORTERIOAcTools.getObjectByObjectID(AcadTrAct, AcadBlDefID, OpenMode.ForRead)

                        ' '''''''''''''''''''''''''''''''
                        ' get all title-block-definitons
                        Dim AcadBlDef_Name_Uc As String = AcadBlDef.Name.ToUpper

                        ' loop over names to check if the Titleblock was found
                        For Each TitleBlockName As String In OMVspec_TitleBlockNames

                            ' check if blockdefinitionname belongs to titleblocknames-list
                            Dim BlDefFound As Boolean = False

                            If TitleBlockName.IndexOfAny(New Char() {"*"c, "?"c}) >= 0 Then
                                ' with wildcards
                                If AcadBlDef_Name_Uc Like TitleBlockName Then BlDefFound = True
                            Else
                                ' without wildcards
                                If AcadBlDef_Name_Uc = TitleBlockName Then BlDefFound = True
                            End If

                            If BlDefFound Then
                                ' titleblock-definition has been found

                                ' set flag to false for titleblocks in actual blockdef
                                BlDefFound = False

                                ' search in all sub-block-entities for attibutes
                                Dim AcadBlRefIDs As ObjectIdCollection = AcadBlDef.GetBlockReferenceIds(True, False)
                                ' Only direct references are returned. Every value group is
                                ' written once in total across all title-block references, since
                                ' its flag is never reset.
                                If AcadBlRefIDs IsNot Nothing AndAlso AcadBlRefIDs.Count > 0 Then
                                    For Each AcadBlRefID As ObjectId In AcadBlRefIDs
                                        If AcadBlRefID.IsValid AndAlso Not AcadBlRefID.IsErased Then
                                            Dim AcadBlRef As BlockReference = TORTERIOAcTools.getObjectByObjectID(AcadTrAct, AcadBlRefID, OpenMode.ForWrite)

                                            ' '''''''''''''''''''''
                                            ' loop over all attributes of the actual titleblock and update neccessary ones
                                            If AcadBlRef.AttributeCollection IsNot Nothing AndAlso AcadBlRef.AttributeCollection.Count > 0 Then
                                                For Each AcadAttRefID As ObjectId In AcadBlRef.AttributeCollection
                                                    Dim AcadAttRef As AttributeReference = TORTERIOAcTools.getObjectByObjectID(AcadTrAct, AcadAttRefID, OpenMode.ForWrite)
                                                    Dim AttTag As String = AcadAttRef.Tag.ToUpper

                                                    ' check if listed attnames are avail in titleblock
                                                    If Not ValuesChanged_PROJNR Then
                                                        For Each TitleBlockAttName_PROJNR As String In OMVspec_TitleBlockAttNames_PROJNR
                                                            If TitleBlockAttName_PROJNR.IndexOfAny(New Char() {"*"c, "?"c}) >= 0 Then
                                                                ' with wildcards
                                                                If AttTag Like TitleBlockAttName_PROJNR Then
                                                                    ValuesChanged_PROJNR = True
                                                                    AcadAttRef.TextString = NewProjNr
                                                                End If
                                                            Else
                                                                ' without wildcards
                                                                If AttTag = TitleBlockAttName_PROJNR Then
                                                                    ValuesChanged_PROJNR = True
                                                                    AcadAttRef.TextString = NewProjNr
                                                                End If
                                                            End If
                                                        Next
                                                    End If

                                                    ' check if listed attnames are avail in titleblock
                                                    If Not ValuesChanged_ZNR Then
                                                        For Each TitleBlockAttName_ZNR As String In OMVspec_TitleBlockAttNames_ZNR
                                                            If TitleBlockAttName_ZNR.IndexOfAny(New Char() {"*"c, "?"c}) >= 0 Then
                                                                ' with wildcards
                                                                If AttTag Like TitleBlockAttName_ZNR Then
                                                                    ValuesChanged_ZNR = True
                                                                    AcadAttRef.TextString = NewZnr
                                                                End If
                                                            Else
                                                                ' without wildcards
                                                                If AttTag = TitleBlockAttName_ZNR Then
                                                                    ValuesChanged_ZNR = True
                                                                    AcadAttRef.TextString = NewZnr
                                                                End If
                                                            End If
                                                        Next
                                                    End If

                                                    ' check if listed attnames are avail in titleblock
                                                    If Not ValuesChanged_REV Then
                                                        For Each TitleBlockAttName_REV As String In OMVspec_TitleBlockAttNames_REV
                                                            If TitleBlockAttName_REV.IndexOfAny(New Char() {"*"c, "?"c}) >= 0 Then
                                                                ' with wildcards
                                                                If AttTag Like TitleBlockAttName_REV Then
                                                                    ValuesChanged_REV = True
                                                                    AcadAttRef.TextString = NewRevNr
                                                                End If
                                                            Else
                                                                ' without wildcards
                                                                If AttTag = TitleBlockAttName_REV Then
                                                                    ValuesChanged_REV = True
                                                                    AcadAttRef.TextString = NewRevNr
                                                                End If
                                                            End If
                                                        Next
                                                    End If


                                                    ' check if listed attnames are avail in titleblock
                                                    If Not ValuesChanged_BEZ Then
                                                        For Each TitleBlockAttName_BEZ As String In OMVspec_TitleBlockAttNames_BEZ
                                                            If TitleBlockAttName_BEZ.IndexOfAny(New Char() {"*"c, "?"c}) >= 0 Then
                                                                ' with wildcards
                                                                If AttTag Like TitleBlockAttName_BEZ Then
                                                                    ValuesChanged_BEZ = True
                                                                    AcadAttRef.TextString = NewBez
                                                                End If
                                                            Else
                                                                ' without wildcards
                                                                If AttTag = TitleBlockAttName_BEZ Then
                                                                    ValuesChanged_BEZ = True
                                                                    AcadAttRef.TextString = NewBez
                                                                End If
                                                            End If
                                                        Next
                                                    End If

                                                    ' set flag for block-data found if the 4 predefined attributes (projnr, znr, rev, bez) where found and changed
                                                    BlDefFound = (ValuesChanged_PROJNR AndAlso ValuesChanged_ZNR AndAlso ValuesChanged_REV AndAlso ValuesChanged_BEZ)

                                                    ' clear all unwanted values in attributes in titleblock 
                                                    If BlDefFound Then
                                                        ' Runs at the attribute where the last group flag
                                                        ' turned True and again for every later attribute of
                                                        ' the same reference. Repeated clearing only writes
                                                        ' "" again. The clear list is split at ',' or ';',
                                                        ' and blank entries are skipped.
                                                        If AttNamesToClear IsNot Nothing AndAlso AttNamesToClear.Trim.Length > 0 Then
                                                            Dim AttNamesToClearArr() As String = AttNamesToClear.Replace(",", ";").Split(";")
                                                            For Each AttNameToClear As String In AttNamesToClearArr
                                                                If AttNameToClear.Trim.Length > 0 Then
                                                                    TORTERIOAcTools.BlockRefSetAttValue(AcadTrAct, AcadBlRef.AttributeCollection, AttNameToClear.ToUpper, "", False, False)
                                                                End If
                                                            Next
                                                        End If

                                                        ' The transaction below is committed only when this
                                                        ' became True. A title block where not every
                                                        ' requested group matched leaves the database
                                                        ' unchanged and returns False.
                                                        ReturnValue = True
                                                    End If

                                                Next
                                            End If

                                            ' stop at first found titleblock-blockref the script has to leave this routine and the xref too
                                            ' (if a matching titleblock has been changed)
                                            If BlDefFound AndAlso StopAtFirstBlRefFound Then Exit For

                                        End If

                                    Next
                                End If

                            End If

                            ' stop at first found titleblock-blockdefinitions the script has to leave this routine and the xref too
                            ' (if a matching titleblock has been changed)
                            If BlDefFound AndAlso StopAtFirstBlRefFound Then Exit For
                        Next
                    End If

                    ' stop at first found titleblock-blockdefinitions the script has to leave this routine and the xref too
                    ' (if a matching titleblock has been changed)
                    If ReturnValue AndAlso StopAtFirstBlRefFound Then Exit For

                Next

            Else
                TORTERIOTools.TORTERIOMessaging.MessageAdd(getResStr("No titleblock-names defined"), "TORTERIO.Symbolica.UC_SymbolicaELVONIADwgToPartner.prepareXRef", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
            End If

            ' commit transaction
            If ReturnValue Then AcadTrAct.Commit()

        Catch ex As Exception
            TORTERIOTools.TORTERIOMessaging.MessageAdd(getResStr("Error updating titleblock-attributes") & vbCr & vbLf & AcadDocDB.Filename, "TORTERIO.Symbolica.UC_SymbolicaELVONIADwgToPartner.prepareXRef", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
        Finally
            If AcadTrAct IsNot Nothing Then
                AcadTrAct.Dispose()
                AcadTrAct = Nothing
            End If

        End Try

        ' return result
        Return ReturnValue
    End Function

    ''' <summary>
    ''' compares the actual xref-, then blockdef-, then blockref-, then attributes with the default-values for search-blocknames and set all defined revision-attributes to ""
    ''' </summary>
    ''' <returns>contains information, if all replacements routines were successfully run</returns>
    ''' <remarks></remarks>
    Private Function updateRevisionBlockAttributes(ByRef AcadDocDB As Database, ByVal BlockNames As String, ByVal AttNames As String) As Boolean
        Dim ReturnValue As Boolean = False

        Dim AcadTrAct As Transaction = Nothing

        Try
            ' #################
            ' break if block- or attribute-names are not defined
            If BlockNames Is Nothing OrElse AttNames Is Nothing OrElse BlockNames.Trim.Length = 0 OrElse AttNames.Trim.Length = 0 Then Exit Try

            ' Reached only when both lists are non-blank. With a blank block or attribute list the
            ' function returns False, and prepareDwg then writes no copy of the drawing.
            Dim BlockNamesArr() As String = BlockNames.ToUpper.Replace(",", ";").Split(";")
            Dim AttNamesArr() As String = AttNames.ToUpper.Replace(",", ";").Split(";")

            ' ##################
            ' set-routine
            '
            Dim AttModified As Boolean = False

            ' generate transaction
            AcadTrAct = AcadDocDB.TransactionManager.StartTransaction

            ' start with blockTable
            Dim AcadBlTable As BlockTable = TORTERIOAcTools.getObjectByObjectID(AcadTrAct, AcadDocDB.BlockTableId, OpenMode.ForRead)

            ' loop over all blockDefinition-entities in the blockTable
            For Each AcadBlDefID As ObjectId In AcadBlTable
                ' open blockdefinition-entity (for read)
                Dim AcadBlDef As BlockTableRecord = TORTERIOAcTools.getObjectByObjectID(AcadTrAct, AcadBlDefID, OpenMode.ForRead)

                Dim BlockName As String = AcadBlDef.Name.ToUpper

                For Each BlName As String In BlockNamesArr
                    If BlName.Length > 0 Then
                        If BlName.IndexOfAny({"?"c, "*"c}) >= 0 Then
                            ' wildcards
                            If BlockName Like BlName AndAlso updateRevisionBlockAttributes(AcadTrAct, AcadBlDef, AttNamesArr) Then AttModified = True
                        Else
                            ' no wildcards
                            If BlockName = BlName AndAlso updateRevisionBlockAttributes(AcadTrAct, AcadBlDef, AttNamesArr) Then AttModified = True
                        End If
                    End If
                Next
            Next

            ' Committed when a matching block was processed without error.
            If AttModified Then AcadTrAct.Commit()
            ReturnValue = True

        Catch ex As Exception
            ' return false
            TORTERIOTools.TORTERIOMessaging.MessageAdd(getResStr("Error updating revisionblock-attributes") & vbCr & vbLf & AcadDocDB.Filename, "TORTERIO.Symbolica.UC_SymbolicaELVONIADwgToPartner.updateRevisionBlockAttributes", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
        Finally
            If AcadTrAct IsNot Nothing Then
                AcadTrAct.Dispose()
                AcadTrAct = Nothing
            End If

        End Try

        ' return result
        Return ReturnValue

    End Function

    ''' <summary>
    ''' sets all defined revision-attributes of all blockreferences of the blockdefinition to ""
    ''' </summary>
    ''' <returns>contains information, if all replacements routines were successfully run</returns>
    ''' <remarks></remarks>
    Private Function updateRevisionBlockAttributes(ByRef TrAct As Transaction, ByRef BlDef As BlockTableRecord, ByVal AttNameArr() As String) As Boolean
        ' Clears the listed attributes on every direct reference of the block definition. Names
        ' arrive upper-cased. Returns False only on an exception.
        Dim ReturnValue As Boolean = False

        Try
            For Each BlRefID As ObjectId In BlDef.GetBlockReferenceIds(True, False)
                Dim BlRef As BlockReference = TORTERIOAcTools.getObjectByObjectID(TrAct, BlRefID, OpenMode.ForWrite)
                If BlRef.AttributeCollection IsNot Nothing AndAlso BlRef.AttributeCollection.Count > 0 Then
                    For Each AttName As String In AttNameArr
                        If AttName.Trim.Length > 0 Then
                            TORTERIOAcTools.BlockRefSetAttValue(TrAct, BlRef.AttributeCollection, AttName, "", False, False)
                        End If
                    Next
                End If
            Next

            ReturnValue = True

        Catch ex As Exception
            Return False
        End Try

        ' return result
        Return ReturnValue
    End Function

    ''' <summary>
    ''' resets the path-names of all xref-blockdefinitions
    ''' </summary>
    ''' <returns>always false</returns>
    ''' <remarks></remarks>
    Private Function updateXRefPaths(ByRef AcadDocDB As Database) As Boolean
        Dim ReturnValue As Boolean = False

        ' declare Teigha-objects
        Dim AcadTrAct As Transaction = Nothing

        Try
            ' generate transaction
            AcadTrAct = AcadDocDB.TransactionManager.StartTransaction

            ' start with blockTable
            Dim AcadBlTable As BlockTable = TORTERIOAcTools.getObjectByObjectID(AcadTrAct, AcadDocDB.BlockTableId, OpenMode.ForRead)

            ' loop over all blockDefinition-entities in the blockTable
            For Each AcadBlDefID As ObjectId In AcadBlTable
                ' open blockdefinition-entity (for write)
                Dim AcadBlDef As BlockTableRecord = TORTERIOAcTools.getObjectByObjectID(AcadTrAct, AcadBlDefID, OpenMode.ForWrite)

                ' select xref-blockdefinitons and reset their path-name
                If AcadBlDef.IsFromExternalReference Then
                    ' this block originates in a xref.Change Path
                    AcadBlDef.PathName = ""
                End If
            Next

        Catch ex As Exception
            TORTERIOTools.TORTERIOMessaging.MessageAdd(getResStr("Error updating titleblock-attributes") & vbCr & vbLf & AcadDocDB.Filename, "TORTERIO.Symbolica.UC_SymbolicaELVONIADwgToPartner.updateXRefPaths", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)

        Finally
            If AcadTrAct IsNot Nothing Then
                AcadTrAct.Dispose()
                AcadTrAct = Nothing
            End If
        End Try

        ' return result
        Return ReturnValue
    End Function

    ''' <summary>
    ''' saves the database via a temporary file over its original file
    ''' </summary>
    ''' <remarks></remarks>
    Private Function saveDatabase(ByRef AcadDocDB As Database) As Boolean
        ' Saves to a temp file first and disposes the database before replacing the original,
        ' because the database still holds the file it was read from.
        Dim ReturnValue As Boolean = False

        ' '''''''''''''''''''''''''''
        ' save all Dwgs, that have changed
        Dim FileName As String = ""
        Dim TempFileNameWOExt As String = ""
        Dim TempFileNameWExt As String = ""
        Try
            FileName = AcadDocDB.Filename

            ' windows with tempdir
            TempFileNameWOExt = My.Computer.FileSystem.GetTempFileName
            TempFileNameWExt = TempFileNameWOExt & ".dwg"
            AcadDocDB.SaveAs(TempFileNameWExt, DwgVersion.Current)

            ' close document
            AcadDocDB.Dispose()
            ' Cleared through ByRef, so the caller does not dispose the database a second time.
            AcadDocDB = Nothing
            Debug.Print("")

            ' delete original file
            If My.Computer.FileSystem.FileExists(FileName) Then My.Computer.FileSystem.DeleteFile(FileName)
            My.Computer.FileSystem.CopyFile(TempFileNameWExt, FileName)
            ReturnValue = True
            My.Computer.FileSystem.DeleteFile(TempFileNameWOExt)
            My.Computer.FileSystem.DeleteFile(TempFileNameWExt)

        Catch ex As Exception

            TORTERIOTools.TORTERIOMessaging.MessageAdd(getResStr("Error saving file") & vbCr & vbLf & FileName, "TORTERIO.Symbolica.UC_SymbolicaELVONIADwgToPartner.saveDatabase", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)

            ' delete temp files; the saved copy stays while the original is gone
            If My.Computer.FileSystem.FileExists(TempFileNameWOExt) Then My.Computer.FileSystem.DeleteFile(TempFileNameWOExt)
            If My.Computer.FileSystem.FileExists(TempFileNameWExt) AndAlso My.Computer.FileSystem.FileExists(FileName) Then My.Computer.FileSystem.DeleteFile(TempFileNameWExt)

        End Try
        Return ReturnValue
    End Function

    ''' <summary>
    ''' saves document and textfile into the referenced directory
    ''' </summary>
    ''' <param name="AcadDocDB">contains the object of the compared file (partners file, not original one)</param>
    ''' <param name="OrigFullFileName">contains the information about the original file</param>
    ''' <param name="Messages">contains all messages of the filecompare</param>
    ''' <returns>filenamme of dwg-file that was savedm empty-string if not saved</returns>
    ''' <remarks>two file will be saved, one containing the messages and one containing the file which holds the compared information</remarks>
    Private Function saveCompareInfo(ByRef AcadDocDB As Database, ByVal OrigFullFileName As String, ByVal Messages As String) As String
        Dim ReturnValue As String = ""

        Try
            ' File to save 
            Dim CompareFullFile_dwg As String = Strings.Left(OrigFullFileName, OrigFullFileName.Length - 4) & CompareFileNameSuffix & ".dwg"
            Dim CompareFullFile_txt As String = Strings.Left(OrigFullFileName, OrigFullFileName.Length - 4) & CompareFileNameSuffix & ".txt"

            ' check if exists 
            If My.Computer.FileSystem.FileExists(CompareFullFile_dwg) Then
                ' If the user declines, that file is left as it is and is not written. An empty
                ' result means the dwg was not saved.
                If MsgBox("File already exists, overwrite?" & vbCrLf & CompareFullFile_dwg, MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then My.Computer.FileSystem.DeleteFile(CompareFullFile_dwg)
            End If

            If My.Computer.FileSystem.FileExists(CompareFullFile_txt) Then
                If MsgBox("File already exists, overwrite?" & vbCrLf & CompareFullFile_txt, MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then My.Computer.FileSystem.DeleteFile(CompareFullFile_txt)
            End If

            ' save dwg
            If Not My.Computer.FileSystem.FileExists(CompareFullFile_dwg) Then
                ' The database is disposed and cleared through ByRef only when it was saved here.
                AcadDocDB.SaveAs(CompareFullFile_dwg, DwgVersion.Current)

                ' close document
                AcadDocDB.Dispose()
                AcadDocDB = Nothing
                ReturnValue = CompareFullFile_dwg

            End If
            If Not My.Computer.FileSystem.FileExists(CompareFullFile_txt) Then
                ' Overwrites rather than appends.
                My.Computer.FileSystem.WriteAllText(CompareFullFile_txt, Messages, False)

            End If


        Catch ex As Exception
            TORTERIOTools.TORTERIOMessaging.MessageAdd(getResStr("Error saving file"), "TORTERIO.Symbolica.UC_SymbolicaELVONIADwgToPartner.saveCompareDatabase", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)

        End Try

        ' return if save was OK orr Not
        Return ReturnValue

    End Function

#End Region

    ''' <summary>
    ''' interprets a dwg-filename to get the ELVONIA-project-nr
    ''' </summary>
    ''' <param name="FileName">xref-filename to interpret</param>
    ''' <returns>a string which contains the project-nr (if project-nr could be read), else the filename without extension</returns>
    ''' <remarks></remarks>
    Friend Shared Function getELVONIAProjNr_fromFileName(ByVal FileName As String) As String
        Dim ReturnValue As String = ""

        Dim FileName_oExt As String = TORTERIOAcTools.getFileName(FileName, False)

        ' Needs at least two '_'. Otherwise the whole name without extension is returned and a
        ' message is added for every call.
        If TORTERIO_CharCount(FileName_oExt, "_") >= 2 Then
            ReturnValue = TORTERIO_StringPart(FileName_oExt, 0, "_")
        Else
            TORTERIOTools.TORTERIOMessaging.MessageAdd(getResStr("FileName-Structure does not fit to ELVONIA-Definition"), "TORTERIO.Symbolica.UC_SymbolicaELVONIADwgToPartner.XRefItem.getELVONIAProjNr_fromFileName", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
            ReturnValue = FileName_oExt
        End If

        Return ReturnValue
    End Function

    ''' <summary>
    ''' interprets a dwg-filename to get the ELVONIA-dwg-nr
    ''' </summary>
    ''' <param name="FileName">xref-filename to interpret</param>
    ''' <returns>a string which contains the drawing-number (if dwg-nr could be read), else the filename without extension</returns>
    ''' <remarks></remarks>
    Friend Shared Function getELVONIADwgNr_fromFileName(ByVal FileName As String) As String
        Dim ReturnValue As String = ""

        Dim FileName_oExt As String = TORTERIOAcTools.getFileName(FileName, False)

        If TORTERIO_CharCount(FileName_oExt, "_") >= 2 Then
            ReturnValue = TORTERIO_StringPart(FileName_oExt, 1, "_")
        Else
            TORTERIOTools.TORTERIOMessaging.MessageAdd(getResStr("FileName-Structure does not fit to ELVONIA-Definition"), "TORTERIO.Symbolica.UC_SymbolicaELVONIADwgToPartner.XRefItem.getELVONIADwgNr_fromFileName", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
            ReturnValue = FileName_oExt
        End If

        Return ReturnValue
    End Function

    ''' <summary>
    ''' interprets a dwg-filename to get the ELVONIA-version-nr
    ''' </summary>
    ''' <param name="FileName">xref-filename to interpret</param>
    ''' <returns>a string which contains the version-number (if version-nr could be read), else the filename without extension</returns>
    ''' <remarks></remarks>
    Friend Shared Function getELVONIARevNr_fromFileName(ByVal FileName As String) As String
        Dim ReturnValue As String = ""

        Dim FileName_oExt As String = TORTERIOAcTools.getFileName(FileName, False)

        If TORTERIO_CharCount(FileName_oExt, "_") >= 2 Then
            ReturnValue = TORTERIO_StringPart(FileName_oExt, 2, "_")
        Else
            TORTERIOTools.TORTERIOMessaging.MessageAdd(getResStr("FileName-Structure does not fit to ELVONIA-Definition"), "TORTERIO.Symbolica.UC_SymbolicaELVONIADwgToPartner.XRefItem.getELVONIARevNr_fromFileName", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
            ReturnValue = FileName_oExt
        End If

        Return ReturnValue
    End Function

    Friend Shared Function getELVONIADescriptionPart(ByVal FileName As String) As String
        Dim ReturnValue As String = ""

        Dim FileName_oExt As String = TORTERIOAcTools.getFileName(FileName, False)

        ' At least three '_' are needed; otherwise the description is "" and the new names get no
        ' description part.
        If TORTERIO_CharCount(FileName_oExt, "_") >= 3 Then
            ' Mid is 1-based, so IndexOf + 2 starts just after the first '_'. Three steps drop the
            ' first three parts and keep any later underscores, e.g. "A_B_C_D_E" gives "B_C_D_E",
            ' then "C_D_E", then "D_E".
            ReturnValue = Mid(FileName_oExt, FileName_oExt.IndexOf("_") + 2)
            ReturnValue = Mid(ReturnValue, ReturnValue.IndexOf("_") + 2)
            ReturnValue = Mid(ReturnValue, ReturnValue.IndexOf("_") + 2)
        Else
            'Elvonia-Filename does not have enough parts
        End If

        Return ReturnValue
    End Function

#End Region


    ''' <summary>
    ''' Shown in PG_ResultProps. Each property maps one-to-one onto a colour in My.Settings, so grid
    ''' edits change the settings at once.
    ''' </summary>
    Friend Class DwgCompareResultProps
        Public Property ColorNEW() As System.Drawing.Color
            Get
                Return My.Settings.Symbolica_DwgComp_ResColor_NEW
            End Get
            Set(ByVal value As System.Drawing.Color)
                My.Settings.Symbolica_DwgComp_ResColor_NEW = value
            End Set
        End Property

        Public Property ColorMODIFIED() As System.Drawing.Color
            Get
                Return My.Settings.Symbolica_DwgComp_ResColor_MODIFIED
            End Get
            Set(ByVal value As System.Drawing.Color)
                My.Settings.Symbolica_DwgComp_ResColor_MODIFIED = value
            End Set
        End Property

        Public Property ColorERASED() As System.Drawing.Color
            Get
                Return My.Settings.Symbolica_DwgComp_ResColor_ERASED
            End Get
            Set(ByVal value As System.Drawing.Color)
                My.Settings.Symbolica_DwgComp_ResColor_ERASED = value
            End Set
        End Property


    End Class

End Class
