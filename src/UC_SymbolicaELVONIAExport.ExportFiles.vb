' Writes export files next to the current drawing when one of the two export buttons is pressed.
' In full mode these are a CSV of the selected grid category's values, a TIFF plot, a COO file and
' a VER version list; in PDF mode they are a PDF/A plot followed by ExportCSV2. The click handler
' first checks the property grid, the document name and the stored drawing extents. It then locks
' the document and runs the writers in a fixed order, and a failed writer stops the ones after it.
' Each writer builds its path by cutting the last four characters off the drawing name and adding
' its own extension, deletes any old file, and records failures through TORTERIOMessaging; the
' messages of the run are then written to log files. The grid change handler keeps edited values
' within each CfgLine's maximum length.
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.Text
Imports TORTERIO.TORTERIOTools
Imports TORTERIO.TORTERIOAcadConn
Imports TORTERIO.Symbolica.SymbolicaAcad

Partial Public Class UC_SymbolicaELVONIAExport
    Inherits System.Windows.Forms.UserControl

    ' --Extension .csv

    Private Sub CMD_ExportStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_ExportStart.Click, CMD_ExportStart_PDF.Click
        ' -----------------------------------------------------------------
        ' --Data to CSV-File and
        ' --Data to TIFF-File
        ' -----------------------------------------------------------------
        ' -- Mode 0 All / 1 only PDF (DWM)
        Dim ExportMode As Integer = 0
        ' Both buttons share this handler. Only a sender named like the PDF button switches to
        ' mode 1; any other sender runs the full export.
        If CType(sender, System.Windows.Forms.Control).Name = CMD_ExportStart_PDF.Name Then
            ExportMode = 1
        End If
        ' Document event handling is switched off while the writers work, because they edit the
        ' drawing (explode blocks, change text styles). The saved state is restored after the
        ' nested checks, which every path reaches because none of them returns early.
        Dim backupEventsActive As Boolean = DocEvents.EventsActive
        DocEvents.EventsActive = False
        ' The last error ID before the run is kept so that the log export and the message window
        ' at the end cover only messages added by this click.
        Dim MessagesStartID As Long = TORTERIOMessaging.MessagesLastID(TORTERIOMessaging.MsgTypes.Err)

        ' The checks run outward to inward: grid object, connected document, non-empty name, .dwg
        ' name. Each failed check records its own error message and skips the export, but still
        ' reaches the event restore and the log writing below.
        If Me.PG_DwgProps.SelectedObject IsNot Nothing Then
            If TORTERIOAcConn.AcadDocument_Current IsNot Nothing Then
                If TORTERIOAcConn.AcadDocument_Current.Name IsNot Nothing AndAlso TORTERIOAcConn.AcadDocument_Current.Name.Length > 0 Then
                    ' The test ignores case. The writers rely on it because they cut exactly four
                    ' characters off the name, e.g. "C:\P\Plan.dwg" becomes "C:\P\Plan" plus the
                    ' new extension.
                    If TORTERIOAcConn.AcadDocument_Current.Name.ToUpper.EndsWith(".DWG") Then
                        Dim CurDocLock As Bricscad.ApplicationServices.DocumentLock = Nothing
                        Try
                            ' The lock is held across all writers and is released in the Finally
                            ' block, whether the export succeeds or throws.
                            CurDocLock = TORTERIOAcConn.AcadDocument_Current.LockDocument
                            ' The last item in the selected item's category must hold a non-empty
                            ' value. Any exception in this block, for example with no selected
                            ' item, ends in the Catch below with a message, and the lock is
                            ' still released.
                            If Me.PG_DwgProps.SelectedGridItem.Parent.GridItems.Item(Me.PG_DwgProps.SelectedGridItem.Parent.GridItems.Count - 1).Value.ToString.Length > 0 Then
                                ' The stored extents must have exactly four entries (upper bound
                                ' 3). Otherwise "DrawingExtents not defined" is recorded and no
                                ' file is written.
                                Dim DwgExtents() As Double = CType(PG_DwgProps.SelectedObject, DwgProps).LastDwgExtents
                                If DwgExtents IsNot Nothing AndAlso DwgExtents.GetUpperBound(0) = 3 Then

                                    ' PlotOK chains the writers. After the first failure, each
                                    ' later "PlotOK AndAlso ..." short-circuits, so that writer is
                                    ' not called but its "failed" message is still sent. The
                                    ' messages therefore show every step that did not produce a
                                    ' file.
                                    Dim PlotOK As Boolean = True

                                    ' Full mode writes in the order CSV, TIFF, COO, VER.
                                    If ExportMode = 0 Then
                                        ' export processing
                                        'CSV
                                        If PlotOK AndAlso ExportCSV() Then
                                            ' Success messages go to the CAD message line through
                                            ' AcSendMessage; failures are also recorded by the
                                            ' writers themselves in TORTERIOMessaging.
                                            TORTERIOAcConn.AcSendMessage(vbCrLf & Symbolica_UiMain.getResStr("CSV written"), True, False, True)
                                        Else
                                            PlotOK = False
                                            TORTERIOAcConn.AcSendMessage(vbCrLf & Symbolica_UiMain.getResStr("CSV-Out failed"), True, False, True)
                                        End If
                                        'TIFF
                                        If PlotOK AndAlso ExportTIFF() Then
                                            TORTERIOAcConn.AcSendMessage(vbCrLf & Symbolica_UiMain.getResStr("TIFF written"), True, False, True)
                                        Else
                                            PlotOK = False
                                            TORTERIOAcConn.AcSendMessage(vbCrLf & Symbolica_UiMain.getResStr("TIFF-Out failed"), True, False, True)
                                        End If
                                        'COO Txp
                                        If PlotOK AndAlso ExportCOO() Then
                                            TORTERIOAcConn.AcSendMessage(vbCrLf & Symbolica_UiMain.getResStr("COO/TXP written"), True, False, True)
                                        Else
                                            PlotOK = False
                                            TORTERIOAcConn.AcSendMessage(vbCrLf & Symbolica_UiMain.getResStr("COO/TXP-Out failed"), True, False, True)
                                        End If
                                        'VER
                                        If PlotOK AndAlso ExportVER() Then
                                            TORTERIOAcConn.AcSendMessage(vbCrLf & Symbolica_UiMain.getResStr("VER written"), True, False, True)
                                        Else
                                            PlotOK = False
                                            TORTERIOAcConn.AcSendMessage(vbCrLf & Symbolica_UiMain.getResStr("VER-Out failed"), True, False, True)
                                        End If
                                    Else
                                        ' PDF mode first updates the title block's attribute
                                        ' positions in its own transaction and commits only if a
                                        ' title block reference was found. With none found, the
                                        ' transaction is disposed uncommitted, which discards it.
                                        ' Any exception here is dropped, and the PDF/A step runs
                                        ' anyway.
                                        Dim tr As Teigha.DatabaseServices.Transaction = Nothing
                                        Try
                                            tr = TORTERIOAcConn.AcadDocument_Current.TransactionManager.StartTransaction
                                            'get TitelblockData (Initialisierung der Pos auf dem Blatt)
                                            Dim BlkRef As Teigha.DatabaseServices.BlockReference
                                            BlkRef = getTitleBlockRef(TORTERIOAcConn.AcadDocument_Current, tr)
                                            If BlkRef IsNot Nothing Then
                                                ' The attribute positions are updated before the
                                                ' PDF/A plot, so the plot uses the refreshed
                                                ' positions.
                                                TORTERIOAcTools.BlockRefUpdateAttPositions(tr, BlkRef)
                                                tr.Commit()
                                            End If
                                        Catch ex As Exception

                                        Finally
                                            If tr IsNot Nothing Then
                                                tr.Dispose()
                                                tr = Nothing
                                            End If
                                        End Try
                                        'PDFA
                                        If PlotOK AndAlso ExportPDFA(True) Then
                                            TORTERIOAcConn.AcSendMessage(vbCrLf & Symbolica_UiMain.getResStr("PDF/A written"), True, False, True)
                                        Else
                                            PlotOK = False
                                            TORTERIOAcConn.AcSendMessage(vbCrLf & Symbolica_UiMain.getResStr("PDF/A-Out failed"), True, False, True)
                                        End If
                                        'CSV
                                        If PlotOK AndAlso ExportCSV2() Then
                                            TORTERIOAcConn.AcSendMessage(vbCrLf & Symbolica_UiMain.getResStr("CSV written"), True, False, True)
                                        Else
                                            PlotOK = False
                                            TORTERIOAcConn.AcSendMessage(vbCrLf & Symbolica_UiMain.getResStr("CSV-Out failed"), True, False, True)
                                        End If
                                    End If

                                Else
                                    'ExtentsError
                                    TORTERIOMessaging.MessageAdd(Symbolica_UiMain.getResStr("DrawingExtents not defined"),
                                                            "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.CMD_ExportStart_Click", Nothing, TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                                End If
                            Else
                                ' The check above failed: the last item of the selected item's
                                ' category has an empty value.
                                TORTERIOMessaging.MessageAdd(Symbolica_UiMain.getResStr("ExportValues not defined"),
                                                                "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.CMD_ExportStart_Click___2", Nothing, TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                            End If
                        Catch ex As Exception
                            ' Any exception raised while locking or exporting lands here with the
                            ' exception attached to the message. One example is a missing selected
                            ' grid item, which the category check dereferences.
                            TORTERIOMessaging.MessageAdd(Symbolica_UiMain.getResStr("ExportValues not defined"),
                                                    "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.CMD_ExportStart_Click", ex, TORTERIOMessaging.MsgTypes.Err, False, Nothing)

                        Finally
                            ' Disposing the lock has its own Try, so an error while unlocking
                            ' cannot escape the handler. The variable is cleared either way.
                            If CurDocLock IsNot Nothing Then
                                Try
                                    CurDocLock.Dispose()
                                Catch ex As Exception

                                Finally
                                    CurDocLock = Nothing
                                End Try
                            End If
                        End Try

                    Else
                        ' Document is not dwg!!
                        TORTERIOMessaging.MessageAdd(Symbolica_UiMain.getResStr("Current document is not saved as .dwg"),
                                                "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.CMD_ExportStart_Click", Nothing, TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                    End If
                Else
                    ' Filename error / not set
                    TORTERIOMessaging.MessageAdd(Symbolica_UiMain.getResStr("DwgFilename missing"),
                                            "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.CMD_ExportStart_Click", Nothing, TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                End If
            Else
                ' No valid ActiveDocument Connection!!
                TORTERIOMessaging.MessageAdd(Symbolica_UiMain.getResStr("AcadDocument not connected, please restart AutoCAD"),
                                        "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.CMD_ExportStart_Click", Nothing, TORTERIOMessaging.MsgTypes.Err, False, Nothing)
            End If
        Else
            ' No DwgProps available 
            TORTERIOMessaging.MessageAdd(Symbolica_UiMain.getResStr("ExportValues not defined"),
                                    "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.CMD_ExportStart_Click", Nothing, TORTERIOMessaging.MsgTypes.Err, False, Nothing)
        End If

        ' Restores the event state saved at the start on every path, including failed checks and
        ' caught exceptions.
        DocEvents.EventsActive = backupEventsActive

        ' Only the document name is needed here, so the logs are written even when an earlier
        ' check failed.
        If TORTERIOAcConn.AcadDocument_Current IsNot Nothing AndAlso TORTERIOAcConn.AcadDocument_Current.Name IsNot Nothing Then
            ' The log names come from the drawing name with ".dwg" removed in three casings; e.g.
            ' "Plan.DWG" gives "Plan_ExportAll.log" and "Plan_ExportErr.log". Both calls pass the
            ' same start ID taken before the run.
            TORTERIOMessaging.exportMessages(TORTERIOAcConn.AcadDocument_Current.Name.Replace(".dwg", "").Replace(".Dwg", "").Replace(".DWG", "") & "_ExportAll.log",
                                        TORTERIOMessaging.MsgTypes.Data, False, False, True, MessagesStartID)
            TORTERIOMessaging.exportMessages(TORTERIOAcConn.AcadDocument_Current.Name.Replace(".dwg", "").Replace(".Dwg", "").Replace(".DWG", "") & "_ExportErr.log",
                                        TORTERIOMessaging.MsgTypes.Err, False, False, True, MessagesStartID)
        End If

        ' The message window opens only when this run added new error messages.
        If TORTERIOMessaging.MessagesLastID(TORTERIOMessaging.MsgTypes.Err) > MessagesStartID Then
            TORTERIOMessaging.MessagesShow(MessagesStartID, TORTERIOMessaging.MsgTypes.Err, Nothing, False, False)
        End If
        ' Hands the CAD command line back to its prompt after the messages sent during the export.
        TORTERIOAcConn.AcSendCommandPrompt()

    End Sub


    ''' <summary>
    ''' After a grid edit, the CfgLine of the selected grid item receives the new value. If
    ''' PropMaxLen is 0 or more and the text is longer, the user is warned and the value is cut;
    ''' e.g. PropMaxLen 5 and input "ABCDEFG" store "ABCDE". A negative PropMaxLen means no limit.
    ''' If no CfgLine is found, nothing is stored.
    ''' </summary>
    Private Sub PG_DwgProps_PropertyValueChanged(ByVal s As Object, ByVal e As PropertyValueChangedEventArgs) Handles PG_DwgProps.PropertyValueChanged
        Dim lastCFGline As CfgLine = getCfgLine(Me.PG_DwgProps.SelectedGridItem)
        If lastCFGline IsNot Nothing AndAlso
            lastCFGline.PropMaxLen >= 0 AndAlso
            e.ChangedItem.Value.ToString.Length > lastCFGline.PropMaxLen Then
            MsgBox(Symbolica_UiMain.getResStr("Length of valuestring to long, max:") & lastCFGline.PropMaxLen.ToString)
            ' Strings.Left keeps the first PropMaxLen characters, so the CfgLine holds at most the
            ' allowed length.
            lastCFGline.PropValue = Strings.Left(e.ChangedItem.Value.ToString, lastCFGline.PropMaxLen)
            ' The cut value is also written into the grid's DwgProps object under the edited
            ' property's name, so the object and the CfgLine hold the same text.
            CType(PG_DwgProps.SelectedObject, DwgProps)(PG_DwgProps.SelectedGridItem.PropertyDescriptor.Name) = lastCFGline.PropValue
        ElseIf lastCFGline IsNot Nothing Then
            lastCFGline.PropValue = e.ChangedItem.Value.ToString
        End If
    End Sub

    ''' <summary>
    ''' Finds the CfgLine in the selected DwgProps' CfgLineColl, keyed by the grid item's property
    ''' name. Any failure, such as no selected object, no property descriptor or a cast error,
    ''' yields Nothing, so callers only need a null check.
    ''' </summary>
    Private Function getCfgLine(ByRef GridItem As GridItem) As CfgLine
        getCfgLine = Nothing
        Try
            Dim TmpCfgLine As CfgLine = CType(CType(Me.PG_DwgProps.SelectedObject, DwgProps).CfgLineColl(GridItem.PropertyDescriptor.Name), CfgLine)
            If TmpCfgLine IsNot Nothing Then
                getCfgLine = TmpCfgLine
            End If
        Catch ex As Exception
            getCfgLine = Nothing
        End Try
    End Function

    Public Sub setOwnCombos(ByRef PalSet As Bricscad.Windows.PaletteSet)

    End Sub

    ''' <summary>
    ''' Disposes and clears pDS01 and pDS02 if they are set, then disposes the control unless it is
    ''' already disposed. A second call finds both fields empty and the control disposed, so it does
    ''' nothing.
    ''' </summary>
    Public Sub myFinalize()
        If pDS01 IsNot Nothing Then
            pDS01.Dispose()
            pDS01 = Nothing
        End If

        If pDS02 IsNot Nothing Then
            pDS02.Dispose()
            pDS02 = Nothing
        End If

        If Not Me.IsDisposed Then
            Me.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Builds one CSV line from every item in the selected item's grid category, in grid order,
    ''' skipping items whose label starts with "X". Each field is the trimmed result of
    ''' TORTERIO_StringPart with index 0 and separator "[[", followed by ";". A value that throws,
    ''' for example a Nothing value, gives an empty field, so the column count still matches. Labels
    ''' "Name", "XHidden", "Nr" therefore give two fields, such as "v1;v3;".
    ''' </summary>
    Private Function ExportCSV() As Boolean
        Const CsvHDelimiter As String = ";"

        ExportCSV = False
        Dim WorkingDocument As Bricscad.ApplicationServices.Document = Nothing

        Try

            WorkingDocument = TORTERIOAcConn.AcadDocument_Current

            ' The extension is cut blindly, which is only correct because the click handler
            ' already required a name ending in ".dwg".
            Dim FullExportFilename As String = Strings.Left(WorkingDocument.Name, WorkingDocument.Name.Length - 4) & CSVFileExtension
            Dim TextLine As String = ""
            For cnt As Integer = 0 To PG_DwgProps.SelectedGridItem.Parent.GridItems.Count - 1
                With PG_DwgProps.SelectedGridItem.Parent.GridItems.Item(cnt)
                    If Not .Label.StartsWith("X") Then
                        Try
                            TextLine &= Trim(TORTERIOString.TORTERIO_StringPart(.Value.ToString.Trim, 0, "[[")) & CsvHDelimiter
                        Catch ex As Exception
                            TextLine &= CsvHDelimiter
                        End Try
                    End If
                End With
            Next

            ' Every field ends with the delimiter, so a non-empty line always ends with ";". The
            ' test therefore rejects the case where nothing was collected, such as a category
            ' holding only X-labelled items, and records an error.
            If TextLine.Length > 0 AndAlso TextLine.EndsWith(CsvHDelimiter) Then
                ' The old file is deleted and the new one is written without appending, using
                ' CSVEncoding.
                If My.Computer.FileSystem.FileExists(FullExportFilename) Then
                    My.Computer.FileSystem.DeleteFile(FullExportFilename)
                End If
                My.Computer.FileSystem.WriteAllText(FullExportFilename, TextLine, False, CSVEncoding)
                ExportCSV = True
            Else
                TORTERIOMessaging.MessageAdd(Symbolica_UiMain.getResStr("Error creating CSV-File"),
                                        "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.ExportCSV___2", Nothing, TORTERIOMessaging.MsgTypes.Err, False, Nothing)
            End If

        Catch ex As Exception
            TORTERIOMessaging.MessageAdd(Symbolica_UiMain.getResStr("Error creating CSV-File"),
                                    "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.ExportCSV", ex, TORTERIOMessaging.MsgTypes.Err, False, Nothing)
        End Try
    End Function
    ''' <summary>
    ''' Hands the COM document, the paper format name, the scale, the lower-left and upper-right
    ''' extents, and the pixel size and scale from the selected DwgProps to
    ''' SymbolicaPlot.WriteTIFFFile. Its result becomes the return value.
    ''' </summary>
    Private Function ExportTIFF() As Boolean
        ExportTIFF = False

        Dim WorkingDocument As Bricscad.ApplicationServices.Document = Nothing
        Dim FullExportFilename As String

        Try

            WorkingDocument = TORTERIOAcConn.AcadDocument_Current
            FullExportFilename = Strings.Left(WorkingDocument.Name, WorkingDocument.Name.Length - 4) & TIFFFileExtension

            If FullExportFilename IsNot Nothing AndAlso FullExportFilename.Length > 0 Then
                ' The old TIFF is removed before plotting, so a failed plot does not leave a file
                ' from an earlier run under the same name.
                If My.Computer.FileSystem.FileExists(FullExportFilename) Then
                    My.Computer.FileSystem.DeleteFile(FullExportFilename)
                End If
                TORTERIOAcConn.AcSendMessage(Symbolica_UiMain.getResStr("Starting Tiff-Out"), False, False, True)

                ' The plot call takes the COM form of the document, obtained from the managed
                ' document here.
                Dim CadDocCOM As BricscadApp.IAcadDocument = TORTERIOAcadConn.AcadVersionSpecific.getAcadDocCOM(WorkingDocument, False)
                Dim PgP As DwgProps = CType(PG_DwgProps.SelectedObject, DwgProps)
                ExportTIFF = SymbolicaPlot.WriteTIFFFile(CadDocCOM, FullExportFilename, PgP.LastPaperFormatName,
                                           PgP.LastMassStab,
                                           PgP.LastExtentsLL(WorkingDocument.Database), PgP.LastExtentsUR(WorkingDocument.Database),
                                           PgP.LastPlotSizePixel, PgP.LastScaleToPixel)

            End If

        Catch ex As Exception
            TORTERIOMessaging.MessageAdd(Symbolica_UiMain.getResStr("Error creating TIFF-File"), "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.ExportTIFF", ex, TORTERIOMessaging.MsgTypes.Err, False, Nothing)
        End Try

    End Function

    ''' <summary>
    ''' Collects the C00 blocks and the text objects on LastCOOTextLayer, then passes them to
    ''' getTranslatedAttStringsCOO together with a start point and the pixel size and scale. A
    ''' Nothing result counts as failure and writes no file.
    ''' </summary>
    Private Function ExportCOO() As Boolean
        ExportCOO = False

        Dim WorkingDocument As Bricscad.ApplicationServices.Document = Nothing
        Dim FullExportFilename As String

        Try

            WorkingDocument = TORTERIOAcConn.AcadDocument_Current
            FullExportFilename = Strings.Left(WorkingDocument.Name, WorkingDocument.Name.Length - 4) & COOFileExtension

            If My.Computer.FileSystem.FileExists(FullExportFilename) Then
                My.Computer.FileSystem.DeleteFile(FullExportFilename)
            End If

            Dim COOBlocks As Teigha.DatabaseServices.ObjectIdCollection = ELVONIAAttributeTranslate.getC00Blocks()
            Dim COOTextObjs As Teigha.DatabaseServices.ObjectIdCollection = ELVONIAAttributeTranslate.getC00TextObjs(CType(PG_DwgProps.SelectedObject, DwgProps).LastCOOTextLayer, False)

            ' The start point is the lower-left corner of the stored extents, at Z 0.
            Dim StartPt As Teigha.Geometry.Point3d = New Teigha.Geometry.Point3d((CType(PG_DwgProps.SelectedObject, DwgProps).LastExtentsLL(WorkingDocument.Database))(0),
                                                                                 (CType(PG_DwgProps.SelectedObject, DwgProps).LastExtentsLL(WorkingDocument.Database))(1), 0)
            Dim COO_Str As String = ELVONIAAttributeTranslate.getTranslatedAttStringsCOO(COOBlocks, COOTextObjs, StartPt,
                                                                                    CType(PG_DwgProps.SelectedObject, DwgProps).LastPlotSizePixel,
                                                                                    CType(PG_DwgProps.SelectedObject, DwgProps).LastScaleToPixel)
            If COO_Str IsNot Nothing Then
                ' An empty result is written as the text "none", so the file exists with content
                ' and the export still counts as successful.
                If COO_Str.Length = 0 Then COO_Str = "none"
                My.Computer.FileSystem.WriteAllText(FullExportFilename, COO_Str, False, CSVEncoding)
                ExportCOO = True
            End If

        Catch ex As Exception
            TORTERIOMessaging.MessageAdd(Symbolica_UiMain.getResStr("Error creating COO-File"),
                                    "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.ExportCOO", ex, TORTERIOMessaging.MsgTypes.Err, False, Nothing)
        End Try


    End Function
    ''' <summary>
    ''' Writes six lines of the form "extension,program,Vversion". The .dwg, .shx and .pc3 lines use
    ''' the CAD application's name and its ACADVER variable. The .tif, .csv and .ver lines use this
    ''' assembly's product name and its major.minor.build, e.g. version 2.3.41 gives ",V2.3.41".
    ''' </summary>
    Private Function ExportVER() As Boolean
        ExportVER = False
        Dim WorkingDocument As Bricscad.ApplicationServices.Document = Nothing
        Dim FullExportFilename As String

        Try

            WorkingDocument = TORTERIOAcConn.AcadDocument_Current
            FullExportFilename = Strings.Left(WorkingDocument.Name, WorkingDocument.Name.Length - 4) & VERFileExtension

            If My.Computer.FileSystem.FileExists(FullExportFilename) Then
                My.Computer.FileSystem.DeleteFile(FullExportFilename)
            End If

            Dim OutputString As String = ""
            ' ACADVER is read from the connected COM document, once for each of the three CAD
            ' lines.
            OutputString &= ".dwg," & TORTERIOAcConn.AcadAppCOM.Name & ",V" & TORTERIOAcConn.AcadDocCOM.GetVariable("ACADVER").ToString & vbCrLf
            OutputString &= ".shx," & TORTERIOAcConn.AcadAppCOM.Name & ",V" & TORTERIOAcConn.AcadDocCOM.GetVariable("ACADVER").ToString & vbCrLf
            OutputString &= ".pc3," & TORTERIOAcConn.AcadAppCOM.Name & ",V" & TORTERIOAcConn.AcadDocCOM.GetVariable("ACADVER").ToString & vbCrLf
            OutputString &= ".tif," & My.Application.Info.ProductName &
                                        ",V" &
                                            My.Application.Info.Version.Major.ToString & "." &
                                            My.Application.Info.Version.Minor.ToString & "." &
                                            My.Application.Info.Version.Build.ToString & vbCrLf
            OutputString &= ".csv," & My.Application.Info.ProductName &
                                        ",V" &
                                            My.Application.Info.Version.Major.ToString & "." &
                                            My.Application.Info.Version.Minor.ToString & "." &
                                            My.Application.Info.Version.Build.ToString & vbCrLf
            OutputString &= ".ver," & My.Application.Info.ProductName &
                                        ",V" &
                                            My.Application.Info.Version.Major.ToString & "." &
                                            My.Application.Info.Version.Minor.ToString & "." &
                                            My.Application.Info.Version.Build.ToString & vbCrLf
            ' The text is written in one call without appending, so the file holds exactly these
            ' six lines.
            My.Computer.FileSystem.WriteAllText(FullExportFilename, OutputString, False, CSVEncoding)
            ExportVER = True
        Catch ex As Exception
            TORTERIOMessaging.MessageAdd(Symbolica_UiMain.getResStr("Error creating VER-File"),
                                    "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.ExportVER", ex, TORTERIOMessaging.MsgTypes.Err, False, Nothing)
        End Try


    End Function
    ''' <summary>
    ''' Scans the selected item's category for the first label equal to ValName, ignoring case, and
    ''' returns its trimmed value. It returns "" when there is no selection or parent, no label
    ''' matches, or the value cannot be read.
    ''' </summary>
    Private Function getGridItem(ByVal ValName As String) As String
        '        -- Auslieferung des Wertes eines Propertiesgrid-Items als String
        '        -- für Createsection und Exportsection
        '        -- (ValNameFactor,ValNameFormat,ValNamePageSize,ValNamePlotQuality)
        getGridItem = ""
        If Me.PG_DwgProps.SelectedGridItem IsNot Nothing AndAlso
           Me.PG_DwgProps.SelectedGridItem.Parent IsNot Nothing Then
            For cnt As Integer = 0 To Me.PG_DwgProps.SelectedGridItem.Parent.GridItems.Count - 1
                With Me.PG_DwgProps.SelectedGridItem.Parent.GridItems(cnt)
                    If .Label.ToUpper = ValName.ToUpper Then
                        Try
                            getGridItem = .Value.ToString.Trim
                        Catch ex As Exception
                            getGridItem = ""
                        End Try
                        Exit For
                    End If
                End With
            Next
        End If
    End Function

    ''' <summary>
    ''' Inside an undo mark, this explodes block references and changes text styles and width
    ''' factors. It then checks that the extents divided by the scale fit the sheet size named by
    ''' the last character of LastPaperFormatName, and plots with WritePDFAFile. The Finally block
    ''' ends the mark and sends "_undo 1", so the drawing edits made for the plot are rolled back
    ''' after the file is written or the step fails.
    ''' </summary>
    Private Function ExportPDFA(ByVal StartedManually As Boolean) As Boolean
        ExportPDFA = False

        Dim WorkingDocument As Bricscad.ApplicationServices.Document = Nothing
        Dim FullExportFilename As String
        Dim UndoWaseSet As Boolean = False
        Try
            WorkingDocument = TORTERIOAcConn.AcadDocument_Current
            ' The zoom here and the getDwgPropsNext call below run only when the export is not
            ' started manually; the export button passes True.
            If Not StartedManually Then
                CType(TORTERIOAcadConn.AcadVersionSpecific.getAcadDocCOM(WorkingDocument, False), BricscadApp.IAcadDocument).Application.ZoomExtents()
            End If

            FullExportFilename = Strings.Left(WorkingDocument.Name, WorkingDocument.Name.Length - 4) & PDFAFileExtension

            If FullExportFilename IsNot Nothing AndAlso FullExportFilename.Length > 0 Then
                If My.Computer.FileSystem.FileExists(FullExportFilename) Then
                    My.Computer.FileSystem.DeleteFile(FullExportFilename)
                End If
                TORTERIOAcConn.AcSendMessage(Symbolica_UiMain.getResStr("Starting PDF/A-Out"), False, False, True)

                If Not StartedManually Then
                    getDwgPropsNext(False)
                End If


                ' The mark is set before the first edit. UndoWaseSet records it, so the undo in
                ' Finally is sent only when the mark exists, and an exception before this point
                ' undoes nothing.
                CType(TORTERIOAcadConn.AcadVersionSpecific.getAcadDocCOM(WorkingDocument, False), BricscadApp.IAcadDocument).StartUndoMark()
                UndoWaseSet = True

                ' --explodes all blockreferences an layout
                explodeBlockRefs(WorkingDocument, True)

                ' --changeTextstyles to ttf
                If changeTextStylesToTTF(WorkingDocument) = False Then
                    TORTERIOMessaging.MessageAdd(Symbolica_UiMain.getResStr("Error changing TextStyles to TTF"),
                                    "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.ExportPDFA", Nothing, TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                End If
                ' --changeTextWidths
                If changeTextWidthFactors(WorkingDocument) = False Then
                    TORTERIOMessaging.MessageAdd(Symbolica_UiMain.getResStr("Error changing TextWidthFactors"),
                                    "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.ExportPDFA", Nothing, TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                End If

                Dim PgP As DwgProps = CType(PG_DwgProps.SelectedObject, DwgProps)
                Dim PlotStamp As String = PgP.LastPaperFormatName
                Dim PlotMassStab As Double = PgP.LastMassStab

                Dim ExtentsLL() As Double = CType(PG_DwgProps.SelectedObject, DwgProps).LastExtentsLL(WorkingDocument.Database)
                Dim ExtentsUR() As Double = CType(PG_DwgProps.SelectedObject, DwgProps).LastExtentsUR(WorkingDocument.Database)
                Dim LastPlotSizePix() As Double = CType(PG_DwgProps.SelectedObject, DwgProps).LastPlotSizePixel
                Dim LastScaleToPix As Double = CType(PG_DwgProps.SelectedObject, DwgProps).LastScaleToPixel
                ' Sheet size equals extent span divided by the absolute scale. For example,
                ' extents 0..59400 by 0..42000 at scale 100 give 594 x 420. That is within 10 of
                ' A2 landscape and passes only if the format name ends in "2". A scale of 0 gives
                ' infinite sizes, so no format matches.
                Dim testedWidth As Double = System.Math.Abs(ExtentsUR(0) - ExtentsLL(0)) / System.Math.Abs(PlotMassStab)
                Dim testedHeigth As Double = System.Math.Abs(ExtentsUR(1) - ExtentsLL(1)) / System.Math.Abs(PlotMassStab)
                Dim Toleranz As Double = 10
                Dim PlotOK As Boolean = False

                'A0   1189x841 / 841x1189
                'A1   841x594 / 594x841
                'A2   594x420 / 420x594
                'A3   420x297 / 297x420
                'A4   297x210 / 210x297
                If Not PlotOK AndAlso Math.Abs(testedWidth - 1189) < Toleranz AndAlso Math.Abs(testedHeigth - 841) < Toleranz AndAlso PlotStamp.EndsWith("0") Then PlotOK = True
                If Not PlotOK AndAlso Math.Abs(testedWidth - 841) < Toleranz AndAlso Math.Abs(testedHeigth - 1189) < Toleranz AndAlso PlotStamp.EndsWith("0") Then PlotOK = True
                If Not PlotOK AndAlso Math.Abs(testedWidth - 841) < Toleranz AndAlso Math.Abs(testedHeigth - 594) < Toleranz AndAlso PlotStamp.EndsWith("1") Then PlotOK = True
                If Not PlotOK AndAlso Math.Abs(testedWidth - 594) < Toleranz AndAlso Math.Abs(testedHeigth - 841) < Toleranz AndAlso PlotStamp.EndsWith("1") Then PlotOK = True
                If Not PlotOK AndAlso Math.Abs(testedWidth - 594) < Toleranz AndAlso Math.Abs(testedHeigth - 420) < Toleranz AndAlso PlotStamp.EndsWith("2") Then PlotOK = True
                If Not PlotOK AndAlso Math.Abs(testedWidth - 420) < Toleranz AndAlso Math.Abs(testedHeigth - 594) < Toleranz AndAlso PlotStamp.EndsWith("2") Then PlotOK = True
                If Not PlotOK AndAlso Math.Abs(testedWidth - 420) < Toleranz AndAlso Math.Abs(testedHeigth - 297) < Toleranz AndAlso PlotStamp.EndsWith("3") Then PlotOK = True
                If Not PlotOK AndAlso Math.Abs(testedWidth - 297) < Toleranz AndAlso Math.Abs(testedHeigth - 420) < Toleranz AndAlso PlotStamp.EndsWith("3") Then PlotOK = True
                If Not PlotOK AndAlso Math.Abs(testedWidth - 297) < Toleranz AndAlso Math.Abs(testedHeigth - 210) < Toleranz AndAlso PlotStamp.EndsWith("4") Then PlotOK = True
                If Not PlotOK AndAlso Math.Abs(testedWidth - 210) < Toleranz AndAlso Math.Abs(testedHeigth - 297) < Toleranz AndAlso PlotStamp.EndsWith("4") Then PlotOK = True
                ' 594 x 297
                If Not PlotOK AndAlso Math.Abs(testedWidth - 594) < Toleranz AndAlso Math.Abs(testedHeigth - 297) < Toleranz AndAlso PlotStamp.EndsWith("7") Then PlotOK = True
                If Not PlotOK AndAlso Math.Abs(testedWidth - 297) < Toleranz AndAlso Math.Abs(testedHeigth - 594) < Toleranz AndAlso PlotStamp.EndsWith("7") Then PlotOK = True
                If Not PlotOK AndAlso Math.Abs(testedWidth - 1400) < Toleranz AndAlso Math.Abs(testedHeigth - 841) < Toleranz AndAlso PlotStamp.EndsWith("6") Then PlotOK = True
                If Not PlotOK AndAlso Math.Abs(testedWidth - 841) < Toleranz AndAlso Math.Abs(testedHeigth - 1400) < Toleranz AndAlso PlotStamp.EndsWith("6") Then PlotOK = True
                ' hoehenstufung DIN A5 
                If Not PlotOK Then
                    If (testedWidth > 594 AndAlso testedHeigth > 297) AndAlso (PlotStamp.EndsWith("7") OrElse PlotStamp.EndsWith("6") OrElse PlotStamp.EndsWith("5")) Then
                        PlotOK = True
                        PlotStamp = "DIN A6"
                        ' If the Plot is to large, no  MassStab 
                        If testedWidth > 1400 OrElse testedHeigth > 841 Then PlotMassStab = -99999
                    End If
                End If
                ' Without a size match, only "Invalid PageFormat" is recorded, and the return
                ' value stays False.
                If PlotOK Then
                    ExportPDFA = SymbolicaPlot.WritePDFAFile(TORTERIOAcadConn.AcadVersionSpecific.getAcadDocCOM(WorkingDocument, False),
                                               FullExportFilename, PlotStamp, PlotMassStab,
                                               ExtentsLL, ExtentsUR, LastPlotSizePix, LastScaleToPix)
                Else
                    TORTERIOMessaging.MessageAdd(Symbolica_UiMain.getResStr("Invalid PageFormat"),
                                            "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.ExportPDFA", Nothing, TORTERIOMessaging.MsgTypes.Err, False, Nothing)

                End If
            End If

        Catch ex As Exception
            TORTERIOMessaging.MessageAdd(Symbolica_UiMain.getResStr("Error creating PDF-File"),
                                    "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.ExportPDFA", ex, TORTERIOMessaging.MsgTypes.Err, False, Nothing)
        Finally
            ' This runs after success and after an exception, so the exploded blocks and changed
            ' text styles do not stay in the drawing once the mark was set.
            If WorkingDocument IsNot Nothing AndAlso UndoWaseSet Then
                CType(TORTERIOAcadConn.AcadVersionSpecific.getAcadDocCOM(WorkingDocument, False), BricscadApp.IAcadDocument).EndUndoMark()
                TORTERIOAcConn.AcSendCommand("_undo" & vbCr & "1" & vbCr)
            End If
        End Try
    End Function

End Class
