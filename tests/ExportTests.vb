Imports System.IO
Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports TORTERIO.Symbolica
Imports TORTERIO.Symbolica.SymbolicaAcad
Imports TORTERIO.TORTERIOTools
Imports SymbolicaHost

''' <summary>The ELVONIA export tab and the DMS export commands, on drawings made for them.</summary>
Public Class ExportTests
    ''' <summary>
    ''' Tests for the export tab and the DMS export commands, run against drawings built in a shared
    ''' temp folder. Tab loads the environment and chooses the SQLite tag database before each test,
    ''' MakeDrawing builds a fixed A3 sheet through Insert and Append and usually opens it, and
    ''' FillGrid steps the tab's property grid with the sheet's corners queued as command-line
    ''' input. DmsCsv, Row and the log files read the results back. The folder is never deleted;
    ''' instead MakeDrawing removes earlier files sharing the new drawing's stem.
    ''' </summary>
    Private Shared ReadOnly Dir As String = Path.Combine(Path.GetTempPath, "SymbolicaExportTests")
    ''' <summary>
    ''' This title block name has no "_A3" suffix, unlike the one used by the exchange tests.
    ''' </summary>
    Private Const TitleBlock As String = "SK-EDMS_ELVONIA-PK_STANDARD_OHNE-AENDERUNGEN"

    ''' <summary>The export tab of the palette behind the licence (TestEnv.Load), shown unless show is False, with the tag database of the apps folder.</summary>
    Private Shared Function Tab(Optional show As Boolean = True) As UC_SymbolicaELVONIAExport
        TestEnv.Load()
        ' Set on every call, so each test starts from the SQLite tag database however an earlier
        ' test left the setting.
        TestEnv.Settings.OMVspec_TagDbConnectType = "R2_SQLITE"
        Dim t = Symbolica_UiMain.ExportUI
        ' With show False the palette's selection is left alone, which lets the command tests run
        ' with the tab not shown.
        If show Then PaletteTabs().SelectedTab = CType(t.Parent, TabPage)
        Return t
    End Function

    ''' <summary>
    ''' An A3 sheet at 1:1: border, title block (attributes as given), revision block (unless revision is False), the ELVONIA symbol
    ''' tag (PT 4711) with the SAP GUID given, a text TT4712 on the COO text layer and a block with a text
    ''' and no attributes. Saved under name in the test folder; opened when open is True.
    ''' </summary>
    Private Shared Function MakeDrawing(name As String, Optional titleAtts As String = "AE=01;F=3;M=1:1", Optional sapGuid As String = "", Optional open As Boolean = True, Optional revision As Boolean = True, Optional tag As String = "PT4711") As String
        Directory.CreateDirectory(Dir)
        Dim file = Path.Combine(Dir, name)
        ' Every file starting with the stem is removed, e.g. for "EXP_A3.dwg" also EXP_A3.csv,
        ' EXP_A3.tif and EXP_A3_ExportAll.log, so assertions see only this run's outputs.
        For Each old In Directory.GetFiles(Dir, Path.GetFileNameWithoutExtension(name) & "*")
            IO.File.Delete(old)
        Next
        Using db As New Database(True, False)
            Using tr = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForWrite)
                Dim ms As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim lt As LayerTable = tr.GetObject(db.LayerTableId, OpenMode.ForWrite)
                Dim layer As New LayerTableRecord With {.Name = "X_EDM_TXT_____"}
                lt.Add(layer)
                tr.AddNewlyCreatedDBObject(layer, True)
                ' The 420 by 297 rectangle is what FillGrid's picked limits and the "DIN A3" row
                ' expect.
                Dim corners = {New Point3d(0, 0, 0), New Point3d(420, 0, 0), New Point3d(420, 297, 0), New Point3d(0, 297, 0)}
                For i = 0 To 3
                    ' (i + 1) Mod 4 closes the border: for i = 3 the line runs from (0,297) back
                    ' to (0,0).
                    Append(tr, ms, New Line(corners(i), corners((i + 1) Mod 4)))
                Next
                ' Nothing leaves the title block out entirely, as the no-title-block test needs.
                If titleAtts IsNot Nothing Then
                    ' The fixed attributes come first and titleAtts is appended, so the default
                    ' adds AE=01, F=3 and M=1:1; TAGNR= gives an attribute with an empty value.
                    Insert(tr, bt, ms, TitleBlock, New Point3d(240, 0, 0), "BEZEICHNUNG=RUI Fließbild Anlage 1;ZNR=H4711-001;MRP-NR=0ABD002.07;ANLCODE=AT01;AG=M1;AUSFUEHRUNGSQUALITAET=Standard;TAGNR=;" & titleAtts)
                End If
                ' G_AE=02 is the value the revision test expects when the title block's AE is
                ' empty.
                If revision Then Insert(tr, bt, ms, "SK-EDMS_AENDERUNG_BLOCK", New Point3d(240, 60, 0), "G_AE=02")
                ' The tag is split after two characters, so "PT4711" gives "PT" and "4711" and
                ' "LT4720" gives "LT" and "4720".
                Insert(tr, bt, ms, "ELV_MESS", New Point3d(100, 150, 0), "MESSGROESSE_ELVONIA01=" & Left(tag, 2) & ";NUMMER_ELVONIA02=" & Mid(tag, 3) & ";TAG_NUMMER_NORM=;SAPGUID_ELVONIA=" & sapGuid)
                ' No pairs, so this block is defined with the text "Pumpe" and no attributes.
                Insert(tr, bt, ms, "ELV_LABEL", New Point3d(50, 50, 0), "")
                Dim txt As New DBText With {.TextString = "TT4712", .Position = New Point3d(200, 200, 0), .Height = 2.5, .Layer = "X_EDM_TXT_____"}
                Append(tr, ms, txt)
                tr.Commit()
            End Using
            db.SaveAs(file, DwgVersion.Current)
        End Using
        If open Then Host.OpenDrawing(file)
        Return file
    End Function

    Private Shared Sub Append(tr As Transaction, btr As BlockTableRecord, ent As Entity)
        btr.AppendEntity(ent)
        tr.AddNewlyCreatedDBObject(ent, True)
    End Sub

    ''' <summary>Inserts the block (defined on first use: a text, or attribute definitions for "TAG=value;..." pairs).</summary>
    Private Shared Sub Insert(tr As Transaction, bt As BlockTable, ms As BlockTableRecord, name As String, pos As Point3d, atts As String)
        ' Empty entries are dropped, so "" yields no pairs, while "TAGNR=" yields a pair whose
        ' value is empty; every non-empty entry must contain "=" because p(1) is read.
        Dim pairs = atts.Split(";"c).Where(Function(p) p <> "").Select(Function(p) p.Split("="c)).ToList
        ' The definition is made only on the first insert of a name, so its attribute definitions
        ' come from that first call.
        If Not bt.Has(name) Then
            Dim def As New BlockTableRecord With {.Name = name}
            bt.Add(def)
            tr.AddNewlyCreatedDBObject(def, True)
            If pairs.Count = 0 Then Append(tr, def, New DBText With {.TextString = "Pumpe", .Height = 2.5})
            For Each p In pairs
                Append(tr, def, New AttributeDefinition With {.Tag = p(0), .Position = New Point3d(0, 0, 0), .Height = 2.5})
            Next
        End If
        Dim ref As New BlockReference(pos, bt(name))
        Append(tr, ms, ref)
        For Each p In pairs
            Dim att As New AttributeReference
            ' Only an attribute definition whose tag matches the pair sets the new reference's tag
            ' and position.
            For Each id As ObjectId In CType(tr.GetObject(bt(name), OpenMode.ForRead), BlockTableRecord)
                Dim d = TryCast(tr.GetObject(id, OpenMode.ForRead), AttributeDefinition)
                If d IsNot Nothing AndAlso d.Tag = p(0) Then att.SetAttributeFromBlock(d, ref.BlockTransform)
            Next
            att.TextString = p(1)
            ref.AttributeCollection.AppendAttribute(att)
            tr.AddNewlyCreatedDBObject(att, True)
        Next
    End Sub

    ''' <summary>The data line of the DMS CSV written for the drawing, split into its fields.</summary>
    Private Shared Function DmsCsv(file As String) As String()
        Return IO.File.ReadAllLines(Left(file, file.Length - 4) & "Symbolica.csv")(1).Split(";"c)
    End Function

    ''' <summary>Chooses the config version on the tab and walks the rows with Next up to the drawing limits, picked as the A3 sheet.</summary>
    Private Shared Sub FillGrid(t As UC_SymbolicaELVONIAExport)
        t.ensureConfigVersions()
        t.COMB_ExportConfigVersion.SelectedItem = "V1"
        t.resetPropGrid(True)
        ' The two points answer the tab's pick of the drawing limits, shown later as
        ' "0!0!420!297".
        CadStandIn.CommandLine.AddInput({"0,0", "420,297"})
        For i = 1 To 5
            t.CMD_DwgPropsNext.PerformClick()
        Next
        ' Input not taken by the steps is cleared so a later command cannot consume it.
        CadStandIn.CommandLine.ClearInput()
    End Sub

    ''' <summary>
    ''' Looks among the siblings of the selected grid item for the label and returns Nothing when no
    ''' row has it.
    ''' </summary>
    Private Shared Function Row(t As UC_SymbolicaELVONIAExport, label As String) As String
        For Each item As GridItem In t.PG_DwgProps.SelectedGridItem.Parent.GridItems
            If item.Label = label Then Return CStr(item.Value)
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub TabListsVersionsFillsGridWithRowFilesAndNextReadsTheDrawing()
        Dim t = Tab()
        MakeDrawing("TAB_A3.dwg")
        t.ensureConfigVersions()
        Assert.Contains("V1", t.COMB_ExportConfigVersion.Items.Cast(Of String))
        t.COMB_ExportConfigVersion.SelectedItem = "V1"
        t.resetPropGrid(True)
        ' After the reset, V1 lists 13 rows before any of them is read from the drawing.
        Assert.Equal(13, t.PG_DwgProps.SelectedGridItem.Parent.GridItems.Count)
        FillGrid(t)
        Assert.Equal("TAB_A3.dwg", Row(t, "001_Zeichnungsdatei"))
        Assert.Equal("RUI Fließbild Anlage 1", Row(t, "002_Bezeichnung"))
        Assert.Equal("DIN A3", Row(t, "X01_Papierformat"))
        Assert.Equal("1:1", Row(t, "X02_Massstab"))
        Assert.Equal("0!0!420!297", Row(t, "X04_Zeichnungsgrenzen"))
    End Sub

    <Fact>
    Public Sub ExportButtonWritesCsvTiffTxpVerAndLogs()
        Dim t = Tab()
        Dim file = MakeDrawing("EXP_A3.dwg")
        FillGrid(t)
        t.CMD_ExportStart.PerformClick()
        Dim stem = Left(file, file.Length - 4)
        For Each ext In {".csv", ".tif", ".txp", ".ver", "_ExportAll.log", "_ExportErr.log"}
            Assert.True(IO.File.Exists(stem & ext), stem & ext)
        Next
        ' The CSV starts with the drawing's file name followed by the title block's values.
        Assert.StartsWith("EXP_A3.dwg;RUI Fließbild Anlage 1;H4711-001;01;AT01;", IO.File.ReadAllText(stem & ".csv"))
        Assert.Contains("PT4711", IO.File.ReadAllText(stem & ".txp"))
    End Sub

    <Fact>
    Public Sub ExportPdfButtonWritesPdfAndDmsCsvAndUndoesThePreparations()
        Dim t = Tab()
        Dim file = MakeDrawing("PDF_A3.dwg")
        ' The active document is the one MakeDrawing just opened.
        Dim db = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        ' The label block holds a line as well, and its scale is even only to four places: it is exploded all the same.
        Using tr = db.TransactionManager.StartTransaction()
            Dim label As BlockTableRecord = tr.GetObject(CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)("ELV_LABEL"), OpenMode.ForWrite)
            Append(tr, label, New Line(New Point3d(0, 0, 0), New Point3d(10, 0, 0)))
            CType(tr.GetObject(label.GetBlockReferenceIds(True, False)(0), OpenMode.ForWrite), BlockReference).ScaleFactors = New Scale3d(1, 1, 1.00001)
            tr.Commit()
        End Using
        FillGrid(t)
        t.CMD_ExportStart_PDF.PerformClick()
        Host.RunCommand("")
        ' Ten matches the sheet's parts with the label exploded: four border lines, the text,
        ' three block references, and the label's text and line.
        Assert.Contains("entities=10", IO.File.ReadAllText(Left(file, file.Length - 4) & ".pdf"))
        Dim csv = DmsCsv(file)
        Assert.Equal({"PDF_A3.PDF", "RUI Fließbild Anlage 1"}, csv.Take(2))
        ' The drawing carried an empty SAP GUID, so this value in the tags field comes from the
        ' tag database.
        Assert.Contains("5F0C2A1E-0001", csv(9))
        Using tr = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            ' After the export the label block still has its single reference and the text style's
            ' typeface is empty again, so the preparations were undone.
            Assert.Equal(1, CType(tr.GetObject(bt("ELV_LABEL"), OpenMode.ForRead), BlockTableRecord).GetBlockReferenceIds(True, False).Count)
            Assert.Equal("", CType(tr.GetObject(db.Textstyle, OpenMode.ForRead), TextStyleTableRecord).Font.TypeFace)
        End Using
    End Sub

    <Fact>
    Public Sub ExportDmsCommandsWritePdfAndCsvOrCsvOnlyWithTheTabNotShown()
        Tab(show:=False)
        Dim file = MakeDrawing("DMS_A3.dwg")
        Host.RunCommand("ExportDmsCSVOnly")
        ' Field 6 is the revision, here the title block's AE of 01; the CSV-only command writes no
        ' PDF.
        Assert.Equal("01", DmsCsv(file)(6))
        Assert.False(IO.File.Exists(Left(file, file.Length - 4) & ".pdf"))
        Host.RunCommand("ExportDms")
        Assert.True(IO.File.Exists(Left(file, file.Length - 4) & ".pdf"))
    End Sub

    <Fact>
    Public Sub ExportDmsBricsCombinesTheDrawingsInLayoutsOfTheTemplateAndPublishesThePdf()
        Tab()
        Dim a = MakeDrawing("P1-RUI_AT01_4711_A.dwg", open:=False)
        Dim b = MakeDrawing("P1-RUI_AT01_4712_A.dwg", "AE=01;F=3;M=1:2", open:=False)
        MakeDrawing("HOST.dwg")
        Dim own = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        ' The two drawings are not opened; a path that does not exist lies between them and the
        ' list ends with an empty argument.
        Host.RunCommand("ExportDmsBRICS", a, Path.Combine(Dir, "missing.dwg"), b, "")
        ' The drawing that was active before the command is still open and its units are
        ' unchanged.
        Assert.True(Bricscad.ApplicationServices.Application.DocumentManager.Cast(Of Object).Contains(own))
        Assert.Equal(UnitsValue.Undefined, own.Database.Insunits)
        ' The combined drawing is named after the first drawing, here 4711_A, and gets its PDF and
        ' DSD files beside it.
        Dim combined = Path.Combine(Dir, "4711_A.dwg")
        Assert.True(IO.File.Exists(Path.ChangeExtension(combined, ".pdf")))
        Assert.True(IO.File.Exists(Path.ChangeExtension(combined, ".dsd")))
        Assert.Equal("RUI Fließbild Anlage 1", DmsCsv(b)(1))
        Using db As New Database(False, True)
            db.ReadDwgFile(combined, FileOpenMode.OpenForReadAndAllShare, True, "")
            Using tr = db.TransactionManager.StartTransaction()
                ' Model space stays empty: each drawing gets its own layout named after its file.
                Assert.Empty(TORTERIO.TORTERIOAcadConn.TORTERIOAcTools.getModelSpace(tr, db, OpenMode.ForRead).Cast(Of ObjectId))
                Dim layouts As DBDictionary = tr.GetObject(db.LayoutDictionaryId, OpenMode.ForRead)
                Assert.True(layouts.Contains("P1-RUI_AT01_4711_A"))
                Dim lay As Layout = tr.GetObject(layouts.GetAt("P1-RUI_AT01_4712_A"), OpenMode.ForRead)
                Assert.Equal("ISO_A3_(420.00_x_297.00_MM)", lay.CanonicalMediaName)
                Dim xref As BlockReference = (From id As ObjectId In CType(tr.GetObject(lay.BlockTableRecordId, OpenMode.ForRead), BlockTableRecord)
                                              Select tr.GetObject(id, OpenMode.ForRead)).OfType(Of BlockReference).Single
                ' The second drawing's M=1:2 shows up as an xref scaled by 0.5 in its A3 layout.
                Assert.Equal(0.5, xref.ScaleFactors.X)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub SetDbConnectionStoresR2TypesAndRefusesR1Types()
        Tab()
        Dim pdsType = TestEnv.Settings.Symbolica_PdsImport_Type
        ' The arguments fill the dialog's controls by name and then press OK.
        Host.RunCommand("ExportDms_SetDbConnection", "COMB_ConnectionType=R2_ORACLE", "TXT_ConnectionString=Data Source=tags", "TXT_QueryStr=SELECT 1", "OK")
        Assert.Equal("R2_ORACLE", TestEnv.Settings.OMVspec_TagDbConnectType)
        Assert.Equal("Data Source=tags", TestEnv.Settings.OMVspec_TagDbConnect_R2ConnStr_Oracle)
        Assert.Equal("SELECT 1", TestEnv.Settings.OMVspec_TagDbConnect_R2QueryStr_Oracle)
        Dim lastId = TORTERIOMessaging.MessagesLastID()
        ' An R1 type is refused with a logged message, and the import type setting stays as it
        ' was.
        Host.RunCommand("ExportDms_SetDbConnection", "COMB_ConnectionType=R1_MDB", "OK")
        Dim log = Path.Combine(Directory.CreateDirectory(Dir).FullName, "setdb.log")
        TORTERIOMessaging.exportMessages(log, TORTERIOMessaging.MsgTypes.All, False, False, True, lastId)
        Assert.Contains("R1_MDB not supported currently", IO.File.ReadAllText(log))
        Assert.Equal(pdsType, TestEnv.Settings.Symbolica_PdsImport_Type)
    End Sub

    <Fact>
    Public Sub DrawingWithoutTitleBlockWritesNoCsvAndLogsWhy()
        Tab()
        ' Without a title block no DMS CSV is written and the reason goes to the export log.
        Dim file = MakeDrawing("NOTB_A3.dwg", titleAtts:=Nothing)
        Host.RunCommand("ExportDmsCSVOnly")
        Assert.False(IO.File.Exists(Left(file, file.Length - 4) & "Symbolica.csv"))
        Assert.Contains("Incorrect count of titleblocks", IO.File.ReadAllText(Left(file, file.Length - 4) & "_ExportAll.log"))
    End Sub

    <Fact>
    Public Sub PdfIsRefusedWhenThePaperFormatDoesNotFitTheSheet()
        Tab()
        ' F=2 does not fit the A3 sheet, so no PDF is written and the log says why.
        Dim file = MakeDrawing("FMT_A3.dwg", "AE=01;F=2;M=1:1")
        Host.RunCommand("ExportDms")
        Assert.False(IO.File.Exists(Left(file, file.Length - 4) & ".pdf"))
        Assert.Contains("Invalid PageFormat", IO.File.ReadAllText(Left(file, file.Length - 4) & "_ExportAll.log"))
    End Sub

    <Fact>
    Public Sub SymbolWhoseSapGuidDiffersFromTheTagDatabaseIsLeftOutOfTheTags()
        Tab()
        Dim file = MakeDrawing("GUID_A3.dwg", sapGuid:="WRONG-GUID")
        Host.RunCommand("ExportDmsCSVOnly")
        Dim tags = DmsCsv(file)(9)
        ' The symbol's GUID does not match the tag database, so only the plain text tag is kept.
        Assert.DoesNotContain("PT4711", tags)
        Assert.Contains("TT4712", tags)

        ' A GUID that is one of a record's several tells that record from another of the same name.
        file = MakeDrawing("GUIDS_A3.dwg", sapGuid:="5F0C2A1E-0021", tag:="LT4720")
        Host.RunCommand("ExportDmsCSVOnly")
        Assert.Contains("LT4720", DmsCsv(file)(9))
    End Sub
    <Fact>
    Public Sub RevisionNumberIsTheRevisionBlocksOrZeroWhenTheTitleBlockHasNone()
        Tab()
        ' An empty AE takes the revision block's 02; without a revision block the revision becomes
        ' 00.
        Dim file = MakeDrawing("REV_A3.dwg", "AE=;F=3;M=1:1")
        Host.RunCommand("ExportDmsCSVOnly")
        Assert.Equal("02", DmsCsv(file)(6))
        file = MakeDrawing("NOREV_A3.dwg", "AE=;F=3;M=1:1", revision:=False)
        Host.RunCommand("ExportDmsCSVOnly")
        Assert.Equal("00", DmsCsv(file)(6))
    End Sub
End Class
