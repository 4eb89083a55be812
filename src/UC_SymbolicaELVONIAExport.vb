' Lists the config-version folders found under the Symbolica apps directory, lets the user pick
' one, and loads that folder's drawing properties into the property grid together with its
' translation file. The chosen version is saved to settings. The "next" command walks the grid
' rows downward from the selected row, evaluating each config line and writing its value into the
' property container. The walk stops where a row needs manual input or cannot be evaluated.
' Messages collected during a walk are shown afterwards only when the user started it.
Imports TORTERIO.TORTERIOTools
Imports TORTERIO.Symbolica.SymbolicaAcad
Imports TORTERIO.TORTERIOAcadConn

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class UC_SymbolicaELVONIAExport
    Inherits System.Windows.Forms.UserControl

    'Ziel der Anwendung ist es, aus der Zeichnung am Bildschrim alle Attrbibute und 
    'Weitere Informationen zu Exportieren. zur Analyse siehe ELVONIA-Formular

#Region "Consts"
    'Installationsverzeichnisse für Config-Files
    Private Const ConfigDirNamePrefix As String = "config_ELVONIA_"
    Private Const LayoutExtentsSeperator As String = "!"
    'VOrgaben zu Ausgabe-Formaten und Versionen
    'CSVFile
    Private Const CSVFileExtension As String = ".csv"
    Private Const CSVFileFieldSeparator As String = ";"
    'TIFFFile
    Private Const TIFFFileExtension As String = ".tif"
    'PDFAFile
    Private Const PDFAFileExtension As String = ".pdf"
    'COOFile
    Private Const COOFileExtension As String = ".txp"
    Private Const COOFileFieldSeparator As String = ";"
    'VERFile
    Private Const VERFileExtension As String = ".ver"
    'Syntax-File
    Private Const CSVExportSyntaxFileName As String = "ExportSyntaxCSV.txt"

    ''' <summary>
    ''' Appended directly to the apps path setting with no separator in between, so that setting
    ''' must end with a path separator.
    ''' </summary>
    Private Const SymbolicaAppDir As String = "SymbolicaNET_ELVONIA"

#End Region

    ''' <summary>
    ''' Stays empty until a selected version folder exists on disk, and is cleared again at the
    ''' start of every grid reset.
    ''' </summary>
    Private pCfgFullDirName As String = ""

    Private CSVEncoding As System.Text.Encoding = System.Text.Encoding.UTF8

#Region "DB-Musst is "

    Private pDS01 As DataSet = Nothing
    Private pDS02 As DataSet = Nothing
    Private pDS03 As DataSet = Nothing

    Private pDSConnectFailed As Boolean = False

