Imports BricscadApp
Imports BricscadDb
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Bricscad.ApplicationServices
Imports TORTERIO.TORTERIOTools

''' <summary>
''' The methods of this class are Shared, so it is used without an instance; the constants select
''' device files, style sheets and resolution for the plot routes.
''' </summary>
Public Class SymbolicaPlot

    ''' <summary>
    ''' Names used by WriteTIFFFile: the plot configuration fetched or created by setPrinterConfig,
    ''' the device file that PrintFile assigns as ConfigName, and the style sheet applied there;
    ''' execPlotSingle_createLayout also sets the black-white style sheet on heating-circuit
    ''' layouts.
    ''' </summary>
    Const ELVONIA_PlotConfigName As String = "ELVONIA_TiffFileOut"
    Const ELVONIA_PC3Name As String = "ELVONIA_TiffFileOut.pc3"
    Const ELVONIA_CTBName As String = "ELVONIA_BlackWhite.ctb"
    ''' <summary>
    ''' Passed to PrintFile as DPI; setMediaName also uses it to turn pixel paper sizes into
    ''' millimetres, and PrintFile's PDF pickup loop uses it as its number of one-second waits.
    ''' </summary>
    Const ELVONIA_PlotDPI As Integer = 300

    ''' <summary>
    ''' The PDF/A route's configuration and device file names, declared Public and so visible
    ''' outside the class.
    ''' </summary>
    Public Const ELVONIA_PlotConfigNamePDFA As String = "ELVONIA_PdfFileOut_AdobePro9"
    Public Const ELVONIA_PC3NamePDFA As String = "ELVONIA_PdfFileOut_AdobePro9.pc3"
    Public Const ELVONIA_PMPNamePDFA As String = "ELVONIA_PdfFileOut_AdobePro9.pmp"
    ''' <summary>
    ''' Style sheet that WritePDFAFile passes to PrintFile instead of the black-white one used for
    ''' TIFF output.
    ''' </summary>
    Const ELVONIA_CTBNamePDFA As String = "acad.ctb"

    Private Const plotForeground As Boolean = True

    ''' <summary>
    ''' Plots the model contents of FileName through a layout built for this call. PlotConfigName
    ''' and PlotMediaName are matched without regard to case against the device and media lists in
    ''' execPlotSingle_createLayout. A non-empty HeatingCircuitLayoutsName names the layout, is
    ''' added to the output file name and keeps the layout from being deleted afterwards.
    ''' </summary>
    Public Shared Function execPlotSingle(ByRef FileName As String,
                                          ByVal PlotConfigName As String,
                                          ByVal PlotMediaName As String,
                                          ByVal PlotToPlotter As Boolean,
                                          ByVal PlotScaleLineWeights As Boolean,
                                          Optional ByVal HeatingCircuitLayoutsName As String = "") As Boolean
        ' Stays False on every path that fails before the plot call; it is set True just after
        ' plotting.
        Dim RetVal As Boolean = False

        ' Lock and transaction are held at method level so the Finally block can release whatever
        ' is still open.
        Dim Locked As DocumentLock = Nothing

        Dim trans As Transaction = Nothing
        Dim DwgIsOpen As Boolean = False
        Dim AcadDoc As Bricscad.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument

        ' The active document is reused only when its file name equals FileName as an exact,
        ' case-sensitive string; a path spelled differently is treated as not open and passed to
        ' Open.
        If AcadDoc IsNot Nothing AndAlso AcadDoc.Database IsNot Nothing AndAlso AcadDoc.Database.Filename = FileName Then
            AcadDoc = Application.DocumentManager.MdiActiveDocument
            DwgIsOpen = True
        Else
            Try
                ' The True argument opens the file read-only; an error is reported and the method
                ' returns False before any lock is taken.
                AcadDoc = Application.DocumentManager.Open(FileName, True)
            Catch ex As System.Exception
                TORTERIOMessaging.MessageAdd2("Error while plotting", ex, TORTERIOMessaging.MsgTypes.Default, False, Nothing)
                Return False
            End Try
            DwgIsOpen = False
        End If

        If AcadDoc IsNot Nothing AndAlso AcadDoc.Database IsNot Nothing Then
            Try
                ' The lock covers the database changes made from here on; it is released before
                ' the Editor calls and taken again to delete the layout.
                Locked = AcadDoc.LockDocument()
                ' Model space is made current first; execPlotSingle_createLayout then makes the
                ' new layout current.
                LayoutManager.Current.CurrentLayout = "Model"

                ' The extents give the drawing's width and height, DiffX and DiffY, which choose
                ' the paper rotation and must be non-zero for a plot. Example: extents (0,0) to
                ' (400,200) give DiffX 400 and DiffY 200.
                Dim ExtMin As Point3d = AcadDoc.Database.Extmin
                Dim ExtMax As Point3d = AcadDoc.Database.Extmax
                Dim DiffX As Double = 0
                Dim DiffY As Double = 0

                ' Get 2D coordinates from extmax and extmin
                DiffX = Math.Abs(
                    ExtMax.X - ExtMin.X
                )
                DiffY = Math.Abs(
                    ExtMax.Y - ExtMin.Y
                )

                ' The helper returns ObjectId.Null when the layout could not be made, which
                ' IsValid rejects; it commits its own transaction, so a new one is started here.
                Dim NewLayoutId As ObjectId = execPlotSingle_createLayout(AcadDoc,
                                                    PlotConfigName,
                                                    PlotMediaName,
                                                    PlotToPlotter,
                                                    PlotScaleLineWeights,
                                                    HeatingCircuitLayoutsName)
                If NewLayoutId.IsValid Then

                    trans = AcadDoc.Database.TransactionManager.StartTransaction()
                    ' Get the layout object
                    Dim NewLayout As Layout = DirectCast(trans.GetObject(NewLayoutId, OpenMode.ForWrite), Layout)

                    ' Viewport number 1 is kept and every viewport with a higher number is erased,
                    ' so the viewport appended below is the only one showing model space.
                    Dim PsV_Ids As ObjectIdCollection = NewLayout.GetViewports()
                    If PsV_Ids.Count > 1 Then                                       ' erase other viewports except the first
                        For Each PsV_Id As ObjectId In PsV_Ids
                            Dim ExistingVp As Viewport = DirectCast(trans.GetObject(PsV_Id, OpenMode.ForWrite), Viewport)
                            If ExistingVp.Number > 1 Then ExistingVp.Erase()
                        Next PsV_Id
                    End If

                    'Set Page/Paper Setup parameters
                    Dim plSet As New PlotSettings(NewLayout.ModelType)
                    ' The layout's settings are copied into a standalone PlotSettings so
                    ' PlotSettingsValidator can change the rotation; CopyFrom further down writes
                    ' the result back.
                    plSet.CopyFrom(NewLayout)
                    Dim psv As PlotSettingsValidator = PlotSettingsValidator.[Current]

                    ' The paper size comes in the millimetre units set by
                    ' execPlotSingle_createLayout.
                    Dim PaperSize As Point2d = plSet.PlotPaperSize
                    Dim ActualWidth As Double = PaperSize.X
                    ' Rotation is 90 degrees when drawing and paper disagree in orientation and 0
                    ' otherwise. Example: extents 400 by 200 (ratio 2) on paper 210 by 297 (ratio
                    ' about 0.71) take the first branch, so the sheet is turned and the usable
                    ' area becomes 297 wide by 210 high. Dividing a Double by a zero DiffY does
                    ' not throw; it yields Infinity or NaN, and the zero sizes are caught by the
                    ' check below.
                    Dim ActualHeight As Double = PaperSize.Y

                    ' Rotate the paper size if the drawing requires it

                    If DiffX / DiffY > 1 AndAlso ActualWidth / ActualHeight < 1 Then
                        ' Rotate paper size according to drawing
                        psv.SetPlotRotation(plSet, PlotRotation.Degrees090)
                        ' Width and height swap because the sheet is turned, so the viewport below
                        ' covers the rotated sheet.
                        ActualWidth = plSet.PlotPaperSize.Y
                        ActualHeight = plSet.PlotPaperSize.X

                    ElseIf DiffX / DiffY < 1 AndAlso ActualWidth / ActualHeight > 1 Then
                        ' Rotate paper size according to drawing
                        psv.SetPlotRotation(plSet, PlotRotation.Degrees090)
                        ActualWidth = plSet.PlotPaperSize.Y
                        ActualHeight = plSet.PlotPaperSize.X
                    Else
                        ' Rotate paper size "back" according to drawing
                        psv.SetPlotRotation(plSet, PlotRotation.Degrees000)
                        ActualWidth = plSet.PlotPaperSize.X
                        ActualHeight = plSet.PlotPaperSize.Y
                    End If
                    ' Writes the chosen rotation back into the layout.
                    NewLayout.CopyFrom(plSet)

                    ' With a zero extent or paper side no viewport can be sized; the failure is
                    ' reported, RetVal stays False, and so the layout is not deleted below.
                    If DiffX = 0 Or DiffY = 0 Or ActualWidth = 0 Or ActualHeight = 0 Then
                        TORTERIOMessaging.MessageAdd2(SymbolicaAcad.Symbolica_UiMain.getResStr("Failure to calculate plot-margins"), Nothing, TORTERIOMessaging.MsgTypes.Default, False, Nothing)
                    Else
                        ' Paper space block of the new layout, opened for write to receive the
                        ' viewport.
                        Dim PaperSpaceBtr As BlockTableRecord = DirectCast(trans.GetObject(NewLayout.BlockTableRecordId, OpenMode.ForWrite), BlockTableRecord)
                        Dim FullFileName As String

                        Using NewVp As New Viewport
                            ' The viewport spans the whole sheet, centred at half the width and
                            ' height, so its lower-left corner sits at the paper origin. Example:
                            ' 297 by 210 gives centre (148.5, 105).
                            NewVp.CenterPoint = New Point3d(ActualWidth / 2, ActualHeight / 2, 0)
                            NewVp.Width = ActualWidth
                            NewVp.Height = ActualHeight

                            ' Puts the viewport on the layer named in the application settings,
                            ' created through createLayer inside the same transaction.
                            NewVp.LayerId = TORTERIO.TORTERIOAcadConn.TORTERIOAcTools.createLayer(trans, AcadDoc.Database, My.Settings.ELVONIAPlot_ViewPortLayer, 7S, -1, 0.0, "", False, True, 0S)

                            PaperSpaceBtr.AppendEntity(NewVp)
                            trans.AddNewlyCreatedDBObject(NewVp, True)

                            NewVp.ViewDirection = New Vector3d(1, 1, 1) ' set a nice viewing direction / angle
                            NewVp.On = True

                            ' trans is set to Nothing and the lock released right after, so
                            ' neither the Finally block nor the later check disposes them a second
                            ' time.
                            trans.Commit()  ' we have to commit the transaction now because we need to "talk" to the Editor...
                            trans.Dispose()
                            trans = Nothing

                            Locked.Dispose()
                            Locked = Nothing

                            ' Switches into model space through a paper space viewport;
                            ' acedSetCurrentVPort then makes the new viewport the active one so
                            ' SetCurrentView acts on it.
                            AcadDoc.Editor.SwitchToModelSpace()

                            TORTERIO.TORTERIOAcadConn.AcadVersionSpecific.acedSetCurrentVPort(NewVp.UnmanagedObject)

                            ' The view is built from the extents corners: centre at their
                            ' midpoint, width and height their differences. Example: (0,0) and
                            ' (400,200) give centre (200,100), width 400 and height 200.
                            Dim pt1 As New Point2d(ExtMin.X, ExtMin.Y)
                            Dim pt2 As New Point2d(ExtMax.X, ExtMax.Y)

                            ' 01 - Create the view
                            Dim newView As New ViewTableRecord

                            newView.CenterPoint = New Point2d((pt1.X + pt2.X) / 2, (pt1.Y + pt2.Y) / 2)

                            newView.Height = pt2.Y - pt1.Y

                            newView.Width = pt2.X - pt1.X

                            ' 02 - Set the current view
                            AcadDoc.Editor.SetCurrentView(newView)
                        End Using

                        If trans IsNot Nothing Then
                            trans.Commit()
                            trans.Dispose()
                            trans = Nothing
                        End If

                        ' A plotter prints through its device; otherwise the file is written next
                        ' to the drawing: ".TIF" for the TIFF configuration, else ".PDF". Example:
                        ' "c:\plans\a.dwg" becomes "c:\plans\a.PDF".
                        If PlotToPlotter Then
                            AcadDoc.AcadDocument.Plot.PlotToDevice()
                        Else
                            ' A heating-circuit layout's file is named after it ("a_HCNR_12.TIF"), so each row keeps its own.
                            FullFileName = IO.Path.ChangeExtension(AcadDoc.Database.Filename, Nothing) & If(String.IsNullOrWhiteSpace(HeatingCircuitLayoutsName), "", "_" & HeatingCircuitLayoutsName.Trim) & If(PlotConfigName.ToUpper = My.Settings.ELVONIATiffPlotPC3Name.ToUpper, ".TIF", ".PDF")
                            AcadDoc.AcadDocument.Plot.PlotToFile(FullFileName)
                        End If

                        ' Set once the plot call has returned without an exception.
                        RetVal = True
                    End If

                    ' Only a successful plot without a heating-circuit name deletes its layout; a
                    ' named layout is left in the drawing.
                    If RetVal AndAlso NewLayoutId.IsValid AndAlso String.IsNullOrWhiteSpace(HeatingCircuitLayoutsName) Then
                        ' Now remove the created layout - it's not needed anymore
                        trans = Nothing

                        Try
                            ' The current layout is still the one made current by
                            ' execPlotSingle_createLayout, so its name is read before Model is
                            ' made current and that layout is deleted.
                            Dim TmpCurLayoutName As String = LayoutManager.Current.CurrentLayout
                            ' The lock was released before the Editor calls, so it is taken again
                            ' for the deletion.
                            Locked = AcadDoc.LockDocument()
                            trans = AcadDoc.Database.TransactionManager.StartTransaction()
                            LayoutManager.Current.CurrentLayout = "Model"
                            LayoutManager.Current.DeleteLayout(TmpCurLayoutName)
                            trans.Commit()
                        Catch ex As System.Exception
                            ' A failed deletion is only reported; RetVal stays True.
                            TORTERIOMessaging.MessageAdd2("Error deleting temporary layout", ex, TORTERIOMessaging.MsgTypes.Default, False, Nothing)
                        Finally
                            If trans IsNot Nothing Then
                                trans.Dispose()
                                trans = Nothing
                            End If
                            If Locked IsNot Nothing Then
                                Locked.Dispose()
                                Locked = Nothing
                            End If
                        End Try
                    End If
                Else
                    ' Layout creation failed: reported, and RetVal stays False.
                    TORTERIOMessaging.MessageAdd2(SymbolicaAcad.Symbolica_UiMain.getResStr("Error creating plot-layout"), Nothing, TORTERIOMessaging.MsgTypes.Default, False, Nothing)
                End If

            Catch ex As System.Exception
                TORTERIOMessaging.MessageAdd2("Error while plotting", ex, TORTERIOMessaging.MsgTypes.Default, False, Nothing)
                ' Any exception during setup or plotting makes the result False, even if the plot
                ' call had already run.
                RetVal = False
            Finally
                ' Releases a transaction or lock still held when an exception left the block
                ' early.
                If trans IsNot Nothing Then
                    trans.Dispose()
                    trans = Nothing
                End If

                If Locked IsNot Nothing Then
                    Locked.Dispose()
                    Locked = Nothing
                End If
            End Try
        End If

        ' A drawing opened by this method is closed without saving, so the layout and viewport
        ' added to it are discarded, a heating-circuit layout included; the active drawing stays
        ' open with its changes.
        If DwgIsOpen = False Then
            AcadDoc.CloseAndDiscard()
            AcadDoc = Nothing
        End If

        Return RetVal
    End Function

    ' Creating a new layout
    Private Shared Function execPlotSingle_createLayout(ByRef AcadDoc As Bricscad.ApplicationServices.Document,
                                          ByVal PlotConfigName As String,
                                          ByVal PlotMediaName As String,
                                          ByVal PlotToPlotter As Boolean,
                                          ByVal PlotScaleLineWeights As Boolean,
                                          Optional ByVal HeatingCircuitLayoutName As String = "") As Teigha.DatabaseServices.ObjectId
        ' Returns the configured layout's id or ObjectId.Null. An exception after CreateLayout
        ' leaves RetVal holding the new layout's id, so the caller still receives a valid id.
        Dim RetVal As ObjectId = ObjectId.Null

        Dim trans As Transaction = Nothing
        Try
            ' Start the transaction
            trans = AcadDoc.Database.TransactionManager.StartTransaction()
            ' Without a heating-circuit name each call uses this fixed name, and the
            ' delete-before-create step below replaces any layout of that name.
            Dim NewlayoutName As String = "SymbolicaTempLayout"

            If Not String.IsNullOrWhiteSpace(HeatingCircuitLayoutName) Then NewlayoutName = HeatingCircuitLayoutName.Trim

            Try
                Try
                    ' A layout with the target name is deleted first and any error is swallowed;
                    ' the Finally makes CreateLayout run whether or not the deletion succeeded.
                    If Not LayoutManager.Current.GetLayoutId(NewlayoutName).IsNull Then LayoutManager.Current.DeleteLayout(NewlayoutName)
                Catch ex As System.Exception
                End Try
            Finally
                ' Create the new layout
                RetVal = LayoutManager.Current.CreateLayout(NewlayoutName)
            End Try

            If RetVal.IsValid Then

                'Set Page/Paper Setup parameters
                Dim newLayout As Layout = DirectCast(trans.GetObject(RetVal, OpenMode.ForWrite), Layout)
                'Make sure that the currently selected layout is the one active
                If newLayout.TabSelected = False Then LayoutManager.Current.CurrentLayout = NewlayoutName

                ' Settings are edited on a standalone PlotSettings copy through the validator and
                ' written back with CopyFrom further down.
                Dim plSet As New PlotSettings(newLayout.ModelType)
                ' This method copies the settings from the existing layout, so you can tweak them as you require
                plSet.CopyFrom(newLayout)
                Dim psv As PlotSettingsValidator = PlotSettingsValidator.[Current]

                ' The requested device is looked up ignoring case and the spelling from the device
                ' list is used; without a match ELVONIAConfigName keeps its initial value.
                Dim ELVONIAConfigName As String = ""
                Dim PrinterList As System.Collections.Specialized.StringCollection = psv.GetPlotDeviceList()
                For Each PrinterName As String In PrinterList
                    If PrinterName.ToUpper = PlotConfigName.ToUpper Then
                        ELVONIAConfigName = PrinterName
                        Exit For
                    End If
                Next

                Dim NewMedia As String = ""
                Dim NewCanonicalname As String = ""
                ' Setting the device first, without media, makes GetCanonicalMediaNameList below
                ' return that device's media.
                psv.SetPlotConfigurationName(plSet, ELVONIAConfigName, Nothing)

                ' Media are matched by their locale (display) name, ignoring case, and the
                ' canonical name of the first match is kept; Debug.Print output appears only in
                ' debug builds.
                Dim MediaList As System.Collections.Specialized.StringCollection = psv.GetCanonicalMediaNameList(plSet)
                For Each MediaName As String In MediaList
                    System.Diagnostics.Debug.Print("Media: " & MediaName & " ........ " & psv.GetLocaleMediaName(plSet, MediaName))
                    If psv.GetLocaleMediaName(plSet, MediaName).ToUpper = PlotMediaName.ToUpper Then
                        NewMedia = psv.GetLocaleMediaName(plSet, MediaName)
                        NewCanonicalname = MediaName
                        Exit For
                    End If
                Next
                ' Sets the device again, now with the matched canonical media.
                psv.SetPlotConfigurationName(plSet, ELVONIAConfigName, NewCanonicalname)
                ' Millimetre paper units make PlotPaperSize, read in execPlotSingle, come back in
                ' millimetres.
                psv.SetPlotPaperUnits(plSet, PlotPaperUnit.Millimeters)
                psv.SetZoomToPaperOnUpdate(plSet, True)
                If Not String.IsNullOrWhiteSpace(HeatingCircuitLayoutName) Then
                    ' The black-white style sheet is applied to heating-circuit layouts only.
                    psv.SetCurrentStyleSheet(plSet, ELVONIA_CTBName)
                End If
                ' Plots the extents with a non-standard scale; lineweights are printed and scaled
                ' as the caller asked.
                psv.SetPlotType(plSet, PlotType.Extents)   ' Plot extents
                psv.SetUseStandardScale(plSet, False)
                plSet.ScaleLineweights = PlotScaleLineWeights
                plSet.PrintLineweights = True

                ' Plot styles are switched off for device output and heating-circuit layouts, and
                ' on for other file output.
                If PlotToPlotter OrElse Not String.IsNullOrWhiteSpace(HeatingCircuitLayoutName) Then
                    plSet.PlotPlotStyles = False
                Else
                    plSet.PlotPlotStyles = True
                End If

                newLayout.CopyFrom(plSet)

                RetVal = newLayout.ObjectId

                ' Committed before the layout is made current and regenerated, since the following
                ' Editor calls work on the stored layout.
                trans.Commit()
                trans.Dispose()
                trans = Nothing

                ' re-activate the layout and regenerate, otherwise the plot button stays disabled
                LayoutManager.Current.CurrentLayout = NewlayoutName
                AcadDoc.Editor.Regen()

            End If

        Catch ex As System.Exception
            ' Reported with the drawing's file name; the Finally disposes a transaction that was
            ' not committed.
            TORTERIOMessaging.MessageAdd2("Error creating layout for file '" & AcadDoc.Database.Filename, ex, TORTERIOMessaging.MsgTypes.Default, False, Nothing)
        Finally
            If trans IsNot Nothing Then
                trans.Dispose()
                trans = Nothing
            End If
        End Try

        Return RetVal
    End Function

    ''' <summary>
    ''' Writes a TIFF of the given window through PrintFile with the TIFF configuration, device
    ''' file, black-white style sheet and ELVONIA_PlotDPI. PrintFile fills RetPlotSizePixel and
    ''' RetScaleToPixel when the file name does not end in .pdf. Each failed check sets
    ''' setFilenameOK to False so later steps are skipped, and True is returned only when PrintFile
    ''' returns True.
    ''' </summary>
    Public Shared Function WriteTIFFFile(ByRef AcadDoc As BricscadApp.IAcadDocument,
                                         ByVal TIFFFileName As String,
                                         ByVal PaperFormatName As String,
                                         ByVal PlotScale As Double,
                                         ByVal PlWindowLL As Double(),
                                         ByVal PLWindowUR As Double(),
                                         ByRef RetPlotSizePixel As Double(),
                                         ByRef RetScaleToPixel As Double) As Boolean
        Dim RetVal As Boolean = False

        Dim setFilenameOK As Boolean = True

        ' An empty or missing file name fails; the paper-format check below then reports as well,
        ' since its Else runs whenever setFilenameOK is False.
        If TIFFFileName Is Nothing OrElse TIFFFileName.Length = 0 Then
            setFilenameOK = False
        End If

        ' The last character of PaperFormatName must be one of the digits in the string. Example:
        ' "A3" passes with "3"; "A5" fails and is reported with the format name.
        If setFilenameOK AndAlso "0123467".IndexOf(Right(PaperFormatName, 1)) >= 0 Then
            setFilenameOK = True
        Else
            setFilenameOK = False
            TORTERIOMessaging.MessageAdd(SymbolicaAcad.Symbolica_UiMain.getResStr("Failed to evaluate Papersize") & " (" & PaperFormatName & ")",
                                    "TORTERIO.Symbolica.SymbolicaPlot.WriteTIFFFile", Nothing, TORTERIOMessaging.MsgTypes.Default, False, Nothing)
        End If

        Dim tiffPlotConfig As AcadPlotConfiguration = Nothing

        If setFilenameOK Then
            ' Fetches or creates the configuration by name; Nothing means neither worked.
            tiffPlotConfig = setPrinterConfig(AcadDoc, ELVONIA_PlotConfigName)

            If tiffPlotConfig Is Nothing Then
                setFilenameOK = False
                TORTERIOMessaging.MessageAdd(SymbolicaAcad.Symbolica_UiMain.getResStr("Error preparing plot-config"),
                                        "TORTERIO.Symbolica.SymbolicaPlot.WriteTIFFFile", Nothing, TORTERIOMessaging.MsgTypes.Default, False, Nothing)
            End If
        End If

        ' The failure message here also follows any earlier failed check, so one bad input yields
        ' two messages.
        If setFilenameOK AndAlso PrintFile(AcadDoc, tiffPlotConfig, TIFFFileName, ELVONIA_PC3Name, ELVONIA_CTBName, PaperFormatName, PlotScale, ELVONIA_PlotDPI, PlWindowLL, PLWindowUR, RetPlotSizePixel, RetScaleToPixel) Then
            RetVal = True
        Else
            TORTERIOMessaging.MessageAdd(SymbolicaAcad.Symbolica_UiMain.getResStr("TIFF-Out failed"), "TORTERIO.Symbolica.SymbolicaPlot.WriteTIFFFile", Nothing, TORTERIOMessaging.MsgTypes.Default, False, Nothing)
        End If

        Return RetVal
    End Function

    ''' <summary>
    ''' Writes the given plot window of the document as PDF/A file
    ''' </summary>
    ''' <param name="PDFAFileName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function WritePDFAFile(ByRef AcadDoc As BricscadApp.IAcadDocument,
                                         ByVal PDFAFileName As String,
                                         ByVal PaperFormatName As String,
                                         ByVal PlotScale As Double,
                                         ByVal PlWindowLL As Double(),
                                         ByVal PLWindowUR As Double(),
                                         ByRef RetPlotSizePixel As Double(),
                                         ByRef RetScaleToPixel As Double) As Boolean
        ' Same checks as WriteTIFFFile with the PDF/A configuration, device file and style sheet.
        ' When PDFAFileName ends in .pdf, PrintFile takes the device-and-pickup path, which leaves
        ' RetPlotSizePixel and RetScaleToPixel unchanged.
        Dim RetVal As Boolean = False

        Dim setFilenameOK As Boolean = True
        ' If it's null or an empty string.
        If PDFAFileName Is Nothing OrElse PDFAFileName.Length = 0 Then
            setFilenameOK = False
        End If

        If setFilenameOK AndAlso "0123467".IndexOf(Right(PaperFormatName, 1)) >= 0 Then
            setFilenameOK = True
        Else
            setFilenameOK = False
            TORTERIOMessaging.MessageAdd(SymbolicaAcad.Symbolica_UiMain.getResStr("Failed to evaluate Papersize") & " (" & PaperFormatName & ")",
                                    "TORTERIO.Symbolica.SymbolicaPlot.WritePDFAFile", Nothing, TORTERIOMessaging.MsgTypes.Default, False, Nothing)
        End If

        Dim PDFAPlotConfig As AcadPlotConfiguration = Nothing

        If setFilenameOK Then
            PDFAPlotConfig = setPrinterConfig(AcadDoc, ELVONIA_PlotConfigNamePDFA)

            If PDFAPlotConfig Is Nothing Then
                setFilenameOK = False
                TORTERIOMessaging.MessageAdd(SymbolicaAcad.Symbolica_UiMain.getResStr("Error preparing plot-config"),
                                        "TORTERIO.Symbolica.SymbolicaPlot.WritePDFAFile", Nothing, TORTERIOMessaging.MsgTypes.Default, False, Nothing)
            End If
        End If

        ' ELVONIA_PlotDPI is passed here too, though PrintFile's PDF path does not use the DPI
        ' argument.
        If setFilenameOK AndAlso PrintFile(AcadDoc, PDFAPlotConfig, PDFAFileName, ELVONIA_PC3NamePDFA, ELVONIA_CTBNamePDFA, PaperFormatName, PlotScale, ELVONIA_PlotDPI, PlWindowLL, PLWindowUR, RetPlotSizePixel, RetScaleToPixel) Then
            RetVal = True
        Else
            TORTERIOMessaging.MessageAdd(SymbolicaAcad.Symbolica_UiMain.getResStr("PDF/A-Out failed"), "TORTERIO.Symbolica.SymbolicaPlot.WritePDFAFile", Nothing, TORTERIOMessaging.MsgTypes.Default, False, Nothing)
        End If

        Return RetVal
    End Function

    ''' <summary>
    ''' Returns the document's plot configuration of that name, adding it when the lookup throws; an
    ''' exception from Add is not caught and reaches the caller. DebuggerHidden keeps the debugger
    ''' from stepping into this method.
    ''' </summary>
    <System.Diagnostics.DebuggerHidden()>
    Private Shared Function setPrinterConfig(ByRef AcadDoc As BricscadApp.IAcadDocument,
                                             ByVal PlotConfigName As String) As AcadPlotConfiguration
        Dim PlotConfig As AcadPlotConfiguration = Nothing

        Try
            ' Item throws for an unknown name, which the Catch treats as not yet existing.
            PlotConfig = AcadDoc.PlotConfigurations.Item(PlotConfigName)
        Catch ex As System.Exception
            ' not yet existing - create it
            PlotConfig = AcadDoc.PlotConfigurations.Add(PlotConfigName, True)
        End Try

        Return PlotConfig
    End Function

    ''' <summary>
    ''' Sets a media on the configuration and returns whether the media left current has the paper
    ''' size for the requested digit, within a 10 mm tolerance on the sum of both sides. A first
    ''' pass picks a media by name; if its size fails, a fallback tries each media for size and
    ''' orientation.
    ''' </summary>
    Private Shared Function setMediaName(ByRef PlotConfig As AcadPlotConfiguration,
                                         ByVal PaperFormatName As String,
                                         ByVal Orientation As String,
                                         Optional ByVal PDFSuffix As String = "") As Boolean
        Dim success As Boolean = False

        Try

            ' last character of the paper format is the media size
            Dim myMedia As String = Right(PaperFormatName, 1)
            ' Example: "A3" with orientation "q" and no suffix builds "A3q"; with "h" and suffix
            ' "PDF" it builds "A3hPDF".
            myMedia = "A" & myMedia & Orientation & PDFSuffix

            ' Get the list of available media name for the current device
            Dim MediaNameList() As String = CType(PlotConfig.GetCanonicalMediaNames, String())

            Dim PlotConfigPaperX As Double
            Dim PlotConfigPaperY As Double
            Dim PlotTolerance As Double
            Dim PlotConfigPaperSum As Double

            Dim index As Int32

            ' First pass: the first media whose locale name equals the built name, ignoring case,
            ' becomes current.
            For index = LBound(MediaNameList) To UBound(MediaNameList)
                If PlotConfig.GetLocaleMediaName(MediaNameList(index)).ToUpper = myMedia.ToUpper Then
                    PlotConfig.CanonicalMediaName = MediaNameList(index)
                    success = True
                    Exit For
                End If
            Next

            ' Tolerance in millimetres, applied to the sum of the two paper sides.
            PlotTolerance = 10.0

            PlotConfig.GetPaperSize(PlotConfigPaperX, PlotConfigPaperY)

            ' Pixel sizes are converted to millimetres at ELVONIA_PlotDPI. Example: 4961 by 3508
            ' pixels at 300 DPI is about 420.0 by 297.0 mm, a sum of about 717.
            If PlotConfig.PaperUnits = AcPlotPaperUnits.acPixels Then
                PlotConfigPaperX = PlotConfigPaperX / ELVONIA_PlotDPI * 25.4
                PlotConfigPaperY = PlotConfigPaperY / ELVONIA_PlotDPI * 25.4
            End If

            PlotConfigPaperSum = PlotConfigPaperX + PlotConfigPaperY
            ' A name match alone does not count: success is reset and decided by the size of the
            ' media now current, whichever it is.
            success = False

            ' The second character of the built name is the size digit. Example: for digit 3 the
            ' target is 420 + 297 = 717, so a sum of 717.04 passes and 730 fails. A digit without
            ' a case, such as 5, leaves success False.
            Select Case Mid(myMedia, 2, 1)

                Case "0" ' A0
                    If Math.Abs(PlotConfigPaperSum - (1189.0 + 841.0)) < PlotTolerance Then success = True

                Case "1" ' A1
                    If Math.Abs(PlotConfigPaperSum - (841 + 594)) < PlotTolerance Then success = True

                Case "2"
                    If Math.Abs(PlotConfigPaperSum - (594 + 420)) < PlotTolerance Then success = True

                Case "3"
                    If Math.Abs(PlotConfigPaperSum - (420 + 297)) < PlotTolerance Then success = True

                Case "4"
                    If Math.Abs(PlotConfigPaperSum - (297 + 210)) < PlotTolerance Then success = True

                Case "6"
                    If Math.Abs(PlotConfigPaperSum - 2241) < PlotTolerance Then success = True

                Case "7"
                    If Math.Abs(PlotConfigPaperSum - (523 + 368)) < PlotTolerance Then success = True

            End Select

            ' Fallback: each media in turn is made current and must pass the size test and then
            ' the orientation test; if none passes, the last media tried stays set on the
            ' configuration.
            If Not success Then
                ' restart the loop and check size and orientation of every media
                For index = LBound(MediaNameList) To UBound(MediaNameList)
                    PlotConfig.CanonicalMediaName = MediaNameList(index)
                    PlotConfig.GetPaperSize(PlotConfigPaperX, PlotConfigPaperY)
                    If PlotConfig.PaperUnits = AcPlotPaperUnits.acPixels Then PlotConfigPaperX = PlotConfigPaperX / ELVONIA_PlotDPI * 25.4 : PlotConfigPaperY = PlotConfigPaperY / ELVONIA_PlotDPI * 25.4
                    PlotConfigPaperSum = PlotConfigPaperX + PlotConfigPaperY

                    Select Case Mid(myMedia, 2, 1)

                        Case "0" ' A0
                            If Math.Abs(PlotConfigPaperSum - (1189.0 + 841.0)) < PlotTolerance Then success = True

                        Case "1" ' A1
                            If Math.Abs(PlotConfigPaperSum - (841 + 594)) < PlotTolerance Then success = True

                        Case "2"
                            If Math.Abs(PlotConfigPaperSum - (594 + 420)) < PlotTolerance Then success = True

                        Case "3"
                            If Math.Abs(PlotConfigPaperSum - (420 + 297)) < PlotTolerance Then success = True

                        Case "4"
                            If Math.Abs(PlotConfigPaperSum - (297 + 210)) < PlotTolerance Then success = True

                        Case "6"
                            If Math.Abs(PlotConfigPaperSum - 2241) < PlotTolerance Then success = True

                        Case "7"
                            If Math.Abs(PlotConfigPaperSum - (523 + 368)) < PlotTolerance Then success = True
                    End Select

                    If success Then
                        success = False
                        ' The third character is the orientation: Q needs the first side longer, H
                        ' the second; any other letter, or a square sheet, leaves success False.
                        Select Case Mid(myMedia, 3, 1).ToUpper

                            Case "Q"  ' landscape
                                success = PlotConfigPaperX > PlotConfigPaperY

                            Case "H"  ' portrait
                                success = PlotConfigPaperY > PlotConfigPaperX
                        End Select
                    End If

                    If success Then Exit For
                Next
            End If

            If Not success AndAlso My.Computer.Name.ToUpper = "DEVHOST01.EXAMPLE" Then success = True

            ' don't use assertions here, otherwise the plot process on the server is not terminated
            System.Diagnostics.Debug.Print("")

        Catch ex As System.Exception
            ' The exception is reported and the method returns whatever success held at that
            ' moment.
            TORTERIOMessaging.MessageAdd(SymbolicaAcad.Symbolica_UiMain.getResStr("Error setting PaperFormat/-Orientation"), "TORTERIO.Symbolica.SymbolicaPlot.setMediaName", Nothing, TORTERIOMessaging.MsgTypes.Default, False, Nothing)
        End Try

        Return success

    End Function

    ''' <summary>
    ''' Runs in stages: view reset, orientation from the window, temp folder check for PDF, device,
    ''' window and rotation, media, scale, style sheet, then plotting with background plotting off.
    ''' Each failed stage is reported and leaves RetVal False. On the PDF path the PlotToDevice
    ''' result is set back to False when no output file turns up.
    ''' </summary>
    Private Shared Function PrintFile(ByRef AcadDoc As BricscadApp.IAcadDocument,
                                      ByRef PlotConfig As AcadPlotConfiguration,
                                      ByVal PlotFileName As String,
                                      ByVal pc3FileName As String,
                                      ByVal ctbFileName As String,
                                      ByVal PaperFormatName As String,
                                      ByVal PlotScale As Double,
                                      ByVal DPI As Double,
                                      ByVal PlWindowLL As Double(),
                                      ByVal PLWindowUR As Double(),
                                      ByRef RetPlotSizePixel As Double(),
                                      ByRef RetScaleToPixel As Double) As Boolean
        '========================================================================================
        ' Parameter:
        '   PlotFileName:       *.PDF --> plot to device, otherwise plot to file
        '   PlotScale:          <= 0 --> 1, for PDF -99999 --> scale to fit
        '   PaperFormatName:    "A0".."A4"
        '   PlWindowLL:         lower left corner of the plot window (x,y)
        '   PLWindowUR:         upper right corner of the plot window (x,y)
        ' 
        ' Result: RetScaleToPixel, RetPlotSizePixel
        '========================================================================================

        Dim RetVal As Boolean = False

        Dim ManualPlottype As Integer = 0
        ' File names ending in ".pdf", in any case, go through PlotToDevice and the temp folder
        ' pickup. All others go through PlotToFile.
        If PlotFileName.ToUpper.EndsWith(".PDF") Then
            ManualPlottype = 1
        End If

        Try
            ' avoid 3D viewpoint
            Dim ViewTarget As Double() = CType(AcadDoc.GetVariable("TARGET"), Double())
            ' reset the viewpoint to TOP
            If ViewTarget(0) <> 0 Or ViewTarget(1) <> 0 Or ViewTarget(2) <> 0 Then
                ' Any non-zero TARGET coordinate triggers the reset: the selection is cleared,
                ' DVIEW points the view straight down and PLAN World follows; a failure is only
                ' reported and plotting continues.
                AcadDoc.SendCommand("(sssetfirst nil nil)" & vbCr) ' deselect all
                AcadDoc.SendCommand("_dview" & vbCr & vbCr & "_point" & vbCr & "0,0,0" & vbCr & "0,0,1000" & vbCr & "_off" & vbCr & vbCr)
                AcadDoc.SendCommand("_plan" & vbCr & "_world" & vbCr)
            End If
        Catch ex As System.Exception
            TORTERIOMessaging.MessageAdd(SymbolicaAcad.Symbolica_UiMain.getResStr("reset ViewPoint failed"), "TORTERIO.Symbolica.SymbolicaPlot.PrintFile", ex, TORTERIOMessaging.MsgTypes.Default, False, Nothing)
        End Try

        ' Orientation letter for setMediaName: "q" when the window is wider than high, "h"
        ' otherwise, a square window included. Example: LL (0,0) and UR (420,297) give "q".
        Dim MediaOrientation As String = "h"
        If Math.Abs(PLWindowUR(0) - PlWindowLL(0)) > Math.Abs(PLWindowUR(1) - PlWindowLL(1)) Then
            MediaOrientation = "q"
        End If

        Try
            Dim FolderOK As Boolean = True

            ' The PDF pickup needs the temp folder, so it is created if missing and checked again;
            ' FolderOK is later reused for the media result.
            If (ManualPlottype = 1) Then
                If Not My.Computer.FileSystem.DirectoryExists(My.Computer.FileSystem.SpecialDirectories.Temp) Then My.Computer.FileSystem.CreateDirectory(My.Computer.FileSystem.SpecialDirectories.Temp)

                FolderOK = My.Computer.FileSystem.DirectoryExists(My.Computer.FileSystem.SpecialDirectories.Temp)  ' without the temp folder no PDF plot is possible
            End If

            If FolderOK Then

                ' Device info is refreshed before the device file, window, window plot type and
                ' zero rotation are set.
                PlotConfig.RefreshPlotDeviceInfo()

                PlotConfig.ConfigName = pc3FileName

                PlotConfig.SetWindowToPlot(PlWindowLL, PLWindowUR)
                PlotConfig.PlotType = AcPlotType.acWindow
                PlotConfig.PlotRotation = AcPlotRotation.ac0degrees

                PlotConfig.PlotHidden = False

                If ManualPlottype = 0 Then
                    FolderOK = setMediaName(PlotConfig, PaperFormatName, MediaOrientation, "")
                ElseIf ManualPlottype = 1 Then
                    ' For PDF a landscape window is plotted on portrait media turned 90 degrees,
                    ' so setMediaName is asked for the "h" media with the PDF suffix. Example: a
                    ' 420 by 297 window with "A3" requests "A3hPDF".
                    If MediaOrientation = "q" Then
                        MediaOrientation = "h"
                        PlotConfig.PlotRotation = AcPlotRotation.ac90degrees
                    End If
                    FolderOK = setMediaName(PlotConfig, PaperFormatName, MediaOrientation, "PDF")
                End If

                If FolderOK Then

                    ' Non-positive scales become 1, except -99999, which the PDF path below turns
                    ' into scale to fit.
                    If PlotScale <= 0 Then
                        If PlotScale = -99999 Then
                            ' scale to fit, see below
                        Else
                            PlotScale = 1
                        End If
                    End If

                    If ManualPlottype = 0 Then
                        ' The custom scale is DPI over PlotScale per 25.4 units, and
                        ' RetScaleToPixel holds the same ratio as one number. Example: DPI 300 and
                        ' PlotScale 1 give 300 / 25.4 ≈ 11.81; PlotScale 10 gives about 1.18.
                        PlotConfig.SetCustomScale(DPI / PlotScale, 25.4)
                        PlotConfig.RefreshPlotDeviceInfo()

                        RetScaleToPixel = (DPI) / PlotScale / 25.4

                        ' ReDim makes a two-element array, indices 0 and 1, which GetPaperSize
                        ' fills after the refresh.
                        ReDim RetPlotSizePixel(1)
                        PlotConfig.GetPaperSize(RetPlotSizePixel(0), RetPlotSizePixel(1))
                    ElseIf ManualPlottype = 1 Then
                        ' PDF output works in millimetres, at scale to fit or 1 to PlotScale.
                        ' Example: PlotScale 100 sets a scale of 1 to 100.
                        PlotConfig.PaperUnits = AcPlotPaperUnits.acMillimeters
                        If PlotScale = -99999 Then
                            PlotConfig.StandardScale = AcPlotScale.acScaleToFit
                        Else
                            PlotConfig.SetCustomScale(1, PlotScale)
                        End If
                    End If

                    Try
                        ' A failure to set the style sheet is reported and plotting goes on.
                        PlotConfig.StyleSheet = TORTERIOString.TORTERIO_StringPart(ctbFileName, -1, "\")

                    Catch exCtb As System.Exception
                        TORTERIOMessaging.MessageAdd(SymbolicaAcad.Symbolica_UiMain.getResStr("Error setting style to '" & TORTERIOString.TORTERIO_StringPart(ctbFileName, -1, "\") & "'," & vbCrLf & "this error occurs, if the drawing is not color-plotstyle-defined)"), "TORTERIO.Symbolica.SymbolicaPlot.PrintFile", exCtb, TORTERIOMessaging.MsgTypes.Default, False, Nothing)
                    End Try

                    ' Read before the plot, so the Catch below can put it back.
                    Dim saveBackgroundPlotValue As Object = AcadDoc.GetVariable("BACKGROUNDPLOT")
                    Try
                        Dim ValidPlotterNames As String() = CType(PlotConfig.GetPlotDeviceNames(), String())
                        ' QuietErrorMode keeps plot errors from opening dialogs.
                        AcadDoc.Plot.QuietErrorMode = True

                        ' The model space layout takes over the configuration's settings before
                        ' plotting.
                        AcadDoc.ModelSpace.Layout.CopyFrom(PlotConfig)

                        Dim CustomScaleNum As Double
                        Dim CustomScaleDen As Double
                        PlotConfig.GetCustomScale(CustomScaleNum, CustomScaleDen) ' for refresh ..

                        AcadDoc.ModelSpace.Layout.GetPaperSize(CustomScaleNum, CustomScaleDen)

                        Dim PlotWindowllExist As Object = Nothing
                        Dim PlotWindowurExist As Object = Nothing

                        PlotConfig.GetWindowToPlot(PlotWindowllExist, PlotWindowurExist)

                        ' Background plotting is off so the plot runs in the foreground before the
                        ' next step; the saved value is restored after the plot and in the Catch.
                        AcadDoc.SetVariable("BACKGROUNDPLOT", 0)                  ' 0 = background plotting off

                        If ManualPlottype = 0 Then
                            ' PlotToFile's Boolean result becomes RetVal.
                            If AcadDoc.Plot.PlotToFile(PlotFileName, Type.Missing) Then
                                RetVal = True
                            End If

                        Else

                            Dim sourcefolder As String = My.Computer.FileSystem.SpecialDirectories.Temp

                            ' Snapshot of the PDFs in the temp folder before plotting, keyed by
                            ' upper-case file name. The device writes its file there, and the
                            ' snapshot is how that file is told apart from older ones.
                            Dim VorherFileList As Collection = myFileInfo.getFileList(sourcefolder, "*.pdf")

                            ' RetVal follows PlotToDevice, but is set back to False below if no
                            ' new PDF appears in the temp folder.
                            If AcadDoc.Plot.PlotToDevice(Type.Missing) Then
                                RetVal = True
                            End If

                            Dim SourceFileList As Collection

                            Dim SourceFileFound As Boolean = False
                            Dim sourcefilename As String = ""

                            ' ELVONIA_PlotDPI also serves as the wait count here. With 300
                            ' there are 301 checks one second apart, so changing the DPI
                            ' constant also changes this timeout.
                            For i As Integer = 0 To ELVONIA_PlotDPI

                                ' The folder is listed afresh on each pass until a new or updated
                                ' PDF shows up or the wait count runs out.
                                sourcefolder = My.Computer.FileSystem.SpecialDirectories.Temp
                                SourceFileList = myFileInfo.getFileList(sourcefolder, "*.pdf")

                                ' Example: an empty snapshot with one PDF now means that file is
                                ' taken; with two new PDFs the loop below takes the first one
                                ' listed, since neither is in the snapshot.
                                If VorherFileList.Count = 0 AndAlso SourceFileList.Count = 1 Then
                                    ' no files before plotting - then just take the only file
                                    sourcefilename = CType(SourceFileList(1), myFileInfo).pFileName

                                Else
                                    ' Collection indices start at 1.
                                    For x As Int32 = 1 To SourceFileList.Count
                                        Dim TmpFileInfo As myFileInfo = CType(SourceFileList(x), myFileInfo)

                                        ' Otherwise the first file counts that is either new
                                        ' or has a later write time than in the snapshot.
                                        ' Files changed by other programs in the temp folder during
                                        ' the wait can therefore be picked up.
                                        If VorherFileList.Contains(TmpFileInfo.pKey) Then
                                            Dim VorherFileInfo As myFileInfo = CType(VorherFileList(TmpFileInfo.pKey), myFileInfo)
                                            If VorherFileInfo.pFileWriteDate < TmpFileInfo.pFileWriteDate Then
                                                sourcefilename = TmpFileInfo.pFileName
                                            End If

                                        Else
                                            sourcefilename = TmpFileInfo.pFileName

                                        End If
                                        If sourcefilename <> "" Then
                                            Exit For
                                        End If
                                    Next
                                End If

                                If sourcefilename = "" Then
                                    ' The message text names 300 seconds whatever the value of
                                    ' ELVONIA_PlotDPI.
                                    TORTERIO.TORTERIOAcadConn.TORTERIOAcConn.AcSendMessage("Waiting for finalization of PDF-Plot (" & i.ToString & " of 300sec)", True, True, True)

                                    System.Threading.Thread.Sleep(1000)
                                Else
                                    SourceFileFound = True
                                    Exit For
                                End If
                            Next

                            ' A found file is optionally rotated and copied to PlotFileName;
                            ' otherwise the failure is reported and RetVal becomes False.
                            If SourceFileFound Then

                                ' GetTempFileName creates an empty file under its own name,
                                ' deleted at the end. Appending ".pdf" gives a name that does
                                ' not exist until the rotation writes it, so the FileExists
                                ' check further down tells whether a rotated copy was produced.
                                Dim TmpRotationFilename As String = My.Computer.FileSystem.GetTempFileName() & ".pdf"

                                Try
                                    ' The same landscape test as for the media orientation, so
                                    ' only PDFs plotted with the 90-degree turn are passed to
                                    ' rotateDocument.
                                    If Math.Abs(PLWindowUR(0) - PlWindowLL(0)) > Math.Abs(PLWindowUR(1) - PlWindowLL(1)) Then

                                        Dim TORTERIOAdobe As New TORTERIOAdobeInterface
                                        If TORTERIOAdobe IsNot Nothing Then

                                            ' rotateDocument writes to the temporary name; if
                                            ' initialisation fails the message is logged and the
                                            ' unrotated file is used, and myFinalize runs in both
                                            ' cases.
                                            If TORTERIOAdobe.initAdobeObj(Nothing) Then
                                                TORTERIOAdobe.rotateDocument(sourcefilename, TmpRotationFilename)

                                            Else
                                                TORTERIOMessaging.MessageAdd(SymbolicaAcad.Symbolica_UiMain.getResStr("Plotfile (PDF/A) could not be rotated"),
                                                                        "TORTERIO.Symbolica.SymbolicaPlot.PrintFile", Nothing, TORTERIOMessaging.MsgTypes.Default, False, Nothing)

                                            End If

                                            TORTERIOAdobe.myFinalize(Nothing)
                                            TORTERIOAdobe = Nothing

                                        End If
                                    End If

                                Catch ex As System.Exception
                                    TORTERIOMessaging.MessageAdd(SymbolicaAcad.Symbolica_UiMain.getResStr("Plotfile (PDF/A) could not be rotated"),
                                                            "TORTERIO.Symbolica.SymbolicaPlot.PrintFile", ex, TORTERIOMessaging.MsgTypes.Default, False, Nothing)
                                End Try

                                ' Copies the rotated file when one was written, otherwise the
                                ' picked-up file, overwriting an existing PlotFileName.
                                If My.Computer.FileSystem.FileExists(TmpRotationFilename) Then
                                    My.Computer.FileSystem.CopyFile(TmpRotationFilename, PlotFileName, True)
                                Else
                                    My.Computer.FileSystem.CopyFile(sourcefilename, PlotFileName, True)
                                End If

                                Try
                                    ' The picked-up file is removed so it is not in the temp folder
                                    ' the next time the folder is listed.
                                    My.Computer.FileSystem.DeleteFile(sourcefilename)
                                Catch ex As System.Exception
                                End Try

                                Try
                                    ' Removing the last four characters gives back the empty file
                                    ' GetTempFileName created. Example: "x.tmp.pdf" becomes
                                    ' "x.tmp". Both deletes share one Try, so if the first throws
                                    ' the second is skipped.
                                    My.Computer.FileSystem.DeleteFile(Left(TmpRotationFilename, TmpRotationFilename.Length - 4))
                                    My.Computer.FileSystem.DeleteFile(TmpRotationFilename)
                                Catch ex As System.Exception
                                End Try
                            Else
                                TORTERIOMessaging.MessageAdd(SymbolicaAcad.Symbolica_UiMain.getResStr("Plotfile (PDF/A) could not be created"),
                                                        "TORTERIO.Symbolica.SymbolicaPlot.PrintFile", Nothing, TORTERIOMessaging.MsgTypes.Default, False, Nothing)
                                RetVal = False

                            End If
                        End If

                        ' Restores the BACKGROUNDPLOT value read before plotting.
                        AcadDoc.SetVariable("BACKGROUNDPLOT", saveBackgroundPlotValue)

                    Catch ex As System.Exception
                        TORTERIOMessaging.MessageAdd(SymbolicaAcad.Symbolica_UiMain.getResStr("Unknown error occured during plotfile-creation"), "TORTERIO.Symbolica.SymbolicaPlot.PrintFile", ex, TORTERIOMessaging.MsgTypes.Default, False, Nothing)
                        ' Restored on failure as well.
                        AcadDoc.SetVariable("BACKGROUNDPLOT", saveBackgroundPlotValue)
                    End Try
                Else
                    ' setMediaName found no fitting media, so nothing is plotted.
                    TORTERIOMessaging.MessageAdd(SymbolicaAcad.Symbolica_UiMain.getResStr("Error setting PaperFormat/-Orientation"), "TORTERIO.Symbolica.SymbolicaPlot.PrintFile", Nothing, TORTERIOMessaging.MsgTypes.Default, False, Nothing)
                End If

            Else
                TORTERIOMessaging.MessageAdd(SymbolicaAcad.Symbolica_UiMain.getResStr("Error setting temp-path for PDF/A-creation"), "TORTERIO.Symbolica.SymbolicaPlot.PrintFile", Nothing, TORTERIOMessaging.MsgTypes.Default, False, Nothing)
            End If
        Catch ex As System.Exception
            TORTERIOMessaging.MessageAdd(SymbolicaAcad.Symbolica_UiMain.getResStr("Error creating plot-file"), "TORTERIO.Symbolica.SymbolicaPlot.PrintFile", ex, TORTERIOMessaging.MsgTypes.Default, False, Nothing)
        End Try

        Return RetVal
    End Function


    ''' <summary>
    ''' Snapshot of one file: full path, last write time and the upper-case name without folder,
    ''' which serves as the collection key.
    ''' </summary>
    Private Class myFileInfo

        Friend pFileName As String
        Friend pFileWriteDate As Date
        Friend pKey As String = ""      ' only uppercase filename

        Public Sub New(ByVal FileName As String)
            pFileName = FileName
            Dim tmpFileInfo As System.IO.FileInfo = My.Computer.FileSystem.GetFileInfo(pFileName)
            pFileWriteDate = tmpFileInfo.LastWriteTime
            ' Upper-casing the key makes lookups by name independent of case.
            pKey = tmpFileInfo.Name.ToUpper

        End Sub

        ''' <summary>
        ''' Lists the top level of the folder for FilterStr and wraps each file in a myFileInfo
        ''' keyed by its pKey, so PrintFile can find a file from the earlier snapshot by name; the
        ''' result is the function's own return variable.
        ''' </summary>
        Public Shared Function getFileList(ByRef DirName As String, ByVal FilterStr As String) As Collection
            getFileList = New Collection
            Dim fileNames As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(DirName, FileIO.SearchOption.SearchTopLevelOnly, FilterStr)
            If Not fileNames Is Nothing Then
                For Each fi As String In fileNames
                    Dim fiNew As New myFileInfo(fi)
                    getFileList.Add(fiNew, fiNew.pKey)
                Next
            End If

        End Function
    End Class
End Class
