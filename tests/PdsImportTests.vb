Imports System.IO
Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports TORTERIO.Symbolica
Imports TORTERIO.Symbolica.SymbolicaAcad
Imports TORTERIO.TORTERIOTools

''' <summary>
''' The main tab's PDS import: the button, DocCommands.PDSImport, PDSExchange.PDSImport
''' with the shipped config database and template, and the PDF publish.
''' </summary>
Public Class PdsImportTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own folder, named with a fresh GUID, so source and destination
    ''' drawings from other tests never collide.
    ''' </summary>
    Private ReadOnly pDir As String = Path.Combine(Path.GetTempPath(), "PdsImportTests_" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' xUnit builds a new instance for every test, so the folder is created and the environment
    ''' loaded before each test.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(pDir)
        TestEnv.Load()
    End Sub

    ''' <summary>
    ''' Empties the message list after each test. The temporary folder is left in place.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        TORTERIOMessaging.clearMessages()
    End Sub

    ''' <summary>A PDS drawing: a pipe line, a text, a dimension, a valve block turned by 90° with its pipe class and a flange block holding a bolt block.</summary>
    Private Function MakePdsDrawing(name As String) As String
        ' Drawings go into a source subfolder, which is the folder the folder-import test passes
        ' as its source.
        Dim fileName As String = Path.Combine(pDir, "source", name)
        Directory.CreateDirectory(Path.GetDirectoryName(fileName))
        TestEnv.SaveDrawing(fileName,
                              Sub(tr, ms)
                                  Dim db As Database = ms.Database
                                  ' A line from (0,0) to (300,100) on layer PIPE. The tests expect
                                  ' it on X_GRA_PDS or X_GRA_SPI afterwards, depending on the
                                  ' import type.
                                  Dim pipe As New Line(New Point3d(0, 0, 0), New Point3d(300, 100, 0)) With {.LayerId = TORTERIO.TORTERIOAcadConn.TORTERIOAcTools.createLayer(tr, db, "PIPE")}
                                  ms.AppendEntity(pipe)
                                  tr.AddNewlyCreatedDBObject(pipe, True)
                                  Dim note As New DBText With {.TextString = "ISO 4711", .Position = New Point3d(10, 10, 0), .LayerId = TORTERIO.TORTERIOAcadConn.TORTERIOAcTools.createLayer(tr, db, "TEXT")}
                                  ms.AppendEntity(note)
                                  tr.AddNewlyCreatedDBObject(note, True)

                                  ' A dimension from (0,0) to (300,0) with its line at y = -20.
                                  ' The plain import keeps it, and the dimension-erase import
                                  ' removes it.
                                  Dim dimension As New AlignedDimension(New Point3d(0, 0, 0), New Point3d(300, 0, 0), New Point3d(150, -20, 0), "", ObjectId.Null)
                                  ms.AppendEntity(dimension)
                                  tr.AddNewlyCreatedDBObject(dimension, True)

                                  Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForWrite)
                                  Dim valveDef As New BlockTableRecord With {.Name = "GATEVALVE"}
                                  Dim valveDefId As ObjectId = bt.Add(valveDef)
                                  tr.AddNewlyCreatedDBObject(valveDef, True)
                                  ' The valve definition carries its pipe class in this attribute.
                                  ' The reference below fills it with L-100.
                                  Dim attDef As New AttributeDefinition With {.Tag = "ROHRKLASSE_ELVONIA06"}
                                  valveDef.AppendEntity(attDef)
                                  tr.AddNewlyCreatedDBObject(attDef, True)
                                  ' A rotation of π/2. The first test expects the replacing symbol
                                  ' to keep it, compared to nine decimals.
                                  Dim valve As New BlockReference(New Point3d(150, 50, 0), valveDefId) With {.Rotation = Math.PI / 2}
                                  ms.AppendEntity(valve)
                                  tr.AddNewlyCreatedDBObject(valve, True)
                                  Dim att As New AttributeReference
                                  ' SetAttributeFromBlock places the attribute through the
                                  ' reference's transform, so it follows the valve's position and
                                  ' rotation.
                                  att.SetAttributeFromBlock(attDef, valve.BlockTransform)
                                  att.TextString = "L-100"
                                  valve.AttributeCollection.AppendAttribute(att)
                                  tr.AddNewlyCreatedDBObject(att, True)

                                  Dim boltDef As New BlockTableRecord With {.Name = "BOLT"}
                                  Dim boltDefId As ObjectId = bt.Add(boltDef)
                                  tr.AddNewlyCreatedDBObject(boltDef, True)
                                  Dim flangeDef As New BlockTableRecord With {.Name = "FLANGE"}
                                  Dim flangeDefId As ObjectId = bt.Add(flangeDef)
                                  tr.AddNewlyCreatedDBObject(flangeDef, True)
                                  ' The bolt sits inside the flange definition, not in model
                                  ' space. The first test checks that this nested reference
                                  ' survives the import.
                                  Dim bolt As New BlockReference(New Point3d(5, 0, 0), boltDefId)
                                  flangeDef.AppendEntity(bolt)
                                  tr.AddNewlyCreatedDBObject(bolt, True)
                                  Dim flange As New BlockReference(New Point3d(200, 50, 0), flangeDefId)
                                  ms.AppendEntity(flange)
                                  tr.AddNewlyCreatedDBObject(flange, True)
                              End Sub)
        Return fileName
    End Function

    ''' <summary>Sets the tab's PDS fields and clicks the import button, answering its message boxes.</summary>
    Private Function ClickImport(currentOnly As Boolean, source As String, dest As String, type As String, Optional answer As String = "Yes") As List(Of String)
        ' Fields are set on the live main tab before the click. The type text must equal one of
        ' the combo's entries.
        Dim ui As UC_SymbolicaMainUI = Symbolica_UiMain.MainUI
        ui.CHK_PdsImport_CurrentFileOnly.Checked = currentOnly
        ui.TXT_PdsImport_DirectorySource.Text = source
        ui.TXT_PdsImport_DirectoryDest.Text = dest
        ui.COMB_PdsImport_Type.SelectedItem = type
        ' AnswerMessageBoxes answers the boxes shown during the click with the given answer and
        ' returns their texts, which the tests search.
        Return PlotTests.AnswerMessageBoxes(answer, Sub() ui.CMD_PDS_Import.PerformClick())
    End Function

    Private Shared Function ReadModelSpace(fileName As String) As List(Of Entity)
        Dim res As New List(Of Entity)
        ' A side database without default objects and without a document, read with read sharing.
        Using db As New Database(False, True)
            db.ReadDwgFile(fileName, FileShare.Read, True, "")
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                ' Collects every model space entity of the written drawing, so tests can filter it
                ' by type.
                For Each id As ObjectId In TORTERIO.TORTERIOAcadConn.TORTERIOAcTools.getModelSpace(tr, db, OpenMode.ForRead)
                    res.Add(tr.GetObject(id, OpenMode.ForRead))
                Next
            End Using
        End Using
        Return res
    End Function

    <Fact>
    Public Sub CurrentDrawing_IsConvertedToDestinationWithTurnedSymbolsAndNestedBlocksAndPublished()
        SymbolicaHost.Host.OpenDrawing(MakePdsDrawing("ISO1.dwg"))
        Dim dest As String = Path.Combine(pDir, "dest")
        Directory.CreateDirectory(dest)

        ' Current drawing only, with no source folder. The result is written under the same name
        ' into dest and published as a PDF beside it.
        ClickImport(True, "", dest, "PDS")

        Dim ents As List(Of Entity) = ReadModelSpace(Path.Combine(dest, "ISO1.dwg"))
        Assert.Equal("X_GRA_PDS", ents.OfType(Of Line)().Single().Layer)
        Assert.Equal("X_TXT_PDS", ents.OfType(Of DBText)().Single().Layer)
        Dim symbol As BlockReference = ents.OfType(Of BlockReference)().Single(Function(b) b.Name = "ELVONIA_WF1F01")
        Assert.Equal(Math.PI / 2, symbol.Rotation, 9)
        Dim flange As BlockReference = ents.OfType(Of BlockReference)().Single(Function(b) b.Name = "FLANGE")
        ' The bolt is found by opening the flange's block definition and taking its single block
        ' reference.
        Dim nested As BlockReference = CType(flange.BlockTableRecord.GetObject(OpenMode.ForRead), BlockTableRecord).Cast(Of ObjectId)().Select(Function(id) id.GetObject(OpenMode.ForRead)).OfType(Of BlockReference)().Single()
        Assert.Equal("BOLT", nested.Name)
        Assert.Single(ents.OfType(Of Dimension)())
        Assert.True(File.Exists(Path.Combine(dest, "ISO1.pdf")))
    End Sub

    <Fact>
    Public Sub PublishThatFails_IsReported_DocumentEventsStayOn()
        SymbolicaHost.Host.OpenDrawing(MakePdsDrawing("ISO5.dwg"))
        Dim dest As String = Path.Combine(pDir, "dest")
        Directory.CreateDirectory(dest)
        ' A folder stands where the publish script is written.
        Dim dsd As String = Path.Combine(Path.GetTempPath(), "PdfExport.DSD")
        If File.Exists(dsd) Then File.Delete(dsd)
        Directory.CreateDirectory(dsd)
        ' Events are switched on first, so the test can see they are still on after the failing
        ' import.
        DocEvents.EventsActive = True
        ' Only messages added after this ID are searched.
        Dim lastId As Long = TORTERIOMessaging.MessagesLastID()
        Try
            ClickImport(True, "", dest, "PDS")
        Finally
            ' Runs even if the click throws, so later publishes can write the script again.
            Directory.Delete(dsd)
        End Try

        Assert.True(DocEvents.EventsActive)
        Assert.Contains(PlotTests.MessagesSince(lastId), Function(m) m.Contains("Error during PDS-Import"))
    End Sub

    <Fact>
    Public Sub DimensionErase_DropsDimensions_PublishesTheSmallestFittingFormat_RemembersTheType()
        SymbolicaHost.Host.OpenDrawing(MakePdsDrawing("ISO4.dwg"))
        Dim dest As String = Path.Combine(pDir, "dest")
        Directory.CreateDirectory(dest)

        ' Dimension erase drops the dimensions. The publish script must name the A3 setup, the
        ' smallest one that fits a drawing about 300 units wide.
        ClickImport(True, "", dest, "PDS (Dimension erase)")

        Dim ents As List(Of Entity) = ReadModelSpace(Path.Combine(dest, "ISO4.dwg"))
        Assert.Empty(ents.OfType(Of Dimension)())
        Assert.Equal("X_GRA_PDS", ents.OfType(Of Line)().Single().Layer)
        Assert.Contains("Setup=ELVONIA_Model_A3_BC|", File.ReadAllText(Path.Combine(Path.GetTempPath(), "PdfExport.DSD")))
        ' The chosen import type is stored in the settings.
        Assert.Equal("PDS (Dimension erase)", TestEnv.Settings.Symbolica_PdsImport_Type)
    End Sub

    <Fact>
    Public Sub SourceFolder_ConvertsEachDrawing_ReportsBrokenOnes_AndEmptyFolders()
        MakePdsDrawing("ISO1.dwg")
        MakePdsDrawing("ISO2.dwg")
        ' A text file with a dwg name cannot be read as a drawing. It must be reported and skipped
        ' while the other drawings convert.
        File.WriteAllText(Path.Combine(pDir, "source", "BROKEN.dwg"), "no drawing")
        Dim dest As String = Path.Combine(pDir, "dest")
        Directory.CreateDirectory(dest)
        Dim lastId As Long = TORTERIOMessaging.MessagesLastID()

        ' The ISketch type puts the line on X_GRA_SPI instead of the PDS layer.
        ClickImport(False, Path.Combine(pDir, "source"), dest, "Smartplant Isometrics (ISketch)")

        Assert.Equal("X_GRA_SPI", ReadModelSpace(Path.Combine(dest, "ISO1.dwg")).OfType(Of Line)().Single().Layer)
        Assert.True(File.Exists(Path.Combine(dest, "ISO2.dwg")))
        Assert.False(File.Exists(Path.Combine(dest, "BROKEN.dwg")))
        Assert.Contains(PlotTests.MessagesSince(lastId), Function(m) m.Contains("BROKEN.dwg"))

        ' An empty source folder converts nothing and reports that no files were found.
        Directory.CreateDirectory(Path.Combine(pDir, "empty"))
        lastId = TORTERIOMessaging.MessagesLastID()
        ClickImport(False, Path.Combine(pDir, "empty"), dest, "PDS")
        Assert.Contains(PlotTests.MessagesSince(lastId), Function(m) m.Contains("No files found"))
    End Sub

    <Fact>
    Public Sub Button_CancelsOnMissingSource_CreatesMissingDestinationWhenAgreed()
        Dim dest As String = Path.Combine(pDir, "new dest")

        ' The answer is No. The missing source cancels the import before the destination is
        ' created.
        Dim boxes As List(Of String) = ClickImport(False, Path.Combine(pDir, "missing"), dest, "PDS", "No")
        Assert.Contains("Source-Directory does not exist, function cancelled", boxes)
        Assert.False(Directory.Exists(dest))

        SymbolicaHost.Host.OpenDrawing(MakePdsDrawing("ISO3.dwg"))
        ' With Yes, the missing destination, whose name contains a space, is created and the
        ' drawing is written into it.
        boxes = ClickImport(True, "", dest, "PDS", "Yes")
        Assert.Contains("Destination-directory does not exist, create?", boxes)
        Assert.True(File.Exists(Path.Combine(dest, "ISO3.dwg")))
    End Sub

End Class
