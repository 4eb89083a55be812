Imports System.IO
Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports TORTERIO.Symbolica
Imports TORTERIO.Symbolica.SymbolicaAcad
Imports TORTERIO.TORTERIOTools

''' <summary>
''' Plotting: the main tab's plot panel and plot button (SymbolicaPlotInternal,
''' DocCommands.SymbolicaPlot, SymbolicaPlot.execPlotSingle) and the export's WriteTIFFFile and
''' WritePDFAFile. The CAD stand-in's plot writes a text file recording what was plotted.
''' </summary>
Public Class PlotTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own folder, named with a
    ''' hyphen-free GUID. PlotRecord depends on that folder holding only this test's outputs.
    ''' </summary>
    Private ReadOnly pDir As String = Path.Combine(Path.GetTempPath(), "PlotTests_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        ' The folder must exist before SaveLineDrawing writes into it. Load then gives each test a
        ' freshly loaded palette.
        Directory.CreateDirectory(pDir)
        TestEnv.Load()
    End Sub

    ''' <summary>The errors a test provokes would make a later SymbolicaLoad unload the palette.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        TORTERIOMessaging.clearMessages()
    End Sub

    ''' <summary>
    ''' Draws a single line from the origin, 400 by 200 when landscape or 200 by 400 when portrait.
    ''' The folder test tells its two drawings apart by plotted rotation. Name may hold a subfolder
    ''' such as "plans/a.dwg", which must already exist under pDir.
    ''' </summary>
    Private Function SaveLineDrawing(name As String, Optional portrait As Boolean = False) As String
        Return TestEnv.SaveDrawing(Path.Combine(pDir, name),
                           Sub(tr, ms)
                               Dim l As New Line(New Point3d(0, 0, 0), If(portrait, New Point3d(200, 400, 0), New Point3d(400, 200, 0)))
                               ms.AppendEntity(l)
                               tr.AddNewlyCreatedDBObject(l, True)
                           End Sub)
    End Function

    ''' <summary>Runs Action, answering each message box it shows with the button Answer; returns the boxes' texts.</summary>
    Friend Shared Function AnswerMessageBoxes(answer As String, action As Action) As List(Of String)
        Dim texts As New List(Of String)
        ' A Windows Forms timer ticks on the UI thread. While the action waits in a message box's
        ' modal loop, the ticks keep arriving every 100 ms.
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   ' Boxes are picked by type name, and the list is copied with
                                   ' ToList before any box is clicked or closed. Otherwise closing
                                   ' a form would change OpenForms during the loop.
                                   For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                       ' The box text is read from the private field msgbox_text
                                       ' by reflection, because the box's own Text holds only its
                                       ' caption.
                                       texts.Add(CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)))
                                       Dim button As Button = box.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text = answer)
                                       ' If no button carries the Answer text, the box is closed
                                       ' instead, so the action never hangs.
                                       If button IsNot Nothing Then button.PerformClick() Else box.Close()
                                   Next
                               End Sub
        timer.Start()
        Try
            action()
        Finally
            ' Stopped in Finally even when the action throws. Otherwise the timer could go on
            ' answering boxes raised by later tests.
            timer.Stop()
            timer.Dispose()
        End Try
        Return texts
    End Function

    ''' <summary>The texts of the messages added after LastId.</summary>
    Friend Shared Function MessagesSince(lastId As Long) As String()
        Dim tmp As String = Path.GetTempFileName()
        ' Only messages after lastId are exported, so callers take MessagesLastID just before the
        ' step under test. Earlier messages then cannot satisfy the assertion.
        TORTERIOMessaging.exportMessages(tmp, TORTERIOMessaging.MsgTypes.All, False, False, False, lastId)
        Return File.ReadAllLines(tmp)
    End Function

    ''' <summary>The plot record the stand-in wrote in Dir under the extension Ext, any case.</summary>
    Private Shared Function PlotRecord(dir As String, ext As String) As String
        ' Single fails when no file matches or several do, so a missing or repeated plot fails the
        ' test. The file name is uppercased before matching, so Ext must be given in upper case.
        Return File.ReadAllText(Directory.GetFiles(dir).Single(Function(f) f.ToUpper.EndsWith(ext)))
    End Function

    <Fact>
    Public Sub PlotPanel_ListsDevicesAndSizes_KeepsDrawingPlotter_RemembersChoices()
        Dim doc = SymbolicaHost.Host.OpenDrawing(SaveLineDrawing("panel.dwg"))
        Dim modelLayout As BricscadDb.AcadLayout = CType(doc.AcadDocument, BricscadApp.IAcadDocument).ModelSpace.Layout
        ' The drawing's own plotter is read before the palette fills its lists, so the later
        ' comparison can show it was left unchanged.
        Dim drawingPlotter As String = modelLayout.ConfigName
        Dim ui As UC_SymbolicaMainUI = Symbolica_UiMain.MainUI

        SymbolicaHost.Host.RunCommand("AN_TempTest")

        Assert.Contains("ELVONIA_TiffFileOut.pc3", ui.COMB_PlotFunctions_PlotterList.Items.Cast(Of String)())
        Assert.NotEmpty(ui.COMB_PlotFunctions_PaperSizeList.Items)
        Assert.Equal(drawingPlotter, modelLayout.ConfigName)

        ' Choosing several drawings is written to the settings at once. It shows the folder panel
        ' and disables TIFF output.
        ui.RAD_PlotFunctions_PlotMultipleDwgs.PerformClick()
        Assert.False(TestEnv.Settings.AppForm_RAD_PlotFunctions_PlotCurrentDwg)
        Assert.True(ui.PAN_PlotFunctions_DirSelect.Visible)
        Assert.False(ui.RAD_PlotFunctions_ToTiff.Enabled)
        ' Typing the folder stores it in the plot folder setting straight away, with no confirm
        ' step.
        ui.TXT_PlotFunctions_Directory.Text = pDir
        Assert.Equal(pDir, TestEnv.Settings.Symbolica_PlotFunctionsFolder)
        ' Only after returning to the current drawing can TIFF be chosen. That choice hides the
        ' plotter panel.
        ui.RAD_PlotFunctions_PlotCurrentDwg.PerformClick()
        ui.RAD_PlotFunctions_ToTiff.PerformClick()
        Assert.False(TestEnv.Settings.AppForm_RAD_PlotFunctions_ToPlotter)
        Assert.True(ui.PAN_PlotFunctions_TiffSelect.Visible)
        Assert.False(ui.PAN_PlotFunctions_PlotterSelect.Visible)

        ' A plotter whose configuration is gone when it is chosen: the paper size error is shown.
        Dim gone As String = Path.Combine(TORTERIO.TORTERIOAcadConn.TORTERIOAcConn.AcadAppCOM.Preferences.Files.PrinterConfigPath, "Gone.pc3")
        ' The configuration exists while fillPlotDevices lists it and is deleted before it is
        ' selected. The choice then names a plotter whose file is gone.
        File.WriteAllText(gone, "description=removed plotter")
        ui.fillPlotDevices()
        File.Delete(gone)
        ui.COMB_PlotFunctions_PlotterList.SelectedItem = "Gone.pc3"
        ' The error is raised as an open form titled "Messages", whose first control carries text
        ' naming the missing plotter.
        Assert.Contains(Application.OpenForms.Cast(Of Form), Function(f) f.Text = "Messages" AndAlso f.Controls(0).Text.Contains("Gone.pc3"))
    End Sub

    <Fact>
    Public Sub PlotButton_CurrentDrawingAsTiff_WritesTifAndRemovesTempLayout()
        SymbolicaHost.Host.OpenDrawing(SaveLineDrawing("plan.dwg"))
        Dim ui As UC_SymbolicaMainUI = Symbolica_UiMain.MainUI
        ui.RAD_PlotFunctions_PlotCurrentDwg.PerformClick()
        ui.RAD_PlotFunctions_ToTiff.PerformClick()
        ' The last TIFF size is chosen. With these settings it records as A4 landscape, 297 by 210
        ' mm.
        ui.COMB_PlotFunctions_TiffSizeList.SelectedIndex = ui.COMB_PlotFunctions_TiffSizeList.Items.Count - 1

        ui.CMD_PlotFunctions_EXEC.PerformClick()
        SymbolicaHost.Host.RunCommand("")

        Dim record As String = PlotRecord(pDir, ".TIF")
        Assert.Contains("ELVONIA_TiffFileOut.pc3", record)
        Assert.Contains("media=ISO_A4_(297.00_x_210.00_MM)", record)
        ' Plotting creates a layout under this name. IsNull shows that no layout of that name is
        ' left afterwards.
        Assert.True(LayoutManager.Current.GetLayoutId("SymbolicaTempLayout").IsNull)
    End Sub

    <Fact>
    Public Sub PlotButton_Folder_PlotsEachDrawingOnThePlotterTurnedToThePaper_MissingFolderGivesMessage()
        SymbolicaHost.Host.NewDrawing()
        Dim ui As UC_SymbolicaMainUI = Symbolica_UiMain.MainUI
        SymbolicaHost.Host.RunCommand("AN_TempTest")
        ui.RAD_PlotFunctions_PlotMultipleDwgs.PerformClick()
        ui.RAD_PlotFunctions_ToPlotter.PerformClick()
        ui.TXT_PlotFunctions_Directory.Text = Path.Combine(pDir, "missing")
        ' Taken after the folder is set, so the check below sees only messages from the plot
        ' command.
        Dim lastId As Long = TORTERIOMessaging.MessagesLastID()

        SymbolicaHost.Host.RunCommand("SymbolicaPlotInternal")
        Assert.Contains(MessagesSince(lastId), Function(m) m.Contains("No files to plot"))

        Dim folder As String = Path.Combine(pDir, "plans")
        Directory.CreateDirectory(folder)
        SaveLineDrawing("plans/a.dwg")
        ' b is portrait, so with the landscape A3 sheet it is recorded as turned 90 degrees while
        ' a stays at 0.
        SaveLineDrawing("plans/b.dwg", portrait:=True)
        ui.COMB_PlotFunctions_PlotterList.SelectedItem = "Print As PDF.pc3"
        ' The paper is chosen by its display name. The record holds the media name with
        ' underscores and upper-case MM, as asserted below.
        ui.COMB_PlotFunctions_PaperSizeList.SelectedItem = "ISO A3 (420.00 x 297.00 mm)"
        ui.TXT_PlotFunctions_Directory.Text = folder
        ui.CMD_PlotFunctions_EXEC.PerformClick()
        SymbolicaHost.Host.RunCommand("")
        For Each name As String In {"a.pdf", "b.pdf"}
            ' Each drawing's record is written beside it, named after the drawing with a .pdf
            ' extension.
            Dim record As String = File.ReadAllText(Path.Combine(folder, name))
            Assert.Contains("device=Print As PDF.pc3", record)
            Assert.Contains("media=ISO_A3_(420.00_x_297.00_MM)", record)
            Assert.Contains(If(name = "a.pdf", "rotation=Degrees000", "rotation=Degrees090"), record)
        Next
    End Sub

    <Fact>
    Public Sub WriteTiffAndPdfA_PlotTheWindowWithTheElvoniaConfigurations()
        Dim doc = SymbolicaHost.Host.OpenDrawing(SaveLineDrawing("export.dwg"))
        Dim comDoc As BricscadApp.IAcadDocument = doc.AcadDocument
        ' Both are filled by the call, and the PDF call reuses the same variables.
        Dim sizePixel As Double() = Nothing
        Dim scaleToPixel As Double

        ' The window {0,0} to {400,200} matches the line drawn by SaveLineDrawing.
        Assert.True(SymbolicaPlot.WriteTIFFFile(comDoc, Path.Combine(pDir, "export.tif"), "A3", 1, {0, 0}, {400, 200}, sizePixel, scaleToPixel))
        Assert.Contains("ELVONIA_TiffFileOut.pc3", File.ReadAllText(Path.Combine(pDir, "export.tif")))
        ' Only checks that a positive pixel size and scale came back.
        Assert.True(sizePixel(0) > 0 AndAlso scaleToPixel > 0)

        Assert.True(SymbolicaPlot.WritePDFAFile(comDoc, Path.Combine(pDir, "export.pdf"), "A3", -99999, {0, 0}, {400, 200}, sizePixel, scaleToPixel))
        Assert.Contains("ELVONIA_PdfFileOut_AdobePro9.pc3", File.ReadAllText(Path.Combine(pDir, "export.pdf")))

        ' A raster device without sheets of its own names: the paper is found by its size in millimetres.
        File.WriteAllText(Path.Combine(TORTERIO.TORTERIOAcadConn.TORTERIOAcConn.AcadAppCOM.Preferences.Files.PrinterConfigPath, "ELVONIA_TiffFileOut.pc3"), "dpi=300")
        ' A newly saved and opened drawing is used for the plot after the configuration is
        ' rewritten.
        comDoc = SymbolicaHost.Host.OpenDrawing(SaveLineDrawing("iso.dwg")).AcadDocument
        Assert.True(SymbolicaPlot.WriteTIFFFile(comDoc, Path.Combine(pDir, "iso.tif"), "A3", 1, {0, 0}, {400, 200}, sizePixel, scaleToPixel))
        ' With no sheet names in the configuration, A3 becomes 420 by 297 mm.
        Assert.Contains("media=ISO_A3_(420.00_x_297.00_MM)", File.ReadAllText(Path.Combine(pDir, "iso.tif")))
    End Sub

    <Fact>
    Public Sub Failures_AreReported_PaperFormatWithoutSize_UnreadableDrawing_DrawingWithoutExtents()
        Dim doc = SymbolicaHost.Host.OpenDrawing(SaveLineDrawing("fail.dwg"))
        Dim sizePixel As Double() = Nothing
        Dim scaleToPixel As Double
        ' A5 counts as a paper format with no size. The call returns False and must leave no file
        ' behind.
        Assert.False(SymbolicaPlot.WriteTIFFFile(doc.AcadDocument, Path.Combine(pDir, "fail.tif"), "A5", 1, {0, 0}, {400, 200}, sizePixel, scaleToPixel))
        Assert.False(File.Exists(Path.Combine(pDir, "fail.tif")))

        ' A file with a .dwg name but text content cannot be read as a drawing.
        File.WriteAllText(Path.Combine(pDir, "broken.dwg"), "no drawing")
        Dim lastId As Long = TORTERIOMessaging.MessagesLastID()
        Assert.False(SymbolicaPlot.execPlotSingle(Path.Combine(pDir, "broken.dwg"), "ELVONIA_TiffFileOut.pc3", "", False, False))
        Assert.Contains(MessagesSince(lastId), Function(m) m.Contains("Error while plotting"))

        ' The fill adds nothing, so the model space has no extents to compute margins from.
        Dim empty As String = TestEnv.SaveDrawing(Path.Combine(pDir, "empty.dwg"), Sub(tr, ms) Return)
        SymbolicaHost.Host.OpenDrawing(empty)
        lastId = TORTERIOMessaging.MessagesLastID()
        Assert.False(SymbolicaPlot.execPlotSingle(empty, "ELVONIA_TiffFileOut.pc3", "", False, False))
        Assert.Contains(MessagesSince(lastId), Function(m) m.Contains("Failure to calculate plot-margins"))
    End Sub

End Class
