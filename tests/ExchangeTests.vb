Imports System.Drawing
Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports TORTERIO.Symbolica
Imports TORTERIO.Symbolica.SymbolicaAcad

''' <summary>
''' The DWG exchange tab: folders of drawings with title blocks and xrefs, some nested,
''' are made through the CAD stand-in's API, the tab's buttons are pressed, the dialogs it opens
''' are answered, and the written files are read back.
''' </summary>
Public Class ExchangeTests
    Implements IDisposable

    ''' <summary>
    ''' Tests that build folders of drawings under a per-instance temp root, drive the exchange
    ''' tab's controls, answer the modal dialogs it raises and read the written drawings back. Root
    ''' gets a fresh GUID for each test instance, so no test sees another's files; the constructor
    ''' creates Src\xref and loads the environment, and Dispose removes the whole tree. WriteDrawing
    ''' and WriteProject produce the inputs, ShowExchangeTab selects the tab, Answering or
    ''' TestEnv.ClosingDialogs wraps a button click, and ReadDrawing flattens an output into a
    ''' dictionary keyed for assertions.
    ''' </summary>
    Private ReadOnly Root As String = IO.Path.Combine(IO.Path.GetTempPath, "symbolica-exchange-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Src As String = IO.Path.Combine(Root, "src")
    ''' <summary>
    ''' Dest is not created by the constructor, so each test decides whether the destination exists,
    ''' and that decides which question the prepare run asks.
    ''' </summary>
    Private ReadOnly Dest As String = IO.Path.Combine(Root, "dest")

    Public Sub New()
        ' CreateDirectory creates every missing parent, so this one call makes Root, Src and
        ' Src\xref.
        IO.Directory.CreateDirectory(IO.Path.Combine(Src, "xref"))
        TestEnv.Load()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Root always exists here because the constructor created Src beneath it, and the
        ' recursive flag takes the drawings and logs written by the test with it.
        IO.Directory.Delete(Root, True)
    End Sub

    ''' <summary>The exchange tab, shown as the palette's current tab the way the user selects it.</summary>
    Private Shared Function ShowExchangeTab() As UC_SymbolicaELVONIADwgToPartner
        ' The tab page that hosts the control is selected, and DoEvents lets the selection
        ' handling run before the test touches the tab's controls.
        TestEnv.PaletteTabs().SelectedTab = CType(Symbolica_UiMain.ExchangeUI.Parent, TabPage)
        Application.DoEvents()
        Return Symbolica_UiMain.ExchangeUI
    End Function

    ''' <summary>
    ''' Runs the action while a timer answers the modal dialogs it opens: a message box's text is
    ''' recorded and answered with Reply, any other dialog is handed to OnDialog.
    ''' </summary>
    Private Shared Function Answering(reply As DialogResult, onDialog As Action(Of Form), action As Action) As List(Of String)
        Dim texts As New List(Of String)
        Dim handled As New HashSet(Of Form)
        ' This is a Windows Forms timer, so its ticks run on the UI thread inside the message loop
        ' of whatever modal dialog the action has opened; that is how it reaches dialogs that
        ' block the click.
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick,
                Sub()
                    ' OpenForms is copied first because answering a dialog closes it, which
                    ' changes the collection during the loop.
                    For Each f In Application.OpenForms.Cast(Of Form).ToArray
                        ' Non-modal forms such as the palette are skipped, and handled.Add returns
                        ' False for a form already seen, so each dialog is answered once even if
                        ' it is still open on the next tick.
                        If Not f.Modal OrElse Not handled.Add(f) Then Continue For
                        If f.GetType.Name = "MessageBoxForm" Then
                            ' A message box is recognised by its runtime type name, and its text
                            ' is read from the private field msgbox_text by reflection.
                            texts.Add(CStr(f.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                            ' Setting DialogResult on a modal form closes it and makes its
                            ' ShowDialog return this reply.
                            f.DialogResult = reply
                        Else
                            ' OnDialog must close the dialog itself, as the tests do with CMD_OK;
                            ' otherwise the action never returns.
                            onDialog(f)
                        End If
                    Next
                End Sub
            timer.Start()
            ' The action runs synchronously, and the texts are gathered in the order the message
            ' boxes were shown.
            action()
        End Using
        Return texts
    End Function

    ''' <summary>
    ''' Writes a drawing holding one reference of each block ("NAME|TAG=value;TAG=value") with its
    ''' attributes, and the given xrefs attached under the path names given ("NAME=path" to name one).
    ''' </summary>
    Private Shared Sub WriteDrawing(path As String, blocks As String(), ParamArray xrefs() As String)
        ' Database(True, False) builds a new default drawing that is not opened as a document.
        Using db As New Database(True, False)
            Using tr = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForWrite)
                Dim ms As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                For Each block In blocks
                    ' Each block string is "NAME|TAG=value;TAG=value"; the part after "|" must be
                    ' present, because index 1 is read below.
                    Dim def As New BlockTableRecord With {.Name = block.Split("|"c)(0)}
                    Dim defId = bt.Add(def)
                    tr.AddNewlyCreatedDBObject(def, True)
                    Dim values As New Dictionary(Of String, String)
                    ' For example "X|A=1;B=2" gives attribute definitions A and B and the values
                    ' A→1 and B→2.
                    For Each tagValue In block.Split("|"c)(1).Split(";"c)
                        Dim attDef As New AttributeDefinition With {.Tag = tagValue.Split("="c)(0)}
                        def.AppendEntity(attDef)
                        tr.AddNewlyCreatedDBObject(attDef, True)
                        values(attDef.Tag) = tagValue.Split("="c)(1)
                    Next
                    Dim ref As New BlockReference(Point3d.Origin, defId)
                    ms.AppendEntity(ref)
                    tr.AddNewlyCreatedDBObject(ref, True)
                    ' The definition is walked only after all its attribute definitions are
                    ' appended, so every one gets an attribute reference placed through the
                    ' reference's transform and filled with its value by tag.
                    For Each id As ObjectId In def
                        Dim attDef = TryCast(tr.GetObject(id, OpenMode.ForRead), AttributeDefinition)
                        If attDef Is Nothing Then Continue For
                        Dim att As New AttributeReference
                        att.SetAttributeFromBlock(attDef, ref.BlockTransform)
                        att.TextString = values(attDef.Tag)
                        ref.AttributeCollection.AppendAttribute(att)
                        tr.AddNewlyCreatedDBObject(att, True)
                    Next
                Next
                tr.Commit()
            End Using
            For Each xref In xrefs
                ' "NAME=path" attaches the path after "=" under the name before it, so "LOST="
                ' attaches an empty path named LOST; a plain path is named after its file, so
                ' "xref\P1_200_01_Base.dwg" becomes block P1_200_01_Base with the relative path
                ' kept as given.
                If xref.Contains("=") Then db.AttachXref(xref.Split("="c)(1), xref.Split("="c)(0)) Else db.AttachXref(xref, IO.Path.GetFileNameWithoutExtension(xref))
            Next
            db.SaveAs(path, DwgVersion.Current)
        End Using
    End Sub

    ''' <summary>Reads a written drawing back: "BLOCK.TAG" = value for every attribute, "XREF:name" = path for every xref.</summary>
    Private Shared Function ReadDrawing(path As String) As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)
        ' Database(False, True) starts empty so ReadDwgFile can fill it, again without opening a
        ' document.
        Using db As New Database(False, True)
            db.ReadDwgFile(path, IO.FileShare.Read, True, "")
            Using tr = db.TransactionManager.StartTransaction()
                For Each defId As ObjectId In CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                    Dim def As BlockTableRecord = tr.GetObject(defId, OpenMode.ForRead)
                    ' Xref blocks are keyed by name with the path as stored, e.g.
                    ' "XREF:P1_200_01_Base" → "xref\P1_200_01_Base.dwg" in a source drawing.
                    If def.IsFromExternalReference Then result("XREF:" & def.Name) = def.PathName
                    ' Attributes are keyed "BLOCK.TAG"; if a block had several references, the
                    ' last one read would win.
                    For Each refId As ObjectId In def.GetBlockReferenceIds(True, False)
                        For Each attId As ObjectId In CType(tr.GetObject(refId, OpenMode.ForRead), BlockReference).AttributeCollection
                            Dim att As AttributeReference = tr.GetObject(attId, OpenMode.ForRead)
                            result(def.Name & "." & att.Tag) = att.TextString
                        Next
                    Next
                Next
            End Using
        End Using
        Return result
    End Function

    ''' <summary>
    ''' Used both as the block name in the written drawings and as the key prefix of ReadDrawing's
    ''' results.
    ''' </summary>
    Private Const TitleBlock As String = "SK-EDMS_ELVONIA-PK_STANDARD_OHNE-AENDERUNGEN_A3"
    ''' <summary>
    ''' Given in WriteDrawing's block format; the prepare run is expected to empty all four of its
    ''' attributes.
    ''' </summary>
    Private Const RevisionBlock As String = "SK-EDMS_AENDERUNG_BLOCK|AEND-TEXT=first issue;DAT=2026-01-01;GEZ=AB;GEPR=CD"

    ''' <summary>
    ''' Source folder: two drawings and a text file; the plan references xref\P1_200_01_Base.dwg,
    ''' which references P1_300_02.dwg beside it (nested).
    ''' </summary>
    Private Sub WriteProject()
        ' The xrefs are written before the drawings that attach them, the nested one first.
        WriteDrawing(IO.Path.Combine(Src, "xref", "P1_300_02.dwg"), {TitleBlock & "|MRP-NR=P1;ZNR=300;AE=02;GEPR=X;GEZ=Y;DAT=Z"})
        ' P1_300_02.dwg is attached by bare file name, so it points beside the base drawing in the
        ' xref folder.
        WriteDrawing(IO.Path.Combine(Src, "xref", "P1_200_01_Base.dwg"), {TitleBlock & "|MRP-NR=P1;ZNR=200;AE=01;GEPR=X;GEZ=Y;DAT=Z"}, "P1_300_02.dwg")
        WriteDrawing(IO.Path.Combine(Src, "P1_100_01_Plan.dwg"), {TitleBlock & "|MRP-NR=P1;ZNR=100;AE=01;GEPR=X;GEZ=Y;DAT=Z;BEZEICHNUNG=Plan", RevisionBlock}, "xref\P1_200_01_Base.dwg")
        WriteDrawing(IO.Path.Combine(Src, "P1_101_03.dwg"), {TitleBlock & "|MRP-NR=P1;ZNR=101;AE=03;GEPR=X;GEZ=Y;DAT=Z"})
        ' A file that is not a drawing, so the listing can be checked to leave it out.
        IO.File.WriteAllText(IO.Path.Combine(Src, "notes.txt"), "not a drawing")
    End Sub

    <Fact>
    Public Sub SourceFolderListsItsDrawingsCheckedAndDestinationIsStored()
        WriteProject()
        Dim tab = ShowExchangeTab()
        ' Setting the text fills the list: only the two drawings directly in Src appear, not those
        ' in Src\xref and not notes.txt.
        tab.TXT_Prepare_Directory.Text = Src
        ' Sorted before comparing, so the order the tab lists them in does not matter.
        Assert.Equal({"P1_100_01_Plan.dwg", "P1_101_03.dwg"}, tab.CHKLstBox_DwgsToPrepare.Items.Cast(Of String).OrderBy(Function(n) n).ToArray)
        Assert.Equal(2, tab.CHKLstBox_DwgsToPrepare.CheckedItems.Count)
        tab.CMD_UncheckAll.PerformClick()
        Assert.Equal(0, tab.CHKLstBox_DwgsToPrepare.CheckedItems.Count)
        tab.CMD_CheckAll.PerformClick()
        Assert.Equal(2, tab.CHKLstBox_DwgsToPrepare.CheckedItems.Count)
        tab.TXT_Prepare_DestDir.Text = Dest
        ' Both folders reach the settings as soon as the text boxes change, without any button.
        Assert.Equal(Src, TestEnv.Settings.Symbolica_AppFormELVONIADwgPrepareSource)
        Assert.Equal(Dest, TestEnv.Settings.Symbolica_AppFormELVONIADwgPrepareDest)
    End Sub

    <Fact>
    Public Sub PrepareCopiesRenamedDrawingsAndXrefsWithNewTitleBlocksAndRepointedXrefs()
        WriteProject()
        ' The stale file sits in a subfolder, yet it still makes the tab ask whether to delete the
        ' destination's DWG files; the final listing shows it gone after the Yes.
        IO.Directory.CreateDirectory(IO.Path.Combine(Dest, "XRef"))
        IO.File.WriteAllText(IO.Path.Combine(Dest, "XRef", "old.dwg"), "left from an earlier run")
        Dim tab = ShowExchangeTab()
        tab.TXT_Prepare_Directory.Text = Src
        tab.TXT_Prepare_DestDir.Text = Dest
        ' Q9 replaces the project part in the names and title blocks of the checked drawings,
        ' while the xref copies keep P1.
        tab.TXT_PrepareProjNr.Text = "Q9"
        Dim overviewRows As New List(Of String)
        Dim asked = Answering(DialogResult.Yes,
                              Sub(dialog)
                                  Dim grid = CType(dialog, F_ELVONIAXrefOverview).DGV_XRefs
                                  For Each row As DataGridViewRow In grid.Rows
                                      overviewRows.Add(String.Join("|", row.Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.Value))))
                                      ' Column 4 holds the drawing number; changing 200 to 250
                                      ' renames the base xref, and every row is recorded as its
                                      ' cell values joined by "|".
                                      If CStr(row.Cells(4).Value) = "200" Then row.Cells(4).Value = "250"
                                  Next
                                  CType(dialog, F_ELVONIAXrefOverview).CMD_OK.PerformClick()
                              End Sub,
                              Sub() tab.CMD_PrepareStart.PerformClick())

        Assert.Equal({"Destination-directory contains DWG-files, delete?"}, asked)
        ' Traced for P1_100_01_Plan: project P1→Q9, number 100 kept, AE 01→00 and suffix Plan
        ' kept, giving Q9_100_00_Plan.dwg; the base becomes P1_250_01_Base.dwg through the grid
        ' edit.
        Dim plan = IO.Path.Combine(Dest, "Q9_100_00_Plan.dwg")
        Dim base = IO.Path.Combine(Dest, "XRef", "P1_250_01_Base.dwg")
        Dim nested = IO.Path.Combine(Dest, "XRef", "P1_300_02.dwg")
        ' Xref copies land in Dest\XRef, the nested P1_300_02.dwg under its own name, and
        ' P1_101_03 becomes Q9_101_00.dwg.
        Assert.Equal({"P1_250_01_Base.dwg", "P1_300_02.dwg", "Q9_100_00_Plan.dwg", "Q9_101_00.dwg"},
                     IO.Directory.GetFiles(Dest, "*.dwg", IO.SearchOption.AllDirectories).Select(Function(f) IO.Path.GetFileName(f)).OrderBy(Function(n) n).ToArray)
        ' The overview names the drawing copy as it is written.
        Assert.Contains("P1_100_01_Plan|Q9_100_00_Plan.dwg|", overviewRows(0))

        Dim written = ReadDrawing(plan)
        Assert.Equal("Q9", written(TitleBlock & ".MRP-NR"))
        Assert.Equal("00", written(TitleBlock & ".AE"))
        Assert.Equal("100", written(TitleBlock & ".ZNR"))
        ' The GEPR, GEZ and DAT title-block attributes are emptied in the copy.
        Assert.Equal({"", "", ""}, {written(TitleBlock & ".GEPR"), written(TitleBlock & ".GEZ"), written(TitleBlock & ".DAT")})
        Assert.Equal({"", "", "", ""}, {"AEND-TEXT", "DAT", "GEZ", "GEPR"}.Select(Function(t) written("SK-EDMS_AENDERUNG_BLOCK." & t)).ToArray)
        ' The xref keeps its old block name but now points to the absolute path of the renamed
        ' copy.
        Assert.Equal(base, written("XREF:P1_200_01_Base"))

        written = ReadDrawing(base)
        Assert.Equal("250", written(TitleBlock & ".ZNR"))
        Assert.Equal("P1", written(TitleBlock & ".MRP-NR"))
        ' The nested reference inside the base copy is repointed to the copied file as well.
        Assert.Equal(nested, written("XREF:P1_300_02"))
        Assert.Equal("300", ReadDrawing(nested)(TitleBlock & ".ZNR"))
        ' The sources stay as they were.
        Assert.Equal("xref\P1_200_01_Base.dwg", ReadDrawing(IO.Path.Combine(Src, "P1_100_01_Plan.dwg"))("XREF:P1_200_01_Base"))
    End Sub

    ''' <summary>
    ''' Exports every message logged after the given id to messages.txt under Root and returns its
    ''' text, so a test only sees what its own clicks logged.
    ''' </summary>
    Private Function MessagesSince(id As Long) As String
        Dim file = IO.Path.Combine(Root, "messages.txt")
        TORTERIO.TORTERIOTools.TORTERIOMessaging.exportMessages(file, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, False, False, id)
        Return IO.File.ReadAllText(file)
    End Function

    <Fact>
    Public Sub PrepareStopsOnMissingInputsAndLeavesTheDestinationUnlessTheUserAgrees()
        WriteProject()
        IO.Directory.CreateDirectory(Dest)
        IO.File.WriteAllText(IO.Path.Combine(Dest, "old.dwg"), "left from an earlier run")
        Dim tab = ShowExchangeTab()
        tab.TXT_Prepare_Directory.Text = Src
        tab.TXT_Prepare_DestDir.Text = Dest
        ' With no project number, the start stops before any dialog and only logs why.
        tab.TXT_PrepareProjNr.Text = ""
        Dim since = TORTERIO.TORTERIOTools.TORTERIOMessaging.MessagesLastID()
        Dim start As Action = Sub() tab.CMD_PrepareStart.PerformClick()

        Assert.Empty(TestEnv.ClosingDialogs(start))
        Assert.Contains("no projectnumber defined", MessagesSince(since))

        tab.TXT_PrepareProjNr.Text = "Q9"
        ' Closing the delete question without agreeing leaves old.dwg as the only file in the
        ' destination.
        Assert.Equal({"Destination-directory contains DWG-files, delete?"}, TestEnv.ClosingDialogs(start))
        Assert.Equal({IO.Path.Combine(Dest, "old.dwg")}, IO.Directory.GetFiles(Dest, "*", IO.SearchOption.AllDirectories))

        ' A destination that does not exist leads to a create question instead, and refusing it
        ' leaves the folder uncreated.
        tab.TXT_Prepare_DestDir.Text = IO.Path.Combine(Root, "missing")
        Assert.Equal({"Destination-directory does not exist, create it?"}, TestEnv.ClosingDialogs(start))
        Assert.False(IO.Directory.Exists(IO.Path.Combine(Root, "missing")))
    End Sub

    <Fact>
    Public Sub XrefsRenamedToOneNameFromDifferentFoldersAreFlaggedAndCancelThePreparation()
        IO.Directory.CreateDirectory(IO.Path.Combine(Src, "other"))
        ' Two xrefs, numbered 200 and 201, lie in different folders and carry only a ZNR
        ' attribute.
        WriteDrawing(IO.Path.Combine(Src, "xref", "P1_200_01.dwg"), {TitleBlock & "|ZNR=200"})
        WriteDrawing(IO.Path.Combine(Src, "other", "P1_201_01.dwg"), {TitleBlock & "|ZNR=201"})
        WriteDrawing(IO.Path.Combine(Src, "P1_100_01.dwg"), {TitleBlock & "|MRP-NR=P1;AE=01"}, "xref\P1_200_01.dwg", "other\P1_201_01.dwg")
        ' With this setting False, an xref naming error cancels the preparation instead of letting
        ' it go on.
        TestEnv.Settings.Symbolica_DwgPrepare_ContinueOnXRefError = False
        Dim tab = ShowExchangeTab()
        tab.TXT_Prepare_Directory.Text = Src
        tab.TXT_Prepare_DestDir.Text = Dest
        tab.TXT_PrepareProjNr.Text = "Q9"
        Dim since = TORTERIO.TORTERIOTools.TORTERIOMessaging.MessagesLastID()
        Dim rowColors As New List(Of Color)
        Answering(DialogResult.Yes,
                  Sub(dialog)
                      Dim grid = CType(dialog, F_ELVONIAXrefOverview).DGV_XRefs
                      ' Renumbering 201 to 200 gives both rows the same target name from different
                      ' folders, so both rows are flagged red in column 0.
                      grid.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells(4).Value) = "201").Cells(4).Value = "200"
                      rowColors.AddRange(grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Style.BackColor))
                      CType(dialog, F_ELVONIAXrefOverview).CMD_OK.PerformClick()
                  End Sub,
                  Sub() tab.CMD_PrepareStart.PerformClick())

        Assert.Equal({Color.Red, Color.Red}, rowColors)
        Assert.Contains("Dataprepare cancelled due to incorrect filenames/numbers", MessagesSince(since))
        ' The create question was answered Yes, so Dest exists, but nothing was copied into it.
        Assert.Empty(IO.Directory.GetFiles(Dest, "*", IO.SearchOption.AllDirectories))
    End Sub

    <Fact>
    Public Sub AnXrefWithoutPathOrABracketInARevisionBlockNameDoNotSpoilTheCopy()
        WriteDrawing(IO.Path.Combine(Src, "xref", "P1_200_01.dwg"), {TitleBlock & "|ZNR=200"})
        ' "LOST=" attaches an xref with an empty path, and the revision block's name contains
        ' square brackets.
        WriteDrawing(IO.Path.Combine(Src, "P1_100_01.dwg"), {TitleBlock & "|MRP-NR=P1;AE=01", "REV[A]|DAT=2026-01-01"}, "LOST=", "xref\P1_200_01.dwg")
        ' The setting names REV[A] as a revision block, so its DAT attribute is expected to be
        ' emptied in the copy.
        TestEnv.Settings.OMVspec_RevisionBlockNames = "REV[A]"
        Dim tab = ShowExchangeTab()
        tab.TXT_Prepare_Directory.Text = Src
        tab.TXT_Prepare_DestDir.Text = Dest
        tab.TXT_PrepareProjNr.Text = "Q9"
        Answering(DialogResult.Yes, Sub(dialog) CType(dialog, F_ELVONIAXrefOverview).CMD_OK.PerformClick(), Sub() tab.CMD_PrepareStart.PerformClick())

        ' The plan has no suffix, so its copy is Q9_100_00.dwg, and the xref after the empty one
        ' is still repointed.
        Dim written = ReadDrawing(IO.Path.Combine(Dest, "Q9_100_00.dwg"))
        Assert.Equal(IO.Path.Combine(Dest, "XRef", "P1_200_01.dwg"), written("XREF:P1_200_01"))
        Assert.Equal("", written("REV[A].DAT"))
    End Sub

    <Fact>
    Public Sub CompareAndOpenOriginalAnswerNotAvailable()
        Dim tab = ShowExchangeTab()
        ' Both clicks run inside one wrap, so both messages are returned in click order.
        Dim said = TestEnv.ClosingDialogs(Sub()
                                              tab.CMD_DrawingCompareStart.PerformClick()
                                              tab.CMD_OpenOrigDrawing.PerformClick()
                                          End Sub)
        Assert.Equal({"Function 'ELVONIADwgToPartner/DrawingCompareStart' not available in BricsCAD, cancelled.",
                      "Function 'ELVONIADwgToPartner/OpenOrigDrawing' not available in BricsCAD, cancelled."}, said)
    End Sub
End Class
