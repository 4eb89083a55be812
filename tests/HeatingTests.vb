Imports System.IO
Imports System.Windows.Forms
Imports Cfg = TORTERIO.Symbolica.My.MySettings
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports TORTERIO.Symbolica
Imports TORTERIO.Symbolica.SymbolicaAcad
Imports TORTERIO.TORTERIOAcadConn

''' <summary>
''' Heating circuits: the main tab's heating panel (SymbolicaHeatingCircuit_*) on a
''' drawing whose title block names the pipe, with the shipped circuit list and symbol drawings.
''' </summary>
Public Class HeatingTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own temporary folder, named with a fresh GUID, so that Iso.dwg
    ''' and the TIF and PDF files expected beside it never meet another run's files.
    ''' </summary>
    Private ReadOnly pDir As String = Path.Combine(Path.GetTempPath(), "HeatingTests_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(pDir)
        TestEnv.Load()
        ' Every test starts with the German heating blocks; the start-block test switches to
        ' English through the option button and checks that this setting followed.
        Cfg.Default.OMVspec_HeatingBlockLanguage = "DE"
    End Sub

    ''' <summary>The errors a test provokes would make a later SymbolicaLoad unload the palette.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        TORTERIO.TORTERIOTools.TORTERIOMessaging.clearMessages()
    End Sub

    Private Shared ReadOnly Property UI As UC_SymbolicaMainUI
        Get
            Return Symbolica_UiMain.MainUI
        End Get
    End Property

    ''' <summary>Saves and opens a drawing with a line and the title block (BEZEICHNUNG and F as given).</summary>
    Private Function OpenTitledDrawing(bezeichnung As String) As Bricscad.ApplicationServices.Document
        ' The drawing is built through TestEnv.SaveDrawing with a callback that fills model space
        ' in a transaction, then opened from disk, so the document has a real path from which the
        ' plot tests expect file names such as Iso_HCNR_0101.TIF.
        Dim file = TestEnv.SaveDrawing(Path.Combine(pDir, "Iso.dwg"),
            Sub(tr, ms)
                ' The text layer is created here so that the layout test can check it is frozen in
                ' the viewport of each circuit layout.
                Dim lt = CType(tr.GetObject(ms.Database.LayerTableId, OpenMode.ForWrite), LayerTable)
                Dim txtLayer As New LayerTableRecord With {.Name = "X_SKO_TXT_____"}
                lt.Add(txtLayer)
                tr.AddNewlyCreatedDBObject(txtLayer, True)
                Dim l As New Line(New Point3d(0, 0, 0), New Point3d(400, 200, 0))
                ms.AppendEntity(l)
                tr.AddNewlyCreatedDBObject(l, True)
                Dim bt = CType(tr.GetObject(ms.Database.BlockTableId, OpenMode.ForWrite), BlockTable)
                ' The layout test later finds the title block in each layout by its SK-EDMS prefix
                ' and expects its two attributes there.
                Dim def As New BlockTableRecord With {.Name = "SK-EDMS_ELVONIA-PK_STANDARD_OHNE-AENDERUNGEN"}
                bt.Add(def)
                tr.AddNewlyCreatedDBObject(def, True)
                Dim br As New BlockReference(New Point3d(300, 0, 0), def.ObjectId)
                ms.AppendEntity(br)
                tr.AddNewlyCreatedDBObject(br, True)
                ' Each entry is TAG=value: the part before the '=' becomes the definition's tag
                ' and the part after it the reference's text; with "ISO 12-4711-01" the layout
                ' test expects the pipe number 4711.
                For Each tagValue In {"BEZEICHNUNG=" & bezeichnung, "F=3"}
                    Dim ad As New AttributeDefinition With {.Tag = tagValue.Split("="c)(0), .Height = 2.5}
                    def.AppendEntity(ad)
                    tr.AddNewlyCreatedDBObject(ad, True)
                    Dim ar As New AttributeReference
                    ' The attribute is placed through the reference's transform before its text is
                    ' set, because the definitions carry no default text.
                    ar.SetAttributeFromBlock(ad, br.BlockTransform)
                    ar.TextString = tagValue.Split("="c)(1)
                    br.AttributeCollection.AppendAttribute(ar)
                    tr.AddNewlyCreatedDBObject(ar, True)
                Next
            End Sub)
        Return SymbolicaHost.Host.OpenDrawing(file)
    End Function

    ''' <summary>Answers the circuit dialog once it is shown: notes the listed circuits, chooses the rows Choose picks, and presses OK.</summary>
    Private Shared Function AnswerCircuitDialog(choose As Func(Of DataRowView, Boolean)) As List(Of String)
        Dim listed As New List(Of String)
        ' Declared before it is assigned so that the lambda can refer to itself and remove itself
        ' from Idle.
        Dim handler As EventHandler = Nothing
        ' The circuit dialog is modal, so it can only be answered from the message loop; Idle
        ' fires again and again, and the handler waits until the form exists and is visible.
        handler = Sub(s, e)
                      Dim f = Application.OpenForms.OfType(Of F_HeizKreise).FirstOrDefault
                      If f Is Nothing OrElse Not f.Visible Then Return
                      ' The handler is removed before it answers, so the dialog is answered only
                      ' once even though Idle keeps firing.
                      RemoveHandler Application.Idle, handler
                      ' Cleared first so that only the rows the predicate picks end up selected.
                      f.DGV_HeizKreise.ClearSelection()
                      For Each row As DataGridViewRow In f.DGV_HeizKreise.Rows
                          Dim v = CType(row.DataBoundItem, DataRowView)
                          listed.Add(CStr(v("Heizkreis-Nr.:")))
                          row.Selected = choose(v)
                      Next
                      f.CMD_OK.PerformClick()
                  End Sub
        AddHandler Application.Idle, handler
        ' The list is still empty when returned and is filled only when the dialog appears, so
        ' callers register before the click and read the list after it.
        Return listed
    End Function

    Private Shared Function Click(button As Button) As String
        button.PerformClick()
        ' The button only queues a command for the relay; running the host's command loop with no
        ' answers carries it out and returns what it wrote.
        Return SymbolicaHost.Host.RunCommand("")
    End Function

    ''' <summary>
    ''' The dialog lists the pipe's three circuits and 0102 is left unchosen, so layouts and plot
    ''' files must exist only for 0101 and 0103.
    ''' </summary>
    <Fact>
    Public Sub CreateLayouts_OneFilledLayoutPerChosenCircuitOfThePipe()
        Dim doc = OpenTitledDrawing("ISO 12-4711-01")
        Dim listed = AnswerCircuitDialog(Function(r) CStr(r("Heizkreis-Nr.:")) <> "0102")
        ' The id of the last message before the click; MessagesSince then yields only this run's
        ' messages, and the test expects none.
        Dim lastId = TORTERIO.TORTERIOTools.TORTERIOMessaging.MessagesLastID()
        Click(UI.CMD_HCLayoutCreate)

        Assert.Equal({"0101", "0102", "0103"}, listed.ToArray)
        Using tr = doc.Database.TransactionManager.StartTransaction()
            Dim layouts = CType(tr.GetObject(doc.Database.LayoutDictionaryId, OpenMode.ForRead), DBDictionary)
            Assert.False(layouts.Contains("HCNR_0102"))
            For Each nr In {"0101", "0103"}
                Dim lay = CType(tr.GetObject(layouts.GetAt("HCNR_" & nr), OpenMode.ForRead), Layout)
                Dim space = CType(tr.GetObject(lay.BlockTableRecordId, OpenMode.ForRead), BlockTableRecord)
                Dim refs = space.Cast(Of ObjectId).Select(Function(id) tr.GetObject(id, OpenMode.ForRead)).OfType(Of BlockReference).ToList
                Dim desc = refs.Single(Function(b) b.Name = "HC_SK_DescriptionBlock_D")
                Dim atts = desc.AttributeCollection.Cast(Of ObjectId).Select(Function(id) CType(tr.GetObject(id, OpenMode.ForRead), AttributeReference)).ToDictionary(Function(a) a.Tag, Function(a) a.TextString)
                Assert.Equal(nr, atts("HEIZKREISNUMMER"))
                Assert.Equal("4711", atts("ROHRLEITUNGSNR.:"))
                Assert.Equal("1", atts("STK5"))
                Dim title = refs.Single(Function(b) b.Name.StartsWith("SK-EDMS"))
                Assert.Equal(2, title.AttributeCollection.Count)
                ' The text layer is frozen in the viewport that shows the model.
                Dim views = space.Cast(Of ObjectId).Select(Function(id) tr.GetObject(id, OpenMode.ForRead)).OfType(Of Viewport).ToList
                Dim txtLayerId = CType(tr.GetObject(doc.Database.LayerTableId, OpenMode.ForRead), LayerTable)("X_SKO_TXT_____")
                ' The last viewport of the layout is taken as the one onto the model; the viewport
                ' count goes into the failure text.
                Assert.True(views.Last.IsLayerFrozenInViewport(txtLayerId), views.Count & " viewports")
            Next
        End Using
        Assert.Empty(PlotTests.MessagesSince(lastId))
        ' Each layout was plotted to a file of its own.
        Assert.True(File.Exists(Path.Combine(pDir, "Iso_HCNR_0101.TIF")) AndAlso File.Exists(Path.Combine(pDir, "Iso_HCNR_0103.TIF")))
    End Sub

    ''' <summary>The entities of the layout's space, of type T.</summary>
    Private Shared Function InLayout(Of T As Entity)(tr As Transaction, db As Database, layoutName As String) As List(Of T)
        ' The layout is looked up by name in the layout dictionary, so "Model" works here as well
        ' as a paper layout.
        Dim lay = CType(tr.GetObject(CType(tr.GetObject(db.LayoutDictionaryId, OpenMode.ForRead), DBDictionary).GetAt(layoutName), OpenMode.ForRead), Layout)
        Return CType(tr.GetObject(lay.BlockTableRecordId, OpenMode.ForRead), BlockTableRecord).Cast(Of ObjectId).Select(Function(id) tr.GetObject(id, OpenMode.ForRead)).OfType(Of T).ToList
    End Function

    ''' <summary>
    ''' The description block of circuit 0101 is placed first because the start block is expected to
    ''' carry the circuit number of the layout it is inserted in.
    ''' </summary>
    <Fact>
    Public Sub InsertStartBlock_EnglishOnTheTextLayerWithTheLayoutsCircuit_ThenMoved()
        Dim doc = SymbolicaHost.Host.NewDrawing()
        ' A circuit's description block in Layout1, as layout creation leaves it.
        LayoutManager.Current.CurrentLayout = "Layout1"
        Using tr = doc.Database.TransactionManager.StartTransaction()
            Dim space = CType(tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            ' The configured German block path holds a <TORTERIOAcadAppsPath> placeholder, which
            ' is replaced by the apps path before insertion.
            Dim descId = TORTERIOAcTools.BlockRefInsert(tr, doc, space, Cfg.Default.OMVspec_HeatingBlockGerman.Replace("<TORTERIOAcadAppsPath>", Cfg.Default.TORTERIOAcadAppsPath), New Point3d(500, 250, 0), ObjectId.Null, New Scale3d(1), 0, True)
            TORTERIOAcTools.BlockRefSetAttValue(tr, CType(tr.GetObject(descId, OpenMode.ForRead), BlockReference).AttributeCollection, "HEIZKREISNUMMER", "0101")
            tr.Commit()
        End Using
        UI.OPT_HCLanguage_EN.PerformClick()

        UI.CMD_HCBlockInsert_HCStart.PerformClick()
        ' "100,50" answers the insertion prompt; the test expects the block there and its circuit
        ' attribute 1,1 off at 101,51.
        SymbolicaHost.Host.RunCommand("", "100,50")

        Assert.Equal("EN", Cfg.Default.OMVspec_HeatingBlockLanguage)
        Using tr = doc.Database.TransactionManager.StartTransaction()
            Dim start = InLayout(Of BlockReference)(tr, doc.Database, "Layout1").Single(Function(b) b.Name = "HC_SectionStart_E")
            Assert.Equal(New Point3d(100, 50, 0), start.Position)
            Assert.Equal("H_ALG_TXT_BES_", start.Layer)
            Assert.Equal(10, start.ColorIndex)
            Dim hc = CType(tr.GetObject(start.AttributeCollection(0), OpenMode.ForRead), AttributeReference)
            Assert.Equal("0101", hc.TextString)
            Assert.Equal(New Point3d(101, 51, 0), hc.Position)
        End Using

        ' Model space is no layout: nothing is inserted.
        LayoutManager.Current.CurrentLayout = "Model"
        Dim lastId = TORTERIO.TORTERIOTools.TORTERIOMessaging.MessagesLastID()
        UI.CMD_HCBlockInsert_HCEnd.PerformClick()
        SymbolicaHost.Host.RunCommand("")
        Assert.Contains(PlotTests.MessagesSince(lastId), Function(m) m.Contains("Current Space is no Layout"))
    End Sub

    <Fact>
    Public Sub DrawPLine_OnTheHeatingLayerInTheHeatingColourAndLinetype()
        Dim doc = SymbolicaHost.Host.NewDrawing()

        UI.CMD_HCBlockInsert_HCPLine.PerformClick()
        ' Three points, then an empty answer that ends the prompt, giving a polyline of three
        ' vertices.
        SymbolicaHost.Host.RunCommand("", "0,0", "100,0", "100,50", "")

        Using tr = doc.Database.TransactionManager.StartTransaction()
            Dim pl = InLayout(Of Polyline)(tr, doc.Database, "Model").Single
            Assert.Equal(3, pl.NumberOfVertices)
            Assert.Equal("H_ALG_GRA_BES_", pl.Layer)
            Assert.Equal(10, pl.ColorIndex)
            Assert.Equal("ACAD_ISO02W100", pl.Linetype)
            ' Besides the entity's own linetype, the drawing's current linetype scale is expected
            ' to be 0.25.
            Assert.Equal(0.25, doc.Database.Celtscale)
        End Using
    End Sub

    <Fact>
    Public Sub PublishToPdf_OneFileWithEveryCircuitLayout_FiledialogRestored()
        ' The callback draws nothing; the two circuit layouts are then added beside the default
        ' Layout1, which must not be printed.
        Dim doc = SymbolicaHost.Host.OpenDrawing(TestEnv.SaveDrawing(Path.Combine(pDir, "Iso.dwg"), Sub(tr, ms) Return))
        LayoutManager.Current.CreateLayout("HCNR_0101")
        LayoutManager.Current.CreateLayout("HCNR_0102")
        ' FILEDIA is set to 0 before the click; the print must leave it at 0, as the last
        ' assertion checks.
        Bricscad.ApplicationServices.Application.SetSystemVariable("FILEDIA", 0)

        UI.CMD_HCPrint.PerformClick()
        SymbolicaHost.Host.RunCommand("")

        ' The single PDF is named from the drawing and both circuit numbers; it is read as text so
        ' the layout names can be searched in it.
        Dim pdf = File.ReadAllText(Path.Combine(pDir, "Iso_0101_0102.PDF"))
        Assert.Contains("HCNR_0101", pdf)
        Assert.Contains("HCNR_0102", pdf)
        Assert.DoesNotContain("Layout1", pdf)
        Assert.Equal(0, CInt(Bricscad.ApplicationServices.Application.GetSystemVariable("FILEDIA")))
    End Sub

End Class
