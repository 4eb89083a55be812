Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports TORTERIO.Symbolica
Imports TORTERIO.Symbolica.SymbolicaAcad
Imports Host = SymbolicaHost.Host

''' <summary>
''' The document events in the host program: blocks are inserted and attributes changed
''' through the CAD stand-in's API as the CAD program's own commands would, then the command ends in
''' the host. An ELVONIA block takes its description (BEZEICHNUNG) from the text whose handle its
''' REF attribute holds.
''' </summary>
Public Class DocEventsTests

    ''' <summary>
    ''' xUnit makes a new instance of the class for each test, so TestEnv.Load runs before every
    ''' test.
    ''' </summary>
    Public Sub New()
        TestEnv.Load()
    End Sub

    ''' <summary>
    ''' Appends a DBText of height 1 to model space and commits it. The id it returns is what
    ''' InsertSymbol takes as the target of REF.
    ''' </summary>
    Private Shared Function AddText(doc As Document, text As String, x As Double, y As Double) As ObjectId
        Using tr = doc.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead)
            Dim ms As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim t As New DBText With {.TextString = text, .Position = New Point3d(x, y, 0), .Height = 1}
            ms.AppendEntity(t)
            tr.AddNewlyCreatedDBObject(t, True)
            tr.Commit()
            Return t.ObjectId
        End Using
    End Function

    ''' <summary>Inserts the ELVONIA block (a 10 x 10 frame round its insertion point) with REF pointing at the given object.</summary>
    Private Shared Function InsertSymbol(doc As Document, ref As ObjectId, x As Double, y As Double) As ObjectId
        Using tr = doc.TransactionManager.StartTransaction()
            ' The block table is opened for write because the first call in a drawing adds the
            ' block definition.
            Dim bt As BlockTable = tr.GetObject(doc.Database.BlockTableId, OpenMode.ForWrite)
            ' The definition is built once per drawing and reused by later calls. Its line runs
            ' from (-5,-5) to (5,5), so a text at (1,1) lies inside that span and one at (50,0)
            ' outside it, as the grip tests need.
            If Not bt.Has("ELVONIA_V01") Then
                Dim newDef As New BlockTableRecord With {.Name = "ELVONIA_V01"}
                bt.Add(newDef)
                tr.AddNewlyCreatedDBObject(newDef, True)
                For Each ent As Entity In {New Line(New Point3d(-5, -5, 0), New Point3d(5, 5, 0)),
                                           New AttributeDefinition With {.Tag = "REF"},
                                           New AttributeDefinition With {.Tag = "BEZEICHNUNG"}}
                    newDef.AppendEntity(ent)
                    tr.AddNewlyCreatedDBObject(ent, True)
                Next
            End If
            Dim def As BlockTableRecord = tr.GetObject(bt("ELVONIA_V01"), OpenMode.ForRead)
            Dim br As New BlockReference(New Point3d(x, y, 0), def.ObjectId)
            Dim ms As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            ms.AppendEntity(br)
            tr.AddNewlyCreatedDBObject(br, True)
            ' The BlockReference constructor adds no attributes. Each AttributeDefinition is
            ' copied through the reference's BlockTransform, so the reference gets one REF and one
            ' BEZEICHNUNG attribute. BEZEICHNUNG starts empty, which the second-drawing check
            ' relies on.
            For Each id As ObjectId In def
                Dim attDef = TryCast(tr.GetObject(id, OpenMode.ForRead), AttributeDefinition)
                If attDef Is Nothing Then Continue For
                Dim att As New AttributeReference
                att.SetAttributeFromBlock(attDef, br.BlockTransform)
                ' Handle.ToString gives the hex handle, the form that is parsed back as hex to
                ' find the referenced object.
                If attDef.Tag = "REF" Then att.TextString = ref.Handle.ToString
                br.AttributeCollection.AppendAttribute(att)
                tr.AddNewlyCreatedDBObject(att, True)
            Next
            tr.Commit()
            Return br.ObjectId
        End Using
    End Function

    ''' <summary>Reads (value Nothing) or writes an attribute of the block reference.</summary>
    Private Shared Function Att(doc As Document, block As ObjectId, tag As String, Optional value As String = Nothing) As String
        ' Opens each attribute for write only when a value is given. It commits only once the tag
        ' is found, so a missing tag returns Nothing and leaves nothing changed. Tags are compared
        ' case-sensitively.
        Using tr = doc.TransactionManager.StartTransaction()
            For Each id As ObjectId In CType(tr.GetObject(block, OpenMode.ForRead), BlockReference).AttributeCollection
                Dim a As AttributeReference = tr.GetObject(id, If(value Is Nothing, OpenMode.ForRead, OpenMode.ForWrite))
                If a.Tag <> tag Then Continue For
                If value IsNot Nothing Then a.TextString = value
                tr.Commit()
                Return a.TextString
            Next
        End Using
        Return Nothing
    End Function

    <Fact>
    Public Sub InsertedOrModifiedSymbolIsRecalculatedWhenTheCommandEndsAndUndoOnlyClears()
        Dim doc = Host.NewDrawing()
        Dim pump = AddText(doc, "Pump P-101", 50, 0)
        Dim valve = AddText(doc, "Valve V-7", 80, 0)
        Dim symbol = InsertSymbol(doc, pump, 0, 0)
        Host.RunCommand("INSERT")
        Assert.Equal("Pump P-101", Att(doc, symbol, "BEZEICHNUNG"))

        Att(doc, symbol, "REF", valve.Handle.ToString)
        Host.RunCommand("UNDO")
        Host.RunCommand("REGEN")
        Assert.Equal("Pump P-101", Att(doc, symbol, "BEZEICHNUNG"))

        Att(doc, symbol, "REF", valve.Handle.ToString)
        Host.RunCommand("ATTEDIT")
        Assert.Equal("Valve V-7", Att(doc, symbol, "BEZEICHNUNG"))
    End Sub

    <Fact>
    Public Sub AnAttributeChangedOutsideACommandIsRecalculatedWhenTheSelectionChanges()
        Dim doc = Host.NewDrawing()
        Dim symbol = InsertSymbol(doc, AddText(doc, "Pump P-101", 50, 0), 0, 0)
        Host.RunCommand("INSERT")
        Att(doc, symbol, "REF", AddText(doc, "Valve V-7", 80, 0).Handle.ToString)
        doc.Editor.SetImpliedSelection({symbol})
        Assert.Equal("Valve V-7", Att(doc, symbol, "BEZEICHNUNG"))

        ' Its grip hand-off waits for that drawing's next command; another drawing grips its own.
        Dim other = Host.NewDrawing()
        ' This text sits at (1,1), inside the symbol's span in the second drawing. After that
        ' drawing's INSERT it must be exactly the implied selection there.
        Dim under = AddText(other, "P-102", 1, 1)
        InsertSymbol(other, AddText(other, "Pump P-102", 50, 0), 0, 0)
        Host.RunCommand("INSERT")
        Assert.Equal({under}, other.Editor.SelectImplied().Value.GetObjectIds())
    End Sub

    <Fact>
    Public Sub EventsFollowTheActiveDrawingAndStayWhenAnotherDrawingCloses()
        Dim first = Host.NewDrawing()
        Dim firstText = AddText(first, "Pump P-1", 50, 0)
        Dim second = Host.NewDrawing()
        Dim secondText = AddText(second, "Pump P-2", 50, 0)

        Application.DocumentManager.MdiActiveDocument = first
        Dim inFirst = InsertSymbol(first, firstText, 0, 0)
        Dim inSecond = InsertSymbol(second, secondText, 0, 0)
        Host.RunCommand("INSERT")
        Assert.Equal("Pump P-1", Att(first, inFirst, "BEZEICHNUNG"))
        Assert.Equal("", Att(second, inSecond, "BEZEICHNUNG"))

        ' After the inactive drawing closes, an insert in the first must still be recalculated.
        ' Closing another drawing must not detach the first drawing's events.
        second.CloseAndDiscard()
        inFirst = InsertSymbol(first, firstText, 20, 0)
        Host.RunCommand("INSERT")
        Assert.Equal("Pump P-1", Att(first, inFirst, "BEZEICHNUNG"))
    End Sub

    <Fact>
    Public Sub GeometryUnderAnInsertedSymbolIsGrippedUnlessSwitchedOff()
        Dim doc = Host.NewDrawing()
        Dim pump = AddText(doc, "Pump P-101", 50, 0)
        Dim under = AddText(doc, "P-101", 1, 1)
        Dim symbol = InsertSymbol(doc, pump, 0, 0)
        Host.RunCommand("INSERT")
        Assert.Equal({under}, doc.Editor.SelectImplied().Value.GetObjectIds())

        TestEnv.Settings.Symbolica_GripGeomAfterInsert = False
        ' The selection is cleared first, so a grip left over from the first insert can't make the
        ' empty check fail. SelectImplied may give a result without a Value, hence the fallback to
        ' an empty array.
        doc.Editor.SetImpliedSelection(New ObjectId() {})
        InsertSymbol(doc, pump, 0, 0)
        Host.RunCommand("INSERT")
        Assert.Empty(If(doc.Editor.SelectImplied().Value?.GetObjectIds(), {}))
    End Sub

    <Fact>
    Public Sub EventsWorkAgainAfterUnloadAndLoadAndAfterTheDmsExport()
        Host.RunCommand("SymbolicaUnLoad")
        Host.RunCommand("SymbolicaLoad")
        Host.RunCommand("ExportDmsCSVOnly")
        Assert.True(DocEvents.EventsActive)
        Dim doc = Host.NewDrawing()
        Dim symbol = InsertSymbol(doc, AddText(doc, "Pump P-101", 50, 0), 0, 0)
        Host.RunCommand("INSERT")
        Assert.Equal("Pump P-101", Att(doc, symbol, "BEZEICHNUNG"))
    End Sub
End Class