#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UC_SymbolicaELVONIAExport))
        Me.ToolTipMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.COMB_ExportConfigVersion = New System.Windows.Forms.ComboBox()
        Me.CMD_DwgPropsNext = New System.Windows.Forms.Button()
        Me.CMD_ExportStart = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PAN_ExportConfigVersion = New System.Windows.Forms.Panel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PG_DwgProps = New System.Windows.Forms.PropertyGrid()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.ToolTipSubInfo = New System.Windows.Forms.ToolTip(Me.components)
        Me.CMD_ExportStart_PDF = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.PAN_ExportConfigVersion.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolTipMain
        '
        Me.ToolTipMain.AutomaticDelay = 200
        Me.ToolTipMain.ToolTipTitle = "Function"
        '
        'COMB_ExportConfigVersion
        '
        resources.ApplyResources(Me.COMB_ExportConfigVersion, "COMB_ExportConfigVersion")
        Me.COMB_ExportConfigVersion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.COMB_ExportConfigVersion.FormattingEnabled = True
        Me.COMB_ExportConfigVersion.Name = "COMB_ExportConfigVersion"
        Me.ToolTipMain.SetToolTip(Me.COMB_ExportConfigVersion, resources.GetString("COMB_ExportConfigVersion.ToolTip"))
        Me.ToolTipSubInfo.SetToolTip(Me.COMB_ExportConfigVersion, resources.GetString("COMB_ExportConfigVersion.ToolTip1"))
        '
        'CMD_DwgPropsNext
        '
        resources.ApplyResources(Me.CMD_DwgPropsNext, "CMD_DwgPropsNext")
        Me.CMD_DwgPropsNext.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_DwgPropsNext.Name = "CMD_DwgPropsNext"
        Me.ToolTipMain.SetToolTip(Me.CMD_DwgPropsNext, resources.GetString("CMD_DwgPropsNext.ToolTip"))
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_DwgPropsNext, resources.GetString("CMD_DwgPropsNext.ToolTip1"))
        Me.CMD_DwgPropsNext.UseVisualStyleBackColor = True
        '
        'CMD_ExportStart
        '
        resources.ApplyResources(Me.CMD_ExportStart, "CMD_ExportStart")
        Me.CMD_ExportStart.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_ExportStart.Name = "CMD_ExportStart"
        Me.ToolTipMain.SetToolTip(Me.CMD_ExportStart, resources.GetString("CMD_ExportStart.ToolTip"))
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_ExportStart, resources.GetString("CMD_ExportStart.ToolTip1"))
        Me.CMD_ExportStart.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.PAN_ExportConfigVersion)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'PAN_ExportConfigVersion
        '
        resources.ApplyResources(Me.PAN_ExportConfigVersion, "PAN_ExportConfigVersion")
        Me.PAN_ExportConfigVersion.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PAN_ExportConfigVersion.Controls.Add(Me.COMB_ExportConfigVersion)
        Me.PAN_ExportConfigVersion.Name = "PAN_ExportConfigVersion"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.ControlDark
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.ForeColor = System.Drawing.SystemColors.InactiveBorder
        Me.Label5.Name = "Label5"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Panel3
        '
        resources.ApplyResources(Me.Panel3, "Panel3")
        Me.Panel3.Name = "Panel3"
        '
        'Panel4
        '
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.Label2)
        Me.Panel4.Controls.Add(Me.CMD_DwgPropsNext)
        Me.Panel4.Controls.Add(Me.PG_DwgProps)
        resources.ApplyResources(Me.Panel4, "Panel4")
        Me.Panel4.Name = "Panel4"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.ControlDark
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.ForeColor = System.Drawing.SystemColors.InactiveBorder
        Me.Label2.Name = "Label2"
        '
        'PG_DwgProps
        '
        resources.ApplyResources(Me.PG_DwgProps, "PG_DwgProps")
        Me.PG_DwgProps.Name = "PG_DwgProps"
        Me.PG_DwgProps.PropertySort = System.Windows.Forms.PropertySort.Alphabetical
        Me.PG_DwgProps.ToolbarVisible = False
        '
        'Panel5
        '
        resources.ApplyResources(Me.Panel5, "Panel5")
        Me.Panel5.Name = "Panel5"
        '
        'Panel6
        '
        resources.ApplyResources(Me.Panel6, "Panel6")
        Me.Panel6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel6.Controls.Add(Me.CMD_ExportStart_PDF)
        Me.Panel6.Controls.Add(Me.CMD_ExportStart)
        Me.Panel6.MinimumSize = New System.Drawing.Size(0, 52)
        Me.Panel6.Name = "Panel6"
        '
        'ToolTipSubInfo
        '
        Me.ToolTipSubInfo.AutoPopDelay = 20000
        Me.ToolTipSubInfo.InitialDelay = 2000
        Me.ToolTipSubInfo.ReshowDelay = 2000
        '
        'CMD_ExportStart_PDF
        '
        resources.ApplyResources(Me.CMD_ExportStart_PDF, "CMD_ExportStart_PDF")
        Me.CMD_ExportStart_PDF.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_ExportStart_PDF.Name = "CMD_ExportStart_PDF"
        Me.ToolTipMain.SetToolTip(Me.CMD_ExportStart_PDF, resources.GetString("CMD_ExportStart_PDF.ToolTip"))
        Me.ToolTipSubInfo.SetToolTip(Me.CMD_ExportStart_PDF, resources.GetString("CMD_ExportStart_PDF.ToolTip1"))
        Me.CMD_ExportStart_PDF.UseVisualStyleBackColor = True
        '
        'UC_SymbolicaELVONIAExport
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.Panel6)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.Name = "UC_SymbolicaELVONIAExport"
        Me.Panel1.ResumeLayout(False)
        Me.PAN_ExportConfigVersion.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolTipMain As System.Windows.Forms.ToolTip
    Friend WithEvents ToolTipSubInfo As System.Windows.Forms.ToolTip
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents PAN_ExportConfigVersion As System.Windows.Forms.Panel
    Friend WithEvents COMB_ExportConfigVersion As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents PG_DwgProps As System.Windows.Forms.PropertyGrid
    Friend WithEvents CMD_DwgPropsNext As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents CMD_ExportStart As System.Windows.Forms.Button
    Friend WithEvents CMD_ExportStart_PDF As System.Windows.Forms.Button

    ''' <summary>
    ''' Fills the combo box and picks a version. Setting SelectedIndex raises SelectedIndexChanged,
    ''' which loads the grid through resetPropGrid.
    ''' </summary>
    Private Sub UC_SymbolicaELVONIAExport_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        COMB_ExportConfigVersion.Items.Clear()

        ' Stays -1 when no folder matches the version saved in settings.
        Dim chosenDirIdex As Integer = -1

        ' Searches only the top level for folders whose names start with the prefix. The folder's
        ' suffix is what the combo box shows.
        For Each ConfigDir As String In My.Computer.FileSystem.GetDirectories(My.Settings.TORTERIOAcadAppsPath & SymbolicaAppDir, Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, ConfigDirNamePrefix & "*")

            ' Mid is 1-based, so +2 turns the 0-based (back)slash index into the position after it,
            ' and the prefix length skips "config_ELVONIA_". Example: "C:\apps\config_ELVONIA_V2" has its
            ' last backslash at 7, and 7+15+2 = 24 gives "V2".
            Dim shortname As String = Mid(ConfigDir, ConfigDir.LastIndexOfAny("\/".ToCharArray) + ConfigDirNamePrefix.Length + 2)

            COMB_ExportConfigVersion.Items.Add(shortname)

            If shortname = My.Settings.AppForm_COMB_ExportConfigVersion Then
                chosenDirIdex = COMB_ExportConfigVersion.Items.Count - 1
            End If
        Next

        ' Falls back to the last listed folder. With no folders, nothing is selected, no grid is
        ' loaded, and pCfgFullDirName stays empty.
        If chosenDirIdex >= 0 Then
            COMB_ExportConfigVersion.SelectedIndex = chosenDirIdex
        ElseIf COMB_ExportConfigVersion.Items.Count > 0 Then
            COMB_ExportConfigVersion.SelectedIndex = COMB_ExportConfigVersion.Items.Count - 1
        End If
    End Sub

    ''' <summary>
    ''' Also runs when the Load handler sets the initial selection, so error messages can appear as
    ''' soon as the tab loads.
    ''' </summary>
    Private Sub COMB_ExportConfigVersion_SelectedIndexChanged(sender As Object, e As EventArgs) Handles COMB_ExportConfigVersion.SelectedIndexChanged

        resetPropGrid(True)

    End Sub

    ''' <summary>
    ''' Clears the grid and the folder path before checking the folder. A missing folder therefore
    ''' leaves both empty, and the setting is left unchanged.
    ''' </summary>
    Public Sub resetPropGrid(OutputErrMessages As Boolean)

        Me.PG_DwgProps.SelectedObject = Nothing

        pCfgFullDirName = ""
        Dim newCfgFullDirName As String

        newCfgFullDirName = My.Settings.TORTERIOAcadAppsPath & SymbolicaAppDir & "\" & ConfigDirNamePrefix & COMB_ExportConfigVersion.Text

        If My.Computer.FileSystem.DirectoryExists(newCfgFullDirName) Then

            My.Settings.AppForm_COMB_ExportConfigVersion = COMB_ExportConfigVersion.Text

            pCfgFullDirName = newCfgFullDirName

            ' The container is only shown when it reports itself initialized from the folder's
            ' config files.
            Dim myPropContainer As DwgProps = New DwgProps(pCfgFullDirName)

            If myPropContainer.isInitialized Then
                Me.PG_DwgProps.SelectedObject = myPropContainer
                ' Selects the first row under the same parent so that the next walk starts from
                ' the top.
                Me.PG_DwgProps.SelectedGridItem = Me.PG_DwgProps.SelectedGridItem.Parent.GridItems(0)

                ' The translation file is read only after the properties loaded. If it fails, the
                ' grid still stays filled.
                If Not ELVONIAAttributeTranslate.importTranslationFile(newCfgFullDirName) Then
                    If OutputErrMessages Then
                        TORTERIOMessaging.MessageAdd(Symbolica_UiMain.getResStr("Error reading translation-file"), "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.COMB_ExportConfigVersion_SelectedIndexChanged", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
                    End If
                End If

            Else
                If OutputErrMessages Then
                    TORTERIOMessaging.MessageAdd(Symbolica_UiMain.getResStr("Error reading DwgProp-Configfiles"), "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.COMB_ExportConfigVersion_SelectedIndexChanged", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Fills the combo box first if the tab was never loaded, so callers get the folder of the
    ''' selected or fallback version.
    ''' </summary>
    Public ReadOnly Property CfgFullDirName As String
        Get
            ensureConfigVersions()
            Return pCfgFullDirName
        End Get
    End Property

    ''' <summary>
    ''' Lists the config versions as the tab's Load does, for the commands run before the tab was shown.
    ''' </summary>
    Friend Sub ensureConfigVersions()
        ' Rescans on every call while no version folders exist, because the item count then stays
        ' zero.
        If COMB_ExportConfigVersion.Items.Count = 0 Then UC_SymbolicaELVONIAExport_Load(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Holds a document lock for the whole walk and releases it in Finally, even when the walk
    ''' throws.
    ''' </summary>
    Private Sub CMD_DwgPropsNext_Click(sender As Object, e As EventArgs) Handles CMD_DwgPropsNext.Click

        Dim docLock As Bricscad.ApplicationServices.DocumentLock = Nothing
        ' Only messages added after this ID belong to this click and are shown on error.
        Dim LastMessageIDBeforeHere As Long = TORTERIOMessaging.MessagesLastID(TORTERIOTools.TORTERIOMessaging.MsgTypes.All)
        Try
            docLock = TORTERIOAcadConn.TORTERIOAcConn.AcadDocument_Current.LockDocument

            getDwgPropsNext(True)

        Catch ex As Exception
            TORTERIOMessaging.MessageAdd2("Unknown Error during 'DwgPropsNext'", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
            TORTERIOMessaging.MessagesShow(LastMessageIDBeforeHere, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, Nothing, False, False)
        Finally
            If docLock IsNot Nothing Then
                docLock.Dispose()
                docLock = Nothing
            End If
        End Try


    End Sub
    ''' <summary>
    ''' Resumes from the selected row. Manual rows are skipped, and evaluated values are stored in
    ''' the container under the row's property name.
    ''' </summary>
    Public Sub getDwgPropsNext(StartedManually As Boolean)

        'Alle Props werden von oben nach unten durchlaufen.
        'Die 1. wird übesprungen, weil das der Zeichnungspfade sind.
        'die folgenden werden abgefragt (´und Durchlauf nach unten gestoppt, falls MenschErforderlich)

        Dim RowFirstFound As Integer = 0

        ' Finds the selected row's index among its siblings. If it is not found, the walk starts
        ' at row 0.
        For i As Integer = 0 To PG_DwgProps.SelectedGridItem.Parent.GridItems.Count - 1
            If PG_DwgProps.SelectedGridItem.Parent.GridItems(i).Equals(PG_DwgProps.SelectedGridItem) Then
                RowFirstFound = i
                Exit For
            End If
        Next
        Dim startedAtRow As Integer = RowFirstFound


        Dim LastMessageIDBeforeHere As Long = TORTERIOMessaging.MessagesLastID(TORTERIOTools.TORTERIOMessaging.MsgTypes.All)
        Dim ErrorOfTranslatorHasOccured As Boolean = False

        Try
            While RowFirstFound < (PG_DwgProps.SelectedGridItem.Parent.GridItems.Count)

                PG_DwgProps.SelectedGridItem = PG_DwgProps.SelectedGridItem.Parent.GridItems(RowFirstFound)

                Dim ocfl As CfgLine = getCfgLine(PG_DwgProps.SelectedGridItem)

                If ocfl IsNot Nothing Then
                    ' A manual row at the start row is stepped over. A later manual row ends a
                    ' user-started walk at that row but is passed over otherwise. Example: a walk
                    ' started at row 2 with row 5 manual stops at row 5 when StartedManually, and
                    ' continues past it when not.
                    If ocfl.ManualSet Then
                        If RowFirstFound > startedAtRow Then
                            If StartedManually Then
                                Exit While
                            End If
                        End If
                        RowFirstFound += 1
                    Else
                        ' A failed evaluation ends the walk with that row selected, so the next
                        ' click starts there again.
                        If ocfl.evalValue(StartedManually) Then
                            CType(PG_DwgProps.SelectedObject, DwgProps)(PG_DwgProps.SelectedGridItem.PropertyDescriptor.Name) = ocfl.PropValue
                            RowFirstFound += 1
                        Else
                            Exit While
                        End If
                    End If
                    ' Only rows the walk moves past reach these checks, because every stop exits
                    ' the loop before them. The last paper-format value and the last value of an
                    ' X02_ property are remembered on the container.
                    If ocfl.PropValue.StartsWith("DIN A") Then
                        CType(PG_DwgProps.SelectedObject, DwgProps).LastPaperFormatName = ocfl.PropValue
                    End If
                    If ocfl.PropName Like "X02_*" Then
                        CType(PG_DwgProps.SelectedObject, DwgProps).LastMassstabStr = ocfl.PropValue
                    End If

                Else
                    'interner Konvertierungs-Fehler
                    Exit While
                End If

            End While


        Catch ex As Exception
            ' The exception is logged and the walk ends at whichever row was selected when it was
            ' thrown.
            TORTERIOMessaging.MessageAdd2("Unknown Error during 'getDwgPropsNext'", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
        Finally

        End Try
        ' The label is captured before Refresh so the stop row can be found again by label
        ' afterwards.
        Dim StopLabel As String = PG_DwgProps.SelectedGridItem.Label
        PG_DwgProps.Refresh()
        ' Mono's grid selects its first row again on Refresh; the next walk resumes where this one stopped.
        For Each Item As GridItem In PG_DwgProps.SelectedGridItem.Parent.GridItems
            If Item.Label = StopLabel Then PG_DwgProps.SelectedGridItem = Item
        Next

        ' A walk started by code shows no messages itself. A user-started one shows only those
        ' added during this walk.
        If StartedManually Then
            If TORTERIOMessaging.MessagesLastID(TORTERIOTools.TORTERIOMessaging.MsgTypes.All) > LastMessageIDBeforeHere Then
                TORTERIOMessaging.MessagesShow(LastMessageIDBeforeHere, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, Nothing, False, False)
            End If
        End If
        ' Called after every walk, whether it was started by the user or by code.
        TORTERIOAcConn.AcSendCommandPrompt()

    End Sub


End Class
