Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Bricscad.ApplicationServices
Imports TORTERIO.Symbolica
Imports TORTERIO.Symbolica.SymbolicaAcad
Imports TORTERIO.TORTERIOTools
Imports Cmd = CadStandIn.CommandLine

''' <summary>The main tab's drawing tools: each button through the relay (SymbolicaCommand) on a drawing made for it.</summary>
Public Class MainTabTests
    Implements IDisposable

    ''' <summary>Leaves no message behind that would make a later test's SymbolicaLoad unload the palette.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        TORTERIOMessaging.clearMessages()
    End Sub

#Region "Helpers"
    Private Shared ReadOnly Property UI As UC_SymbolicaMainUI
        Get
            Return Symbolica_UiMain.MainUI
        End Get
    End Property

    ''' <summary>The palette behind the licence (TestEnv.Load) and a new drawing.</summary>
    Private Shared Function Start() As Document
        ' The palette is loaded afresh in each test, before that test's own new drawing.
        TestEnv.Load()
        Return SymbolicaHost.Host.NewDrawing()
    End Function

    ''' <summary>Clicks a button of the tab and runs what it queued, with the answers typed at the prompts.</summary>
    Private Shared Function Click(button As Windows.Forms.Button, ParamArray answers() As String) As String
        ' The answers are fed to the queued command's prompts in the order given.
        button.PerformClick()
        Return SymbolicaHost.Host.RunCommand("", answers)
    End Function

    ''' <summary>Clicks a button whose handler asks at once (no relay); gives what was written meanwhile.</summary>
    Private Shared Function ClickDirect(button As Windows.Forms.Button, ParamArray answers() As String) As String
        ' The transcript length is noted so that only the text written during this click is
        ' returned.
        Dim start = Cmd.Transcript.Length
        ' These handlers prompt synchronously inside PerformClick, so the answers must be queued
        ' before the click rather than passed to RunCommand.
        Cmd.AddInput(answers)
        Try
            button.PerformClick()
        Finally
            ' Unread answers are cleared in Finally so that they never reach a later prompt, even
            ' if the handler throws.
            Cmd.ClearInput()
        End Try
        Return Cmd.Transcript.ToString(start, Cmd.Transcript.Length - start)
    End Function

    ''' <summary>Appends the entities to the model space; gives their handles as typed at a pick.</summary>
    Private Shared Function Draw(doc As Document, ParamArray ents() As Entity) As String()
        ' The entities are committed in a single transaction; each gets its handle on append, so
        ' the handles can be read after the commit.
        Using tr = doc.Database.TransactionManager.StartTransaction()
            Dim bt = CType(tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim ms = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            For Each ent In ents
                ms.AppendEntity(ent)
                tr.AddNewlyCreatedDBObject(ent, True)
            Next
            tr.Commit()
        End Using
        ' Handles are given in hex form, as they are typed at a pick prompt and as Read parses
        ' them back.
        Return ents.Select(Function(e) e.Handle.ToString).ToArray
    End Function

    Private Shared Function Text(x As Double, y As Double, s As String, Optional layer As String = "0") As DBText
        Return New DBText With {.Position = New Point3d(x, y, 0), .TextString = s, .Height = 2.5, .Layer = layer}
    End Function

    Private Shared Function Line(x1 As Double, y1 As Double, x2 As Double, y2 As Double, Optional layer As String = "0") As Line
        Return New Line(New Point3d(x1, y1, 0), New Point3d(x2, y2, 0)) With {.Layer = layer}
    End Function

    ''' <summary>A reference at pos of block name (defined on first use with attribute definitions "TAG@x,y[=value]"); gives its handle.</summary>
    Private Shared Function Insert(doc As Document, name As String, pos As Point3d, ParamArray tags() As String) As String
        Return InsertOn(doc, "0", name, pos, Nothing, tags)
    End Function

    ''' <summary>As Insert, on a layer, with the entities ents in a new definition.</summary>
    Private Shared Function InsertOn(doc As Document, layer As String, name As String, pos As Point3d, ents As Entity(), ParamArray tags() As String) As String
        Using tr = doc.Database.TransactionManager.StartTransaction()
            Dim bt = CType(tr.GetObject(doc.Database.BlockTableId, OpenMode.ForWrite), BlockTable)
            ' The definition is built only on the first use of a name; later calls reuse it and
            ' ignore ents and tags, so a second Insert of "SYM" gets the attributes of the first
            ' call.
            If Not bt.Has(name) Then
                Dim def As New BlockTableRecord With {.Name = name}
                bt.Add(def)
                tr.AddNewlyCreatedDBObject(def, True)
                For Each ent In If(ents, {})
                    def.AppendEntity(ent)
                    tr.AddNewlyCreatedDBObject(ent, True)
                Next
                For Each t In tags
                    ' For "NAME@5,0" the tag is NAME, the position 5,0 and the default text empty;
                    ' for "SEP@0,0=/" the default text is "/", which is everything after the first
                    ' '='.
                    Dim p = t.Split("@"c)(1).Split("="c)(0).Split(","c)
                    Dim ad As New AttributeDefinition With {.Tag = t.Split("@"c)(0), .Position = New Point3d(CDbl(p(0)), CDbl(p(1)), 0), .Height = 2.5,
                                                            .TextString = If(t.Contains("="), t.Substring(t.IndexOf("="c) + 1), "")}
                    def.AppendEntity(ad)
                    tr.AddNewlyCreatedDBObject(ad, True)
                Next
            End If
            ' bt(name) resolves the definition whether it was just created or already existed.
            Dim br As New BlockReference(pos, bt(name)) With {.Layer = layer}
            Dim ms = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            ms.AppendEntity(br)
            tr.AddNewlyCreatedDBObject(br, True)
            ' The reference gets one attribute for each attribute definition in the block, with
            ' the position and default text copied through SetAttributeFromBlock.
            For Each id As ObjectId In CType(tr.GetObject(bt(name), OpenMode.ForRead), BlockTableRecord)
                Dim ad = TryCast(tr.GetObject(id, OpenMode.ForRead), AttributeDefinition)
                If ad Is Nothing Then Continue For
                Dim ar As New AttributeReference
                ar.SetAttributeFromBlock(ad, br.BlockTransform)
                br.AttributeCollection.AppendAttribute(ar)
                tr.AddNewlyCreatedDBObject(ar, True)
            Next
            tr.Commit()
            ' The handle is read inside the Using block, after the commit.
            Return br.Handle.ToString
        End Using
    End Function

    ''' <summary>
    ''' A name may carry "=n", an ACI colour index, as in "PIPES=1"; a name without it keeps the
    ''' default colour.
    ''' </summary>
    Private Shared Sub AddLayers(db As Database, ParamArray names() As String)
        Using tr = db.TransactionManager.StartTransaction()
            Dim lt = CType(tr.GetObject(db.LayerTableId, OpenMode.ForWrite), LayerTable)
            For Each n In names
                Dim rec As New LayerTableRecord With {.Name = n.Split("="c)(0)}
                If n.Contains("=") Then rec.Color = Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByAci, CShort(n.Split("="c)(1)))
                lt.Add(rec)
                tr.AddNewlyCreatedDBObject(rec, True)
            Next
            tr.Commit()
        End Using
    End Sub

    Private Shared Function Layer(db As Database, name As String) As LayerTableRecord
        Using tr = db.TransactionManager.StartTransaction()
            Return CType(tr.GetObject(CType(tr.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)(name), OpenMode.ForRead), LayerTableRecord)
        End Using
    End Function

    ''' <summary>The object with the handle, read in a transaction of its own.</summary>
    Private Shared Function Read(Of T As DBObject)(doc As Document, handle As String) As T
        Using tr = doc.Database.TransactionManager.StartTransaction()
            ' The handle string is parsed as hex into a 64-bit value, which matches what Draw and
            ' Insert return.
            Return CType(tr.GetObject(doc.Database.GetObjectId(False, New Handle(Convert.ToInt64(handle, 16)), 0), OpenMode.ForRead), T)
        End Using
    End Function

    ''' <summary>The attributes of a block reference by tag.</summary>
    Private Shared Function Atts(doc As Document, handle As String) As Dictionary(Of String, AttributeReference)
        Dim res As New Dictionary(Of String, AttributeReference)
        Using tr = doc.Database.TransactionManager.StartTransaction()
            ' Records are stored by tag, so a later attribute with the same tag would replace an
            ' earlier one.
            For Each id As ObjectId In Read(Of BlockReference)(doc, handle).AttributeCollection
                Dim ar = CType(tr.GetObject(id, OpenMode.ForRead), AttributeReference)
                res(ar.Tag) = ar
            Next
        End Using
        Return res
    End Function

    ''' <summary>The entities of type T in the model space.</summary>
    Private Shared Function All(Of T As Entity)(doc As Document) As List(Of T)
        Dim res As New List(Of T)
        Using tr = doc.Database.TransactionManager.StartTransaction()
            Dim bt = CType(tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead), BlockTable)
            For Each id As ObjectId In CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
                Dim e = TryCast(tr.GetObject(id, OpenMode.ForRead), T)
                ' Erased ids are skipped so that entities a command erased are not counted; the
                ' delete-empty-text tests rely on this.
                If e IsNot Nothing AndAlso Not id.IsErased Then res.Add(e)
            Next
        End Using
        Return res
    End Function

    ''' <summary>The messages recorded since the id.</summary>
    Private Shared Function MessagesSince(id As Long) As String
        ' Messages are read back through exportMessages, which writes those after the id to a
        ' temporary file that is deleted after reading.
        Dim file = IO.Path.GetTempFileName()
        TORTERIOMessaging.exportMessages(file, TORTERIOMessaging.MsgTypes.All, False, False, False, id)
        Dim res = IO.File.ReadAllText(file)
        IO.File.Delete(file)
        Return res
    End Function

    ''' <summary>Answers the next modal dialog of type T once it is shown.</summary>
    Private Shared Sub OnDialog(Of T As Windows.Forms.Form)(answer As Action(Of T))
        ' The same Idle pattern as the circuit dialog: the handler waits for a visible form of
        ' type T, removes itself, then answers once.
        Dim handler As EventHandler = Nothing
        handler = Sub(s, e)
                      Dim f = Windows.Forms.Application.OpenForms.OfType(Of T).FirstOrDefault
                      If f Is Nothing OrElse Not f.Visible Then Return
                      RemoveHandler Windows.Forms.Application.Idle, handler
                      answer(f)
                  End Sub
        AddHandler Windows.Forms.Application.Idle, handler
    End Sub

    Private Shared Sub AssertNear(expected As Point3d, actual As Point3d)
        ' Points are compared by distance within 1e-6 because transformed coordinates carry
        ' rounding.
        Assert.True(expected.DistanceTo(actual) < 0.000001, "expected " & expected.ToString & ", got " & actual.ToString)
    End Sub
#End Region

#Region "The relay"
    <Fact>
    Public Sub SymbolicaCommandTypedAlone_RunsTheLastButtonsCommandOrNothing()
        Dim doc = Start()
        ' The relay keeps the last button's command in a private static field; it is cleared by
        ' reflection so that a button from an earlier test cannot run here.
        GetType(DocCommands).GetField("pLastCommand", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).SetValue(Nothing, "")

        ' Before any button: nothing runs, and the tab stays usable.
        SymbolicaHost.Host.RunCommand("SymbolicaCommand")
        Assert.True(UI.Enabled)

        Click(UI.CMD_ElvoniaInternal_delEmptyText)
        Draw(doc, Text(0, 0, " "))
        ' Typed in lower case, the relay reruns the delete-empty-text command of the last click,
        ' which now finds the single blank text drawn after that click.
        Assert.Contains("1 " & Symbolica_UiMain.getResStr("Objects erased"), SymbolicaHost.Host.RunCommand("symbolicacommand"))
        Assert.Empty(All(Of DBText)(doc))
    End Sub
#End Region

#Region "Job 1: single characters to a text line"
    ''' <summary>
    ''' C, A and B lie between 99.8 and 100.3 in Y, within 0.5 of each other, and are joined in X
    ''' order as ABC; D at 103 is out of tolerance and XY has two characters, so both stay apart.
    ''' </summary>
    <Fact>
    Public Sub SingleCharToTextLine_JoinsTheCharactersWithinToleranceInXOrder()
        Dim doc = Start()
        Draw(doc, Text(30, 99.8, "C"), Text(10, 100, "A"), Text(20, 100.3, "B"), Text(40, 103, "D"), Text(50, 100, "XY"))
        ' The tolerance is written with a decimal comma.
        UI.TXT_SingleCharToTextLine_Tolerance.Text = "0,5"
        UI.CHK_SingleCharToTextLine_AlignFit.Checked = True

        Click(UI.CMD_SingleCharToTextLine_EXEC, "ALL")

        Assert.Equal({"ABC", "D", "XY"}, All(Of DBText)(doc).Select(Function(t) t.TextString).OrderBy(Function(s) s).ToArray)
        Dim line = All(Of DBText)(doc).Single(Function(t) t.TextString = "ABC")
        AssertNear(New Point3d(10, 100, 0), line.Position)
        ' Fit from the first character's start to one pitch past the last: 10 + 20 * 3 / 2.
        Assert.Equal(TextHorizontalMode.TextFit, line.HorizontalMode)
        AssertNear(New Point3d(40, 99.8, 0), line.AlignmentPoint)
        Assert.True(UI.Enabled)
    End Sub

    <Fact>
    Public Sub SingleCharToTextLine_OneCharacterWithinToleranceChangesNothing()
        Dim doc = Start()
        Draw(doc, Text(10, 100, "A"), Text(20, 110, "B"))
        UI.TXT_SingleCharToTextLine_Tolerance.Text = "0,5"

        Dim said = Click(UI.CMD_SingleCharToTextLine_EXEC, "ALL")

        Assert.Equal({"A", "B"}, All(Of DBText)(doc).Select(Function(t) t.TextString).OrderBy(Function(s) s).ToArray)
        Assert.Contains(Symbolica_UiMain.getResStr("Only one character within tolerance, concatenation impossible"), said)
    End Sub
#End Region

#Region "Job 2: rescale attributes"
    ''' <summary>
    ''' NAME is defined at 5,0 from the insertion point 100,100; with factor 2 its offset becomes
    ''' 10, giving 110,100, and its height of 2.5 doubles to 5.
    ''' </summary>
    <Fact>
    Public Sub RescaleAttributes_ScalesHeightsAndPositionsAboutTheInsertionPoint()
        Dim doc = Start()
        Dim br = Insert(doc, "BLK", New Point3d(100, 100, 0), "NAME@5,0", "ATPOINT@0,0")
        UI.TXT_RescaleAttributes_ScaleFactor.Text = "2"
        UI.CHK_RescaleAttributes_ScaleAttPos.Checked = True

        Click(UI.CMD_RescaleAttributes_EXEC, br)

        Dim a = Atts(doc, br)
        Assert.Equal(5.0, a("NAME").Height)
        AssertNear(New Point3d(110, 100, 0), a("NAME").Position)
        ' An attribute at the insertion point stays there and is rescaled too.
        Assert.Equal(5.0, a("ATPOINT").Height)
        AssertNear(New Point3d(100, 100, 0), a("ATPOINT").Position)
    End Sub
#End Region

#Region "Job 3: block and attribute visibility"
    ''' <summary>
    ''' Only references whose block name matches the pattern are switched; OTHER stays visible
    ''' throughout.
    ''' </summary>
    <Fact>
    Public Sub BlockVisibility_OffAndOnByTheTabsNamePattern()
        Dim doc = Start()
        Dim elv = Insert(doc, "ELVONIA_A1", New Point3d(10, 10, 0))
        Dim other = Insert(doc, "OTHER", New Point3d(20, 10, 0))
        UI.TXT_BlockNames_setVisible.Text = "ELVONIA_*"

        Click(UI.CMD_ELVONIABlocks_setVisibleOFF)
        Assert.False(Read(Of BlockReference)(doc, elv).Visible)
        Assert.True(Read(Of BlockReference)(doc, other).Visible)

        Click(UI.CMD_ELVONIABlocks_setVisibleON)
        Assert.True(Read(Of BlockReference)(doc, elv).Visible)
    End Sub

    <Fact>
    Public Sub AttributeVisibility_OffByPickAndOnForAll()
        Dim doc = Start()
        Dim br = Insert(doc, "B", New Point3d(10, 10, 0), "T1@1,0", "T2@2,0")
        Dim mark = TORTERIOMessaging.MessagesLastID()

        ' The attribute's own handle is typed at the pick, so only T1 is hidden.
        Click(UI.CMD_AttVisibleOFF, Atts(doc, br)("T1").Handle.ToString)
        Assert.False(Atts(doc, br)("T1").Visible)
        Assert.True(Atts(doc, br)("T2").Visible)

        Click(UI.CMD_AttVisibleON)
        Assert.True(Atts(doc, br)("T1").Visible)

        ' A cancelled first pick is told.
        Click(UI.CMD_AttVisibleOFF)
        Assert.Contains(Symbolica_UiMain.getResStr("no attribute selected"), MessagesSince(mark))
        Assert.True(UI.Enabled)
    End Sub
#End Region

#Region "Job 4: xref border layers"
    <Fact>
    Public Sub XRefBorders_FreezeAndThawTheLayersOfTheSetting()
        Dim doc = Start()
        ' XR|PIPES matches none of the three patterns set below, so it alone must stay thawed.
        AddLayers(doc.Database, "XR|X_SKO_FRAME", "XR|X_BRA_1", "XR|PIPES")
        TestEnv.Settings.OMVspec_XRefBorderLayersToFreeze = "*|X_SKO_*;*|X_LEG_*;*|X_BRA_*"

        Click(UI.CMD_XRefBordersVisibleOFF)
        Assert.True(Layer(doc.Database, "XR|X_SKO_FRAME").IsFrozen)
        Assert.True(Layer(doc.Database, "XR|X_BRA_1").IsFrozen)
        Assert.False(Layer(doc.Database, "XR|PIPES").IsFrozen)

        Click(UI.CMD_XRefBordersVisibleON)
        Assert.False(Layer(doc.Database, "XR|X_SKO_FRAME").IsFrozen)
        Assert.False(Layer(doc.Database, "XR|X_BRA_1").IsFrozen)
    End Sub
#End Region

#Region "Job 5: xref layer colours"
    <Fact>
    Public Sub XRefLayerColorDialog_ListsTheXrefLayersAndWritesTheChosenColours()
        Dim doc = Start()
        Dim xref = IO.Path.Combine(IO.Path.GetTempPath(), "maintab_xref.dwg")
        ' A database built apart from any document holds the layers with ACI colours; once
        ' attached as XR, they show up in the host drawing as XR|PIPES, XR|FRAME and XR|DARK.
        Using db As New Database(True, False)
            AddLayers(db, "PIPES=1", "FRAME=8", "DARK=0")
            db.SaveAs(xref, DwgVersion.Current)
        End Using
        doc.Database.AttachXref(xref, "XR")
        Dim listed As Object = Nothing

        ' The answer is registered before the click because the dialog is modal: it reads one
        ' listed colour, switches to layer-to-colour mode, sets XR|PIPES to 0,0,255 and confirms.
        OnDialog(Of F_XRefLayerColor)(Sub(f)
                                          ' The entry keyed "8", the index FRAME was given, is
                                          ' kept to check the colour the dialog showed for it.
                                          listed = CType(f.PG_LayerColors.SelectedObject, TORTERIOTypeDescriptor.TORTERIOTypeDesc)("8")
                                          f.RAD_ShowAsLayerToColor.Checked = True
                                          CType(f.PG_LayerColors2.SelectedObject, TORTERIOTypeDescriptor.TORTERIOTypeDesc)("XR|PIPES") = Drawing.Color.FromArgb(0, 0, 255)
                                          f.CMD_OK.PerformClick()
                                      End Sub)
        Click(UI.CMD_XRefLayerColorDialog)

        ' A grey keeps its own colour; only black is shown as the default colour, and written so after OK.
        Assert.Equal(Drawing.Color.FromArgb(128, 128, 128).ToArgb, CType(listed, Drawing.Color).ToArgb)
        Assert.Equal("0,0,255", Layer(doc.Database, "XR|PIPES").Color.ToString)
        Assert.Equal("128,128,128", Layer(doc.Database, "XR|FRAME").Color.ToString)
        ' XR|DARK is expected to take whatever default colour the setting holds.
        Dim silver = TestEnv.Settings.OMVspec_XRefLayerColorDefault
        Assert.Equal(silver.R & "," & silver.G & "," & silver.B, Layer(doc.Database, "XR|DARK").Color.ToString)
        IO.File.Delete(xref)
    End Sub
#End Region

#Region "Job 6: referenced block attributes, readable texts"
    <Fact>
    Public Sub UpdateReferencedBlockAtts_TakesTheValuesOfTheReferencedObjectsAndSkipsAnUnknownRef()
        Dim doc = Start()
        ' This text's handle becomes the REF value of LABEL, so the update is expected to copy
        ' "PUMP 1" into its BEZEICHNUNG.
        Dim txt = Draw(doc, Text(0, 50, "PUMP 1"))(0)
        ' LOST's REF holds a reference the test treats as unknown; the command must pass over it
        ' and still fill LABEL.
        Insert(doc, "LOST", New Point3d(30, 10, 0), "REF@0,0=FFFF", "BEZEICHNUNG@0,-3")
        Dim br = Insert(doc, "LABEL", New Point3d(10, 10, 0), "REF@0,0=" & txt, "BEZEICHNUNG@0,-3")

        Click(UI.CMD_UpdateReferencedBlockAtts)

        Assert.Equal("PUMP 1", Atts(doc, br)("BEZEICHNUNG").TextString)
    End Sub

    <Fact>
    Public Sub TextLesbar_TurnsUpsideDownTextsByTheExportConfig()
        Dim doc = Start()
        ' A rotation of π leaves the text upside down; afterwards its rotation modulo 2π must be 0
        ' to six places.
        Dim h = Draw(doc, New DBText With {.Position = New Point3d(10, 10, 0), .TextString = "AB", .Height = 2.5, .Rotation = Math.PI})

        Click(UI.CMD_TextLesbarStart)

        Assert.Equal(0.0, Read(Of DBText)(doc, h(0)).Rotation Mod (2 * Math.PI), 6)
    End Sub
#End Region

#Region "Job 7: ELVONIA internals"
    <Fact>
    Public Sub AttSetWidth_SetsTheTypedWidthOnThePickedAttributes()
        Dim doc = Start()
        Dim br = Insert(doc, "B", New Point3d(10, 10, 0), "T1@1,0", "T2@2,0")

        ' The first answer is the width, the second the attribute pick; the setting then holds 0.8
        ' as the last input.
        Click(UI.CMD_ElvoniaInternal_AttSetWidth, "0.8", Atts(doc, br)("T1").Handle.ToString)

        Assert.Equal(0.8, Atts(doc, br)("T1").WidthFactor)
        Assert.Equal(1.0, Atts(doc, br)("T2").WidthFactor)
        Assert.Equal(0.8, TestEnv.Settings.Symbolica_AttSetWidth_LastInput)
    End Sub

    <Fact>
    Public Sub AttAllMoveAndRotate_TransformAllAttributesOfThePickedBlock()
        Dim doc = Start()
        Dim br = Insert(doc, "B", New Point3d(10, 10, 0), "T1@1,0", "T2@2,0")
        ' BARE has no attribute definitions, so its reference gets no attributes.
        Dim bare = Insert(doc, "BARE", New Point3d(30, 30, 0))

        ' The vector runs from the pick point (the insertion point) to the point typed; a block
        ' without attributes is told and the next pick follows.
        Dim said = Click(UI.CMD_ElvoniaInternal_AttAllMove, bare, br, "15,20")
        Assert.Contains("Block has no Attributes", said)
        AssertNear(New Point3d(16, 20, 0), Atts(doc, br)("T1").Position)
        AssertNear(New Point3d(17, 20, 0), Atts(doc, br)("T2").Position)

        ' Rotated about the base point by the picked angle less the first attribute's rotation.
        Click(UI.CMD_ElvoniaInternal_AttAllRotate, br, "15,20", "15,30")
        ' The angle from 15,20 to 15,30 is π/2 and the first attribute's rotation is 0, so T1 at
        ' 16,20 turns to 15,21 and T2 at 17,20 turns to 15,22.
        AssertNear(New Point3d(15, 21, 0), Atts(doc, br)("T1").Position)
        AssertNear(New Point3d(15, 22, 0), Atts(doc, br)("T2").Position)
        Assert.Equal(Math.PI / 2, Atts(doc, br)("T2").Rotation, 9)
    End Sub

    <Fact>
    Public Sub Text2FirstAtt_CopiesTheTextAndMovesItToTheOldLayer()
        Dim doc = Start()
        Dim txt = Draw(doc, Text(0, 0, "P-101"))(0)
        Dim br = Insert(doc, "B", New Point3d(10, 10, 0), "T1@1,0", "T2@2,0")

        ' The text is picked first, then the block; its string goes to T1, the first attribute,
        ' and T2 stays empty.
        Click(UI.CMD_ElvoniaInternal_Text2FirstAtt, txt, br)

        Assert.Equal("P-101", Atts(doc, br)("T1").TextString)
        Assert.Equal("", Atts(doc, br)("T2").TextString)
        Assert.Equal("AN_OLD_SYMB", Read(Of DBText)(doc, txt).Layer)
    End Sub

    <Fact>
    Public Sub DelEmptyText_ErasesBlankTextsAndTellsTheCount()
        Dim doc = Start()
        ' The empty text and the two-space text both count as blank, so the expected count is 2
        ' and only "A" remains.
        Draw(doc, Text(0, 0, ""), Text(0, 5, "  "), Text(0, 10, "A"))

        Dim said = Click(UI.CMD_ElvoniaInternal_delEmptyText)

        Assert.Equal({"A"}, All(Of DBText)(doc).Select(Function(t) t.TextString).ToArray)
        Assert.Contains("2 " & Symbolica_UiMain.getResStr("Objects erased"), said)
    End Sub

    <Fact>
    Public Sub AttAllMoveRotate_Reduktion_PutsTheSlashAttributeOnTheTextsSlash()
        Dim doc = Start()
        Dim txt = Draw(doc, Text(50, 50, "100/80"))(0)
        ' Relative to the insertion point, END_1_NOM_DIA sits 3 left of SEP and END_2_NOM_DIA 1
        ' right of it; the text "100/80" sits at 50,50.
        Dim br = Insert(doc, "ELVONIA_6Q2C23", New Point3d(10, 10, 0), "END_1_NOM_DIA@-3,0=100", "SEP@0,0=/", "END_2_NOM_DIA@1,0=80")

        Click(UI.CMD_ElvoniaInternal_AttAllMoveRotate_Reduktion, br, txt)

        ' The slash is at index 3: 2.1 * 3 - 1 = 5.3 along the text.
        AssertNear(New Point3d(55.3, 50, 0), Atts(doc, br)("SEP").Position)
        ' END_1_NOM_DIA keeps its 3-unit offset to the left of SEP: 55.3 − 3 = 52.3.
        AssertNear(New Point3d(52.3, 50, 0), Atts(doc, br)("END_1_NOM_DIA").Position)
        Assert.Equal("AN_OLD_SYMB", Read(Of DBText)(doc, txt).Layer)
    End Sub

    <Fact>
    Public Sub AttributesSplitLayer_AddsTheReductionTextAndPutsAttributesOnTagLayers()
        Dim doc = Start()
        AddLayers(doc.Database, "PIPE")
        ' The reference sits on layer PIPE with END_1 at 50 and END_2 at 80; the expected
        ' reduction text puts END_2 first, and each attribute's layer is the block's layer, an
        ' underscore and its tag.
        Dim br = InsertOn(doc, "PIPE", "ELVONIA_6Q2C24", New Point3d(10, 10, 0), Nothing, "END_1_NOM_DIA@-3,0=50", "END_2_NOM_DIA@3,0=80")

        Click(UI.CMD_ElvoniaInternal_Att2Spia)

        Dim a = Atts(doc, br)
        Assert.Equal("80/50", a("REDUCTION_TXTFULL").TextString)
        Assert.Equal("PIPE_END_1_NOM_DIA", a("END_1_NOM_DIA").Layer)
        Assert.Equal("PIPE_REDUCTION_TXTFULL", a("REDUCTION_TXTFULL").Layer)
    End Sub

    <Fact>
    Public Sub Rotate90_TurnsAboutTheBasePointOrTheMiddle()
        Dim doc = Start()
        Dim h = Draw(doc, Text(10, 10, "AB"), Text(30, 10, "CD"), Text(0, 0, "AT ORIGIN"))

        ' "+" turns the text by +π/2 about its base point, so its position stays at 10,10.
        Click(UI.CMD_ElvoniaInternal_Rotate90_BasePoint, h(0), "+")
        AssertNear(New Point3d(10, 10, 0), Read(Of DBText)(doc, h(0)).Position)
        Assert.Equal(Math.PI / 2, Read(Of DBText)(doc, h(0)).Rotation, 9)

        ' The extents are read before the click; the expected position is the old position rotated
        ' by −π/2 about their centre.
        Dim ext = Read(Of DBText)(doc, h(1)).GeometricExtents
        Dim mid = New Point3d((ext.MinPoint.X + ext.MaxPoint.X) / 2, (ext.MinPoint.Y + ext.MaxPoint.Y) / 2, 0)
        Click(UI.CMD_ElvoniaInternal_Rotate90_GeomCenter, h(1), "-")
        AssertNear(New Point3d(30, 10, 0).TransformBy(Matrix3d.Rotation(-Math.PI / 2, Vector3d.ZAxis, mid)), Read(Of DBText)(doc, h(1)).Position)

        ' An object at the origin has no usable base point.
        Dim mark = TORTERIOMessaging.MessagesLastID()
        ' The rotation must stay 0, and the refusal must be written as a message.
        Click(UI.CMD_ElvoniaInternal_Rotate90_BasePoint, h(2), "+")
        Assert.Equal(0.0, Read(Of DBText)(doc, h(2)).Rotation)
        Assert.Contains(Symbolica_UiMain.getResStr("Error evaluating basepoint for rotation"), MessagesSince(mark))
    End Sub

    <Fact>
    Public Sub LtgBlkSet_InsertsTheLabelWhereTheTextsLineCrossesTheCurve()
        Dim doc = Start()
        ' The two texts sit at 100,110 and 100,90, on either side of the line at y=100; the label
        ' must land on y=100 with X between 100 and 104.
        Dim h = Draw(doc, Text(100, 110, "AB-12"), Text(100, 90, "CD"), Line(50, 100, 150, 100))

        Click(UI.CMD_ElvoniaInternal_LtgBlkSet, h(0), h(1))

        Dim label = All(Of BlockReference)(doc).Single
        Assert.Equal("AN_NEW_ltglabel", label.Layer)
        Assert.Equal(100.0, label.Position.Y, 6)
        Assert.InRange(label.Position.X, 100.0, 104.0)
    End Sub

    <Fact>
    Public Sub LtgLayerSet_PutsLabelAndLineOnTheFluidCodeLayer()
        Dim doc = Start()
        Dim ln = Draw(doc, Line(100, 100, 150, 100))(0)
        ' The reference sits at the line's start point and its attribute holds the pipe class;
        ' both objects are expected on H_70D_GRA_BES_.
        Dim br = Insert(doc, "ELVONIA_WF1F01", New Point3d(100, 100, 0), "ROHRKLASSE_ELVONIA06@0,0=AB7-21-100")

        Click(UI.CMD_ElvoniaInternal_LtgLayerSet)

        Assert.Equal("H_70D_GRA_BES_", Read(Of BlockReference)(doc, br).Layer)
        Assert.Equal("H_70D_GRA_BES_", Read(Of Line)(doc, ln).Layer)
    End Sub

    <Fact>
    Public Sub NeighboursLayerSetAndLtgBlockSet2_SpreadTheLiveLayerToConnectedObjects()
        Dim doc = Start()
        AddLayers(doc.Database, "H_70D_GRA_BES_")
        ' h(1) starts at 10,0, where h(0) on the live layer ends, so it should take that layer;
        ' h(2) on the live layer starts at 50,50, the insertion point of the block, whose short
        ' vertical line runs from 50,49 to 50,51.
        Dim h = Draw(doc, Line(0, 0, 10, 0, "H_70D_GRA_BES_"), Line(10, 0, 20, 5), Line(50, 50, 60, 50, "H_70D_GRA_BES_"))
        Dim br = InsertOn(doc, "0", "ELVONIA_6Q2C01", New Point3d(50, 50, 0), {Line(0, -1, 0, 1)})

        Click(UI.CMD_ElvoniaInternal_NeighboursLayerSet)
        Assert.Equal("H_70D_GRA_BES_", Read(Of Line)(doc, h(1)).Layer)

        Click(UI.CMD_ElvoniaInternal_LtgBlockSet2)
        Assert.Equal("H_70D_GRA_BES_", Read(Of BlockReference)(doc, br).Layer)
    End Sub

    <Fact>
    Public Sub ExtendLineToSymbol_ExtendsALineEndingShortOfASymbol()
        Dim doc = Start()
        ' The line ends 1.5 short of x=100, the left edge of SYMBOL's square outline inserted at
        ' 100,0; it must reach 100,0 and keep its start.
        Dim ln = Draw(doc, Line(50, 0, 98.5, 0))(0)
        InsertOn(doc, "0", "SYMBOL", New Point3d(100, 0, 0), {Line(0, -2, 0, 2), Line(0, 2, 4, 2), Line(4, 2, 4, -2), Line(4, -2, 0, -2)})

        Dim said = Click(UI.CMD_ElvoniaInternal_ExtendLineToSymbol)

        AssertNear(New Point3d(100, 0, 0), Read(Of Line)(doc, ln).EndPoint)
        AssertNear(New Point3d(50, 0, 0), Read(Of Line)(doc, ln).StartPoint)
        Assert.Contains("modifications: 1", said)
    End Sub
#End Region

#Region "Job 8: plant code"
    <Fact>
    Public Sub TransferANLCODE_FillsEmptyPlantAttributesAndOverwritesOnlyWhenTicked()
        Dim doc = Start()
        ' The title block carries ANLCODE 4711, the value the dialog must show and the fill must
        ' write.
        Insert(doc, "SK-EDMS_ELVONIA-PK_STANDARD_OHNE-AENDERUNGEN_A3", New Point3d(0, 0, 0), "ANLCODE@0,0=4711")
        Dim s1 = Insert(doc, "SYM", New Point3d(10, 10, 0), "PLANTCODE@0,0", "PLANTMEMBER@0,-3=OLD")
        ' s2 reuses the definition of SYM, so it also gets PLANTCODE (empty) and PLANTMEMBER
        ' ("OLD") although no tags are passed here.
        Dim s2 = Insert(doc, "SYM", New Point3d(20, 10, 0))
        Using tr = doc.Database.TransactionManager.StartTransaction()
            ' s2's plant code is set to X so that an existing code is present, which must survive
            ' while s1's empty one is filled.
            Atts(doc, s2)("PLANTCODE").UpgradeOpen()
            Atts(doc, s2)("PLANTCODE").TextString = "X"
            tr.Commit()
        End Using
        Dim shown As String = Nothing

        ' Registered before the click because the dialog is modal: it records the shown plant
        ' code, ticks overwrite for the member and confirms, which is why s1's "OLD" is replaced.
        OnDialog(Of F_PlantCodeOverwrite)(Sub(f)
                                              shown = f.AttVal_PlantCode
                                              f.CHK_PlantMember_Overwrite.Checked = True
                                              f.CMD_OK.PerformClick()
                                          End Sub)
        ' The handler prompts at once, so ClickDirect queues "ALL" for the selection before
        ' clicking.
        ClickDirect(UI.CMD_TransferANLCODEtoSymbols, "ALL")

        Assert.Equal("4711", shown)
        Assert.Equal("4711", Atts(doc, s1)("PLANTCODE").TextString)
        Assert.Equal("4711", Atts(doc, s1)("PLANTMEMBER").TextString)
        Assert.Equal("X", Atts(doc, s2)("PLANTCODE").TextString)
    End Sub

    <Fact>
    Public Sub TransferANLCODE_WithoutTitleBlockTellsAndAsksNothing()
        Dim doc = Start()
        Dim s1 = Insert(doc, "SYM", New Point3d(10, 10, 0), "PLANTCODE@0,0")
        Dim mark = TORTERIOMessaging.MessagesLastID()

        ' No title block is inserted, so the command must write a message and leave PLANTCODE
        ' empty.
        ClickDirect(UI.CMD_TransferANLCODEtoSymbols, "ALL")

        Assert.Contains(Symbolica_UiMain.getResStr("TitleBlock not found"), MessagesSince(mark))
        Assert.Equal("", Atts(doc, s1)("PLANTCODE").TextString)
    End Sub

    <Fact>
    Public Sub TransferCODETYPE_WritesTheChosenStandard()
        Dim doc = Start()
        Dim s1 = Insert(doc, "SYM", New Point3d(10, 10, 0), "TAG_STANDARD_ELVONIA@0,0=0")

        ' "1" chooses the standard and "ALL" selects every symbol.
        ClickDirect(UI.CMD_TransferCODETYPEtoSymbols, "1", "ALL")

        Assert.Equal("1", Atts(doc, s1)("TAG_STANDARD_ELVONIA").TextString)
    End Sub
#End Region

#Region "Job 9: outside programs"
    <Fact>
    Public Sub OutsidePrograms_AbsentHereAreToldAndNothingCrashes()
        Dim doc = Start()
        Dim mark = TORTERIOMessaging.MessagesLastID()

        ' The LISP function is not loaded in the host, which tells so.
        Assert.Contains("AttExt_EQUIP", Click(UI.CMD_ElvoniaInternal_AttExtEquipmentStart))

        ' The layer-structure dialog's button is enabled by its apps folder; its DLL is not installed.
        Dim apps = TestEnv.Settings.TORTERIOAcadAppsPath
        ' A temporary apps folder with the dialog's subfolder makes setOwnCombos enable the
        ' button; the real path is restored before the click so the module is then not found.
        Dim tmpApps = IO.Path.Combine(IO.Path.GetTempPath(), "maintab_apps") & "/"
        IO.Directory.CreateDirectory(tmpApps & "TORTERIO_LayerStrukturDialog")
        TestEnv.Settings.TORTERIOAcadAppsPath = tmpApps
        UI.setOwnCombos(Nothing)
        TestEnv.Settings.TORTERIOAcadAppsPath = apps
        Click(UI.CMD_LayerStrukturDialog)
        Assert.Contains("module not installed", MessagesSince(mark))
        IO.Directory.Delete(tmpApps, True)

        ' WinGuard needs its module folder beside the program; without it nothing happens.
        Assert.Equal("", Click(UI.CMD_ElvoniaInternal_WinGuardPrep))
    End Sub

    <Fact>
    Public Sub BlockDefUpdate_RedefinesTheBlocksFromTheSymbolFiles()
        Dim doc = Start()
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "maintab_symbols")
        IO.Directory.CreateDirectory(dir)
        ' The symbol file SYM.dwg holds one line to 7,7, while the drawing's own SYM definition
        ' holds a line to 1,0; the environment variable points the command at this folder.
        TestEnv.SaveDrawing(IO.Path.Combine(dir, "SYM.dwg"),
                            Sub(tr, ms)
                                Dim ln = Line(0, 0, 7, 7)
                                ms.AppendEntity(ln)
                                tr.AddNewlyCreatedDBObject(ln, True)
                            End Sub)
        InsertOn(doc, "0", "SYM", New Point3d(0, 0, 0), {Line(0, 0, 1, 0)})
        Environment.SetEnvironmentVariable("SYMBOLICA_SYMBOLDIR", dir)

        ClickDirect(UI.CMD_ElvoniaInternal_BlockDefUpdate)

        Using tr = doc.Database.TransactionManager.StartTransaction()
            Dim def = CType(tr.GetObject(CType(tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead), BlockTable)("SYM"), OpenMode.ForRead), BlockTableRecord)
            ' Erased entries are left out so that only the definition's current lines count;
            ' exactly one line, ending at 7,7, is expected.
            Dim lines = def.Cast(Of ObjectId).Where(Function(id) Not id.IsErased).Select(Function(id) CType(tr.GetObject(id, OpenMode.ForRead), Line)).ToList
            AssertNear(New Point3d(7, 7, 0), lines.Single.EndPoint)
        End Using
        ' The variable is cleared so that later tests see no symbol folder.
        Environment.SetEnvironmentVariable("SYMBOLICA_SYMBOLDIR", Nothing)
        IO.Directory.Delete(dir, True)
    End Sub
#End Region

End Class
