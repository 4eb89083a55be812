' Exports drawings as PDF and CSV files and writes this run's messages to log files named after
' the current document. ExportDms exports the current drawing while holding a document lock.
' ExportDmsBRICS handles a list of drawings in order. It opens each one, fixes its texts with
' doTextCorrection, exports CSV and saves it. It then attaches every drawing as an xref into a
' combined document, each on its own layout copied from a format template and scaled from
' title-block attributes. Finally it saves that document and publishes the collected layouts
' through ExportDmsViaPublish. importPageSetup separately copies a named layout from one DWG file
' into a TEMP layout of another.
Imports BC = Bricscad.ApplicationServices
Imports TORTERIO.TORTERIOAcadConn
Imports TORTERIO.Symbolica.SymbolicaAcad

Partial Public Class UC_SymbolicaELVONIAExport
    Inherits UserControl

    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////
#Region "Export - DMS"
    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////

    ''' <summary>Export von PDF/A und CSV von diesem Drawing.
    ''' </summary>
    Public Function ExportDms(ByVal CSVOnly As Boolean) As Boolean
        ensureConfigVersions()

        ' Taken before any export work starts, so the two log exports at the end can be given the
        ' message ID from which this run's messages begin.
        Dim lastID As Long = TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOTools.TORTERIOMessaging.MsgTypes.All)
        Dim Stat As Boolean = True

        'Lock document
        Dim docLock As Bricscad.ApplicationServices.DocumentLock = Nothing

        Try
            ' The lock is held for the whole PDF/A and CSV export and is released in the Finally
            ' block, even when an export throws.
            docLock = TORTERIOAcConn.AcadDocument_Current.LockDocument

            ' With CSVOnly = True the PDF/A step is skipped and only the CSV export runs.
            If CSVOnly = False Then

                'Export PDF/A
                If Stat AndAlso ExportPDFA(False) Then
                    TORTERIOAcConn.AcSendMessage(vbCrLf & Symbolica_UiMain.getResStr("PDF/A written"), True, False, True)
                Else
                    Stat = False
                    TORTERIOAcConn.AcSendMessage(vbCrLf & Symbolica_UiMain.getResStr("PDF/A-Out failed"), True, False, True)
                End If

            End If

            'Export CSV
            If Stat AndAlso ExportCSV2() Then
                TORTERIOAcConn.AcSendMessage(vbCrLf & Symbolica_UiMain.getResStr("CSV written"), True, False, True)
            Else
                ' This branch runs both when ExportCSV2 returns False and when a failed PDF/A step
                ' has already set Stat to False. In the second case ExportCSV2 is not called, but
                ' "CSV-Out failed" is still reported.
                Stat = False
                TORTERIOAcConn.AcSendMessage(vbCrLf & Symbolica_UiMain.getResStr("CSV-Out failed"), True, False, True)
            End If

        Catch ex As Exception
            ' Any exception ends the export with False. The lock is still released below, and the
            ' logs are still written after the Try block.
            TORTERIOTools.TORTERIOMessaging.MessageAdd2("Unknown Error during 'ExportDms'", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
            Stat = False
        Finally
            'Unlock document
            If docLock IsNot Nothing Then
                docLock.Dispose()
                docLock = Nothing
            End If
        End Try


        ' Both log names come from the document name with ".dwg" removed in any of three casings,
        ' so "Plan.DWG" gives "Plan_ExportAll.log". This log takes All minus DebugInfo.
        TORTERIOTools.TORTERIOMessaging.exportMessages(TORTERIOAcConn.AcadDocument_Current.Name.Replace(".dwg", "").Replace(".Dwg", "").Replace(".DWG", "") & "_ExportAll.log", TORTERIOTools.TORTERIOMessaging.MsgTypes.All - TORTERIOTools.TORTERIOMessaging.MsgTypes.DebugInfo, False, False, True, lastID)
        ' The error log takes only the Warning plus Err message types, starting from the same
        ' lastID.
        TORTERIOTools.TORTERIOMessaging.exportMessages(TORTERIOAcConn.AcadDocument_Current.Name.Replace(".dwg", "").Replace(".Dwg", "").Replace(".DWG", "") & "_ExportErr.log", TORTERIOTools.TORTERIOMessaging.MsgTypes.Warning + TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, False, True, lastID)

        Return Stat

    End Function

    ''' <summary>Export von PDF/A, CSV,  von verschiedenen Drawings.
    ''' </summary>
    ''' <param name="DwgNames">Liste von Dwg-Pfaden, welche zusmmegefasst werden sollen.</param>
    ''' <remarks>Schritte:
    ''' 1) jeden Dwg der Liste in ModelSpace exportneuen Dwg
    ''' 2) für jeden Dwg wird eine Layout mit passendem FormatNamen erstellt
    ''' </remarks>
    Public Function ExportDmsBRICS(ByVal DwgNames As List(Of String)) As Boolean
        ensureConfigVersions()

        Dim lastID As Long = TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOTools.TORTERIOMessaging.MsgTypes.All)
        Dim Stat As Boolean = True

        Dim docLock As Bricscad.ApplicationServices.DocumentLock = Nothing
        ' Declared outside the Try so the Finally block can dispose a transaction left open when
        ' an exception interrupts the layout building.
        Dim TrAct As Teigha.DatabaseServices.Transaction = Nothing

        Try
            'Open each drawing and export CSV
            For Each DwgName As String In DwgNames.ToArray

                ' Each drawing gets its own Try block, so an exception in one file is logged
                ' without reaching the outer handler.
                Try
                    Dim AcadDoc_Tmp As Bricscad.ApplicationServices.Document = BC.Application.DocumentManager.Open(DwgName)
                    ' Stat is overwritten for every file, so the result of an earlier file does
                    ' not carry over. A False result from text correction skips that file's CSV
                    ' export.
                    Stat = doTextCorrection(AcadDoc_Tmp)

                    'Export CSV
                    If Stat Then Stat = ExportCSV2()

                    ' The file is saved back under its own path whether or not the CSV export
                    ' succeeded.
                    AcadDoc_Tmp.CloseAndSave(DwgName)

                Catch ex As Exception
                    ' An exception leaves Stat as it was before it was thrown. If that value is
                    ' True, the loop goes on with the next drawing.
                    TORTERIOTools.TORTERIOMessaging.MessageAdd2("Error creating CSV for file '" & DwgName & "' during 'ExportDms'.", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
                End Try

                ' The first file whose correction or CSV export returns False stops the loop, and
                ' no combined document is built.
                If Stat = False Then Exit For
            Next

            ' This point is reached only when every drawing passed text correction and CSV export.
            If Stat Then


                Dim AcadDoc_Current As Bricscad.ApplicationServices.Document = TORTERIOAcConn.AcadDocument_Current

                ' The template path is built from the configured application folder. Its presence
                ' alone decides which branch receives the layouts.
                Dim DefaultTemplateFn As String = My.Computer.FileSystem.CombinePath(My.Settings.TORTERIOAcadAppsPath, "Symbols\ELVONIA\TITLE_and_BORDERS\DefaultTemplateMM.dwg")
                Dim activeDB As Teigha.DatabaseServices.Database

                ' With the template, a new document made from it receives the layouts.
                ' Otherwise they go into the current document, whose Insunits is set to
                ' millimetres.
                If My.Computer.FileSystem.FileExists(DefaultTemplateFn) Then

                    ' The new document created from the template replaces the reference to the
                    ' current document, so the locking, saving and closing below all act on it.
                    AcadDoc_Current = BC.Application.DocumentManager.Add(DefaultTemplateFn)

                    docLock = AcadDoc_Current.LockDocument()
                    activeDB = AcadDoc_Current.Database

                    TrAct = activeDB.TransactionManager.StartTransaction()

                Else

                    docLock = AcadDoc_Current.LockDocument

                    activeDB = AcadDoc_Current.Database
                    TrAct = activeDB.TransactionManager.StartTransaction()
                    AcadDoc_Current.Database.Insunits = Teigha.DatabaseServices.UnitsValue.Millimeters

                End If

                'Import each layout from dwgs into DefaultTemplate
                Dim XRefLayoutNames As New List(Of String)
                ' The loop runs over the same list again, now attaching each DWG as an xref into
                ' activeDB.
                For Each DwgName As String In DwgNames.ToArray

                    ' Commas are replaced because the name is used both as the xref block name and
                    ' as the layout name. For example, "A,B_01.dwg" gives "A_B_01".
                    Dim layoutName As String = getLayoutName(DwgNames.ToArray, DwgName).Replace(",", "_")
                    ' When AttachXref returns a null ID, that drawing gets no layout and is left
                    ' out of the published sheets.
                    Dim xRefId As Teigha.DatabaseServices.ObjectId = activeDB.AttachXref(DwgName, layoutName)

                    If Not xRefId.IsNull Then

                        Dim xRefBlDef As Teigha.DatabaseServices.BlockTableRecord = TrAct.GetObject(xRefId, Teigha.DatabaseServices.OpenMode.ForRead)
                        ' The extents come from the xref database's header values and are used
                        ' only to place the reference.
                        Dim xRefExt As Teigha.DatabaseServices.Extents3d = getXRefExtents(TrAct, xRefBlDef)
                        Dim FormatName As String = getFormatName(TrAct, xRefBlDef)
                        If String.IsNullOrWhiteSpace(FormatName) Then
                            TORTERIOTools.TORTERIOMessaging.MessageAdd2("Unknown Paper-Format value in title-block of dwg '" & DwgName & "' during 'ExportDms', used A0", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
                            ' A missing or blank format falls back to "0", which
                            ' importLayoutFromTemplate turns into the template layout name "A0q".
                            FormatName = "0"
                        End If
                        ' A drawing scale of 1:50 returns 50 here.
                        Dim LayoutScale As Double = getScale(TrAct, xRefBlDef)

                        ' The new layout takes its paper settings from the template layout that
                        ' matches the title-block format.
                        Dim layoutId As Teigha.DatabaseServices.ObjectId = importLayoutFromTemplate(TrAct, activeDB, FormatName, layoutName)
                        Dim layout As Teigha.DatabaseServices.Layout = TrAct.GetObject(layoutId, Teigha.DatabaseServices.OpenMode.ForWrite)

                        Teigha.DatabaseServices.LayoutManager.Current.CurrentLayout = layoutName
                        ' The minimum extents point is negated. For example, Extmin (100, 50)
                        ' gives the insertion point (-100, -50). At scale 1, with a base point of
                        ' 0,0, this puts the drawing's lower-left corner on the paper origin.
                        Dim layoutPoint3d As New Teigha.Geometry.Point3d(-1 * xRefExt.MinPoint.X, -1 * xRefExt.MinPoint.Y, 0.0)
                        Using blkRef As New Teigha.DatabaseServices.BlockReference(layoutPoint3d, xRefId)

                            ' Model units are shrunk to paper size by the inverse of the drawing
                            ' scale. For example, a scale of 50 gives scale factors of 0.02 on all
                            ' three axes.
                            blkRef.ScaleFactors = New Teigha.Geometry.Scale3d(1 / LayoutScale)
                            Dim btr_LayoutBlDef As Teigha.DatabaseServices.BlockTableRecord = TrAct.GetObject(layout.BlockTableRecordId, Teigha.DatabaseServices.OpenMode.ForWrite)
                            btr_LayoutBlDef.AppendEntity(blkRef)

                            ' The reference is registered with the open transaction, which takes
                            ' care of it until Commit.
                            TrAct.AddNewlyCreatedDBObject(blkRef, True)

                        End Using

                        ' Only layouts that received an xref are collected, and these names decide
                        ' which sheets the publish step prints.
                        XRefLayoutNames.Add(layoutName)
                    End If


                Next

                If Stat Then
                    Try
                        ' The commit must come before SaveAs, or the layouts and references would
                        ' not be part of the saved database. Setting the transaction to Nothing
                        ' stops the Finally block from disposing it a second time.
                        TrAct.Commit()
                        TrAct.Dispose()
                        TrAct = Nothing

                        ' The lock is released before the save and publish steps, and setting it
                        ' to Nothing keeps the Finally block from disposing it again.
                        docLock.Dispose()
                        docLock = Nothing
                    Catch ex As Exception
                        TORTERIOTools.TORTERIOMessaging.MessageAdd2("Error applying layouts to document", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
                        Stat = False
                    End Try
                End If

                If Stat Then
                    'Save combined document
                    Try
                        ' The combined file name is derived from the first drawing in the list
                        ' only.
                        Dim DmsDwgFn As String = getFileName(DwgNames.ToArray)

                        ' An existing file with the target name is deleted first, so SaveAs writes
                        ' a new file in its place.
                        If My.Computer.FileSystem.FileExists(DmsDwgFn) Then My.Computer.FileSystem.DeleteFile(DmsDwgFn)

                        AcadDoc_Current.Database.SaveAs(DmsDwgFn, Teigha.DatabaseServices.DwgVersion.Current)
                    Catch ex As Exception
                        TORTERIOTools.TORTERIOMessaging.MessageAdd2("Error applying layouts to document", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
                        Stat = False
                    End Try
                End If

                'Export PDF/A
                If Stat Then
                    ' ExportDmsViaPublish publishes from whatever document is MdiActiveDocument at
                    ' this moment and takes its output names from that document's file name.
                    Stat = ExportDmsViaPublish(XRefLayoutNames.ToArray)
                End If

                ' The document that received the layouts is closed without saving again, since
                ' SaveAs has already written its content. This happens whether or not the publish
                ' step succeeded.
                AcadDoc_Current.CloseAndDiscard()
                ' An empty document is opened so that a document stays open after the combined one
                ' is closed.
                Bricscad.ApplicationServices.Application.DocumentManager.Add("")

            End If

        Catch ex As Exception
            TORTERIOTools.TORTERIOMessaging.MessageAdd2("Unknown Error adding DWG(s) as XRef in Layout(s)", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
            Stat = False
        Finally
            ' These only run when an exception skipped the explicit Commit/Dispose block above. An
            ' uncommitted transaction is disposed without its changes.
            If TrAct IsNot Nothing Then
                TrAct.Dispose()
                TrAct = Nothing
            End If

            If docLock IsNot Nothing Then
                docLock.Dispose()
                docLock = Nothing
            End If
        End Try

        ' AcadDocument_Current here is whatever document is current after the blank one was added,
        ' so the log names follow that document, not the input drawings.
        TORTERIOTools.TORTERIOMessaging.exportMessages(TORTERIOAcConn.AcadDocument_Current.Name.Replace(".dwg", "").Replace(".Dwg", "").Replace(".DWG", "") & "_ExportAll.log", TORTERIOTools.TORTERIOMessaging.MsgTypes.All - TORTERIOTools.TORTERIOMessaging.MsgTypes.DebugInfo, False, False, True, lastID)
        TORTERIOTools.TORTERIOMessaging.exportMessages(TORTERIOAcConn.AcadDocument_Current.Name.Replace(".dwg", "").Replace(".Dwg", "").Replace(".DWG", "") & "_ExportErr.log", TORTERIOTools.TORTERIOMessaging.MsgTypes.Warning + TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, False, True, lastID)

        Return Stat

    End Function

    ''' <summary>
    ''' Prepares an opened drawing's texts before its CSV export. It returns False only when an
    ''' exception is thrown; failures of the style or width-factor changes are just logged.
    ''' </summary>
    Private Function doTextCorrection(ByRef AcadDoc As Bricscad.ApplicationServices.Document) As Boolean

        Dim Stat As Boolean = True

        'Lock document
        Dim docLock As Bricscad.ApplicationServices.DocumentLock = Nothing

        Try

            ' The drawing's own lock must be held while its block references and text styles are
            ' changed.
            docLock = AcadDoc.LockDocument

            'Explode all block refs that contains 'DBTEXT'
            explodeBlockRefs(AcadDoc, True)

            'Change all textstyles to a truetype font
            If Not changeTextStylesToTTF(AcadDoc) Then
                ' A False result here only adds a message and does not change Stat.
                TORTERIOTools.TORTERIOMessaging.MessageAdd(Symbolica_UiMain.getResStr("Error changing TextStyles to TTF"), "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.ExportPDFA", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
            End If

            'Change all TextWidthFactors = 1.0 to 0.8
            If Not changeTextWidthFactors(AcadDoc) Then
                TORTERIOTools.TORTERIOMessaging.MessageAdd(Symbolica_UiMain.getResStr("Error changing TextWidthFactors"), "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.ExportPDFA", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
            End If

        Catch ex As Exception
            ' The message uses the database file name, so it identifies the opened drawing rather
            ' than the active one.
            TORTERIOTools.TORTERIOMessaging.MessageAdd2("Error preparing font inside file '" & AcadDoc.Database.Filename & "'.", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
            Stat = False
        Finally
            'Unlock document
            If docLock IsNot Nothing Then
                docLock.Dispose()
                docLock = Nothing
            End If
        End Try

        Return Stat

    End Function

    ''' <summary>
    ''' Builds the layout name from the file name alone; tFileNames is not used.
    ''' </summary>
    Private Function getLayoutName(ByVal tFileNames() As String, ByVal CurrentFileName As String) As String

        Dim baseName As String = My.Computer.FileSystem.GetFileInfo(CurrentFileName).Name.ToUpper.Replace(".DWG", "")
        Dim nameParts() As String = baseName.Split("_")
        ReDim Preserve nameParts(nameParts.GetLength(0) - 1)
        ' Splitting on "_" and joining again keeps every part, so "Pump_Station_01.dwg" becomes
        ' "PUMP_STATION_01".
        Dim retVal As String = Join(nameParts, "_")


        Return retVal

    End Function

    ''' <summary>
    ''' Derives the combined DWG path from the first entry of tFileNames and puts it in that file's
    ''' folder.
    ''' </summary>
    Private Function getFileName(ByVal tFileNames() As String) As String

        Dim fileName As String = tFileNames(0)

        Dim dwgPath As String = My.Computer.FileSystem.GetFileInfo(fileName).DirectoryName
        Dim dwgFileName = My.Computer.FileSystem.GetFileInfo(fileName).Name.ToUpper.Replace(".DWG", "")
        ' The prefix comes from the upper-case base name, with "-" passed as the separator.
        Dim dwgPrefix = TORTERIOTools.TORTERIOString.TORTERIO_StringPart(dwgFileName, 0, "-")

        ' Mid starts two characters after the prefix length, which drops the prefix and the next
        ' character. For example, a 2-character prefix makes the rest start at character 4.
        Dim restDwgFileName As String = Mid(dwgFileName, dwgPrefix.Length + 2)
        Dim restDwgFileNameParts() As String = restDwgFileName.Split("_")

        ' The test looks at the whole upper-case path, folder names included, not just the file
        ' name.
        If fileName.ToUpper.Contains("_ISO") AndAlso fileName.ToUpper.Contains("_BL") Then

            Dim ret As String = restDwgFileNameParts(0)
            ' The second part is added only when there are at least three parts. "AB_CD_EF" gives
            ' "AB_CD", while "AB_CD" gives just "AB". The result is "prefix-" followed by this
            ' text.
            If restDwgFileNameParts.GetUpperBound(0) > 1 Then
                ret = ret & "_" & restDwgFileNameParts(1)
            End If
            dwgFileName = dwgPrefix & "-" & ret
            Return My.Computer.FileSystem.CombinePath(dwgPath, dwgFileName & ".dwg")

        Else

            Dim restResult As String = ""
            ' Parts from index 2 onward are joined and the prefix is dropped. For example,
            ' "AB_CD_EF_GH" gives "EF_GH_", which the loop below trims to "EF_GH.dwg". With fewer
            ' than three parts the name is just ".dwg".
            For i = 2 To restDwgFileNameParts.GetUpperBound(0)
                restResult += restDwgFileNameParts(i) & "_"
            Next
            ' Removes the trailing separators left by the join loop, including repeated ones from
            ' empty parts.
            While restResult.EndsWith("_")
                restResult = Strings.Left(restResult, restResult.Length - 1)
            End While
            Return My.Computer.FileSystem.CombinePath(dwgPath, restResult & ".dwg")

        End If

    End Function

    'Extract from XRefBlDef the format value of title block attributes
    Private Function getFormatName(ByRef TrAct As Teigha.DatabaseServices.Transaction, ByRef XRefBlDef As Teigha.DatabaseServices.BlockTableRecord) As String

        Dim FormatName As String = ""

        ' Walks every entity in the xref's block definition; only block references can hold the
        ' title-block attributes.
        Using BlTypRecEn As Teigha.DatabaseServices.BlockTableRecordEnumerator = XRefBlDef.GetEnumerator

            While BlTypRecEn.MoveNext
                Dim idVar As Teigha.DatabaseServices.ObjectId = BlTypRecEn.Current
                ' Entity types are checked by DXF name from the ObjectId, so only INSERT entities
                ' are opened at all.
                If idVar.ObjectClass.DxfName = "INSERT" Then

                    Dim insertBlRef As Teigha.DatabaseServices.BlockReference = TrAct.GetObject(idVar, Teigha.DatabaseServices.OpenMode.ForRead)

                    ' A block reference counts as the title block only if it has both an ANLCODE
                    ' and an AG attribute.
                    If IsNothing(insertBlRef.AttributeCollection) = False AndAlso insertBlRef.AttributeCollection.Count > 0 AndAlso
                      IsNothing(TORTERIOAcTools.BlockRefGetAttRef(TrAct, insertBlRef.AttributeCollection, "ANLCODE", Teigha.DatabaseServices.OpenMode.ForRead)) = False AndAlso
                      IsNothing(TORTERIOAcTools.BlockRefGetAttRef(TrAct, insertBlRef.AttributeCollection, "AG", Teigha.DatabaseServices.OpenMode.ForRead)) = False Then

                        Dim attR = TORTERIOAcTools.BlockRefGetAttRef(TrAct, insertBlRef.AttributeCollection, "F", Teigha.DatabaseServices.OpenMode.ForRead)
                        If Not IsNothing(attR) Then
                            ' The first title block that also has an F attribute decides the
                            ' result. Its text is read through the DBText base of the attribute
                            ' reference.
                            FormatName = CType(attR, Teigha.DatabaseServices.DBText).TextString
                            Exit While
                        End If


                    End If

                End If
            End While

        End Using

        ' Returns "" when no matching title block or F attribute exists, and the caller then falls
        ' back to "0".
        Return FormatName

    End Function

    'Extract from XRefBlDef the scale value of title block attributes
    Private Function getScale(ByRef TrAct As Teigha.DatabaseServices.Transaction, ByRef XRefBlDef As Teigha.DatabaseServices.BlockTableRecord) As Double

        ' 1.0 is kept when no title block with an M attribute is found.
        Dim Scale As Double = 1.0

        Using BlTypRecEn As Teigha.DatabaseServices.BlockTableRecordEnumerator = XRefBlDef.GetEnumerator

            While BlTypRecEn.MoveNext
                Dim idVar As Teigha.DatabaseServices.ObjectId = BlTypRecEn.Current
                If idVar.ObjectClass.DxfName = "INSERT" Then

                    Dim insertBlRef As Teigha.DatabaseServices.BlockReference = TrAct.GetObject(idVar, Teigha.DatabaseServices.OpenMode.ForRead)

                    If IsNothing(insertBlRef.AttributeCollection) = False AndAlso insertBlRef.AttributeCollection.Count > 0 AndAlso
                      IsNothing(TORTERIOAcTools.BlockRefGetAttRef(TrAct, insertBlRef.AttributeCollection, "ANLCODE", Teigha.DatabaseServices.OpenMode.ForRead)) = False AndAlso
                      IsNothing(TORTERIOAcTools.BlockRefGetAttRef(TrAct, insertBlRef.AttributeCollection, "AG", Teigha.DatabaseServices.OpenMode.ForRead)) = False Then

                        ' The scale is read from the M attribute of the first block reference that
                        ' has ANLCODE and AG.
                        Dim attR = TORTERIOAcTools.BlockRefGetAttRef(TrAct, insertBlRef.AttributeCollection, "M", Teigha.DatabaseServices.OpenMode.ForRead)
                        If Not IsNothing(attR) Then
                            Dim tText As String = CType(attR, Teigha.DatabaseServices.DBText).TextString
                            If tText.Contains(":") Then
                                ' Only the number after the first colon counts. "1:50" gives 50,
                                ' while "2:1" gives 1.
                                Scale = Val(tText.Split(":")(1).Trim)
                            Else
                                Scale = Val(tText)
                            End If
                            ' Val returns 0 for text it cannot read as a number. Any zero or
                            ' negative value is replaced by 1.0, so the caller's 1/LayoutScale
                            ' never divides by zero.
                            If Scale <= 0 Then Scale = 1.0
                            Exit While
                        End If

                    End If

                End If
            End While

        End Using

        Return Scale

    End Function

    'Import Layout from Template file
    Private Function importLayoutFromTemplate(ByRef TrAct As Teigha.DatabaseServices.Transaction, ByRef CurrentDB As Teigha.DatabaseServices.Database, ByVal FormatName As String, ByVal LayoutName As String) As Teigha.DatabaseServices.ObjectId

        ' Stays Null when any step below throws; the error is logged and no exception reaches the
        ' caller.
        Dim layoutId As Teigha.DatabaseServices.ObjectId = Teigha.DatabaseServices.ObjectId.Null

        Dim DefaultTemplateFn As String = My.Computer.FileSystem.CombinePath(My.Settings.TORTERIOAcadAppsPath, "Symbols\ELVONIA\TITLE_and_BORDERS\DMS_LayoutTemplatesE.dwg")
        ' The template layouts are named by format. For example, FormatName "3" looks up "A3q" and
        ' the default "0" looks up "A0q".
        Dim FormatLayTempName As String = "A" & FormatName & "q"

        ' Opens the layout template file as a side database, outside any open document, and
        ' disposes it when the Using block ends.
        Using OrgDwg As New Teigha.DatabaseServices.Database(False, True)
            Dim TrAct_Org As Teigha.DatabaseServices.Transaction = Nothing
            Try
                ' Opened for read with read sharing, so the template file is not changed and other
                ' readers can still open it.
                OrgDwg.ReadDwgFile(DefaultTemplateFn, Teigha.DatabaseServices.FileOpenMode.OpenForReadAndReadShare, True, "") 'True- AllowCPConversion
                Dim layoutMan As Teigha.DatabaseServices.LayoutManager = Teigha.DatabaseServices.LayoutManager.Current

                Dim layoutDictCurr As Teigha.DatabaseServices.DBDictionary = CType(TrAct.GetObject(CurrentDB.LayoutDictionaryId, Teigha.DatabaseServices.OpenMode.ForRead), Teigha.DatabaseServices.DBDictionary)

                TrAct_Org = OrgDwg.TransactionManager.StartTransaction
                Dim layoutDict As Teigha.DatabaseServices.DBDictionary = CType(TrAct_Org.GetObject(OrgDwg.LayoutDictionaryId, Teigha.DatabaseServices.OpenMode.ForRead), Teigha.DatabaseServices.DBDictionary)

                ' GetAt throws when the template has no layout with that name, so an unknown
                ' format ends in the Catch block with a Null result.
                Dim layoutNew As Teigha.DatabaseServices.Layout = layoutDict.GetAt(FormatLayTempName).GetObject(Teigha.DatabaseServices.OpenMode.ForRead)


                'Create a new Layout
                Dim newLayoutId As Teigha.DatabaseServices.ObjectId = layoutMan.CreateLayout(LayoutName)
                ' The new layout is created by LayoutManager.Current, which works on the working
                ' database. It is then opened for write through the caller's transaction, so the
                ' changes become part of that transaction's Commit.
                Dim layDest As Teigha.DatabaseServices.Layout = TrAct.GetObject(newLayoutId, Teigha.DatabaseServices.OpenMode.ForWrite)

                'Copy Layout
                CType(layDest, Teigha.Runtime.RXObject).CopyFrom(CType(layoutNew, Teigha.Runtime.RXObject))

                Dim ps As New Teigha.DatabaseServices.PlotSettings(layDest.ModelType)
                CType(ps, Teigha.Runtime.RXObject).CopyFrom(CType(layDest, Teigha.Runtime.RXObject))
                ps.Dispose()

                Dim psv = Teigha.DatabaseServices.PlotSettingsValidator.Current
                ' The paper view is set to zoom to the paper size whenever the plot settings of
                ' this layout are updated.
                psv.SetZoomToPaperOnUpdate(layDest, True)

                layoutId = newLayoutId

            Catch ex As Exception
                ' Only LayoutName goes into the message; the exception is not passed on to the
                ' log.
                TORTERIOTools.TORTERIOMessaging.MessageAdd2("Error creating Layout From Template ('" & LayoutName & "').", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
            Finally
                ' The template transaction is disposed without a commit, since only read access
                ' was used there.
                If TrAct_Org IsNot Nothing Then
                    TrAct_Org.Dispose()
                    TrAct_Org = Nothing
                End If
            End Try

        End Using

        Return layoutId

    End Function

    Private Function getXRefExtents(ByRef TrAct As Teigha.DatabaseServices.Transaction, ByRef XRefBlDef As Teigha.DatabaseServices.BlockTableRecord) As Teigha.DatabaseServices.Extents3d

        Dim retval As New Teigha.DatabaseServices.Extents3d

        ' For a block that is not an external reference, the default Extents3d is returned.
        If XRefBlDef.IsFromExternalReference Then

            Dim xrefDb As Teigha.DatabaseServices.Database = XRefBlDef.GetXrefDatabase(False)

            'Get model space rather than layout space.
            Dim blkModelSpace As Teigha.DatabaseServices.BlockTableRecord = TORTERIOAcTools.getModelSpace(TrAct, xrefDb, Teigha.DatabaseServices.OpenMode.ForRead)

            ' The extents are taken from the xref database's Extmin and Extmax header values, not
            ' computed from its entities.
            retval = New Teigha.DatabaseServices.Extents3d(xrefDb.Extmin, xrefDb.Extmax)

        End If

        Return retval

    End Function

    Public Function ExportDmsViaPublish(LayoutNames As String()) As Boolean

        Dim lastID As Long = TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOTools.TORTERIOMessaging.MsgTypes.All)
        Dim Stat As Boolean = True

        'Lock document
        Dim docLock As Bricscad.ApplicationServices.DocumentLock = Nothing

        Try
            Dim curr As Bricscad.ApplicationServices.Document = Nothing

            'Check if doc open is valid
            If Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument Is Nothing Then
                ' Without an active document, or with one that has no database, the method returns
                ' False without writing anything.
                Stat = False
            ElseIf Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database Is Nothing Then
                Stat = False
            Else
                curr = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument

                Stat = True
            End If

            If Stat Then

                Dim DwgFn As String = curr.Database.Filename
                ' The last four characters, meaning ".dwg", are cut off, so "X.dwg" becomes "X"
                ' plus PDFAFileExtension, and "X.dsd" for the sheet list.
                Dim PDFFn As String = Strings.Left(DwgFn, DwgFn.Length - 4) & PDFAFileExtension
                Dim DsdFn As String = Strings.Left(DwgFn, DwgFn.Length - 4) & ".dsd"
                Dim ProjectPath As String = My.Computer.FileSystem.GetFileInfo(DwgFn).DirectoryName

                Using entries As New Bricscad.PlottingServices.DsdEntryCollection

                    For Each LayoutName As String In LayoutNames

                        Using dsdEntry As New Bricscad.PlottingServices.DsdEntry

                            ' Every entry points to the same DWG and differs only in layout name,
                            ' which also serves as the sheet title.
                            dsdEntry.DwgName = DwgFn
                            dsdEntry.Layout = LayoutName
                            dsdEntry.Title = LayoutName
                            dsdEntry.Nps = ""
                            dsdEntry.NpsSourceDwg = ""

                            entries.Add(dsdEntry)

                        End Using

                    Next

                    'Write the dsd file
                    Using dsdData As New Bricscad.PlottingServices.DsdData

                        dsdData.DestinationName = PDFFn
                        dsdData.ProjectPath = ProjectPath
                        ' Multi-sheet mode, with DestinationName set to the PDF file.
                        dsdData.SheetType = Bricscad.PlottingServices.SheetType.MultiDwgMultiSheet
                        dsdData.SetDsdEntryCollection(entries)
                        dsdData.LogFilePath = My.Computer.FileSystem.CombinePath(ProjectPath, "PdfExport.log")
                        ' The sheet list is written to disk and then read back into a new DsdData
                        ' object, which is the one passed to the publisher.
                        dsdData.WriteDsd(DsdFn)

                        'Publish the dsd file
                        Try
                            Using fileDsdData As New Bricscad.PlottingServices.DsdData
                                'read the dsd file
                                fileDsdData.ReadDsd(DsdFn)

                                ' Makes the "Print As PDF.PC3" plot configuration current and uses
                                ' it as the output device for publishing.
                                Dim pc3 As Bricscad.PlottingServices.PlotConfig = Bricscad.PlottingServices.PlotConfigManager.SetCurrentConfig("Print As PDF.PC3")

                                ' Publishes every sheet in the sheet list to the destination set
                                ' above.
                                Bricscad.ApplicationServices.Application.Publisher.PublishExecute(fileDsdData, pc3)
                            End Using

                        Catch ex As Exception
                            ' A publish exception is only shown in a message box, and Stat keeps
                            ' its earlier value.
                            MsgBox(ex.Message)
                        End Try
                    End Using

                End Using


            End If

        Catch ex As Exception
            TORTERIOTools.TORTERIOMessaging.MessageAdd("Unknown Error during 'ExportDms'", "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.ExportDms", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
            Stat = False
        Finally
            'Unlock document
            If docLock IsNot Nothing Then
                docLock.Dispose()
                docLock = Nothing
            End If
        End Try


        Return Stat

    End Function

#End Region

    ''' <summary>
    ''' Copies the page setup named SourcePSN from the source DWG into a new TEMP layout of the
    ''' destination DWG file, adds an A3-sized viewport and saves the destination. It works on side
    ''' databases, and the working database is switched to the destination for the duration.
    ''' </summary>
    Private Shared Sub importPageSetup(DestDwgName As String, SourceDwgName As String, SourcePSN As String)
        'Store a pointer to the current active DB
        Dim currActiveDB As Teigha.DatabaseServices.Database = BC.Application.DocumentManager.MdiActiveDocument.Database

        Dim sourceDB As Teigha.DatabaseServices.Database = Nothing

        Try
            '------------------------------------------------------------------------
            'Open the source and destination database
            '------------------------------------------------------------------------
            sourceDB = New Teigha.DatabaseServices.Database(False, True)
            ' The source file is read into a side database and is not opened as a document.
            sourceDB.ReadDwgFile(SourceDwgName, Teigha.DatabaseServices.FileOpenMode.OpenForReadAndAllShare, False, "")

            Dim activeDB As New Teigha.DatabaseServices.Database(False, True)
            activeDB.ReadDwgFile(DestDwgName, Teigha.DatabaseServices.FileOpenMode.OpenTryForReadShare, False, "")
            ' LayoutManager.Current works on the working database, so the destination must become
            ' the working database before the TEMP layout is created. The Finally block switches
            ' it back.
            Teigha.DatabaseServices.HostApplicationServices.WorkingDatabase = activeDB

            '------------------------------------------------------------------------
            ' Get the named page setup
            '------------------------------------------------------------------------
            Dim LayMan As Teigha.DatabaseServices.LayoutManager = Teigha.DatabaseServices.LayoutManager.Current
            ' A layout named "TEMP" is created and made current in the destination.
            LayMan.CreateLayout("TEMP")
            LayMan.CurrentLayout = "TEMP"


            Dim TempLayout As Teigha.DatabaseServices.Layout
            Dim TempLayId As Teigha.DatabaseServices.ObjectId = LayMan.GetLayoutId("TEMP")

            Dim SourceTrans As Teigha.DatabaseServices.Transaction = Nothing
            Dim DestTrans As Teigha.DatabaseServices.Transaction = Nothing

            Try
                SourceTrans = sourceDB.TransactionManager.StartTransaction

                Dim layoutDict As Teigha.DatabaseServices.DBDictionary = SourceTrans.GetObject(sourceDB.LayoutDictionaryId, Teigha.DatabaseServices.OpenMode.ForRead)
                Dim layoutId As Teigha.DatabaseServices.ObjectId = layoutDict.GetAt(SourcePSN)
                Dim layout As Teigha.DatabaseServices.Layout = SourceTrans.GetObject(layoutId, Teigha.DatabaseServices.OpenMode.ForRead)

                DestTrans = activeDB.TransactionManager.StartTransaction
                TempLayout = DestTrans.GetObject(TempLayId, Teigha.DatabaseServices.OpenMode.ForWrite)
                ' Copies the source layout's settings into TEMP. GetAt above throws when SourcePSN
                ' does not exist, and then nothing is saved.
                CType(TempLayout, Teigha.Runtime.RXObject).CopyFrom(CType(layout, Teigha.Runtime.RXObject))

                Dim currSpace As Teigha.DatabaseServices.BlockTableRecord = DestTrans.GetObject(TempLayout.BlockTableRecordId, Teigha.DatabaseServices.OpenMode.ForWrite)

                ' Add viewport to the temp layout
                Dim viewport As Teigha.DatabaseServices.Viewport = New Teigha.DatabaseServices.Viewport()

                ' 420 x 297 is the ISO A3 landscape sheet in millimetres. With its centre at half
                ' the width and height, the viewport covers 0..420 by 0..297 on the paper.
                viewport.CenterPoint = New Teigha.Geometry.Point3d(210, 148.5, 0)
                viewport.Width = 420
                viewport.Height = 297
                currSpace.AppendEntity(viewport)
                DestTrans.AddNewlyCreatedDBObject(viewport, True)

                '// Set view direction
                viewport.ViewDirection = Teigha.Geometry.Vector3d.ZAxis
                '// Turn on viewport
                viewport.[On] = True

                Dim ptMin As Teigha.Geometry.Point3d = activeDB.Extmin
                Dim ptMax As Teigha.Geometry.Point3d = activeDB.Extmax

                ' The view is centred on the middle of the destination's stored extents. For
                ' example, Extmin (0, 0) and Extmax (840, 594) give (420, 297), shown at scale 1.
                viewport.ViewCenter = New Teigha.Geometry.Point2d((ptMax.X + ptMin.X) / 2.0, (ptMax.Y + ptMin.Y) / 2.0)
                viewport.CustomScale = 1.0

                ' The commit has to come before Save, so that TEMP and its viewport are written to
                ' the file.
                DestTrans.Commit()

                'Save destination DB
                activeDB.Save()
                activeDB.CloseInput(True)

            Catch ex As Exception
                TORTERIOTools.TORTERIOMessaging.MessageAdd2("Error evaluating source PageSetup: '%1' from dwg: %2".Replace("%1", SourcePSN).Replace("%2", SourceDwgName), ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)

            Finally
                If SourceTrans IsNot Nothing Then
                    SourceTrans.Dispose()
                    SourceTrans = Nothing
                End If

                If DestTrans IsNot Nothing Then
                    DestTrans.Dispose()
                    DestTrans = Nothing
                End If

            End Try

        Catch ex As Exception
            TORTERIOTools.TORTERIOMessaging.MessageAdd2("Error evaluating source PageSetup: '%1' from dwg: %2".Replace("%1", SourcePSN).Replace("%2", SourceDwgName), ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
        Finally

            '------------------------------------------------------------------------
            'Reset current active DB
            '------------------------------------------------------------------------
            If currActiveDB IsNot Nothing Then
                ' The saved reference is restored in every case, so later calls keep working on
                ' the document that was active before.
                Teigha.DatabaseServices.HostApplicationServices.WorkingDatabase = currActiveDB
            End If

            '------------------------------------------------------------------------
            'Close the databases
            '------------------------------------------------------------------------
            If sourceDB IsNot Nothing Then
                ' Releases the source file after the copy, whether or not the copy succeeded.
                sourceDB.CloseInput(True)
            End If

        End Try

    End Sub

End Class
