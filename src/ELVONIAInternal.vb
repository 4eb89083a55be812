' Provides BricsCAD drawing commands that edit block attributes, single-line texts, pipe lines and
' the symbol blocks placed on them. Each public command switches off the DocEvents flag, locks the
' current document and runs all its edits in one transaction. It commits only on its success path,
' and in Finally disposes the transaction and the lock and restores the flag (LtgBlkSet leaves the
' flag untouched). Interactive commands loop on single picks until a pick yields nothing, so every
' edit of one run is committed together. Batch commands work on selection sets and use
' checkEntAtPnt or findIntersection, which look at the objects found around a point to copy layers
' between touching entities or to stretch a line end up to a symbol block. getLayerNameByFluidCode
' builds layer names from a line number, and AddAttRef clones an existing attribute under a new
' tag.
Imports TORTERIO.TORTERIOTools.TORTERIOMessaging
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports TORTERIO.TORTERIOAcadConn.TORTERIOAcConn
Imports TORTERIO.TORTERIOAcadConn.TORTERIOAcTools
Imports TORTERIO.Symbolica.SymbolicaAcad
Imports TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain


''' <summary>
''' Holds only Shared members; the constant below is the only state shared between commands.
''' </summary>
Public Class ELVONIAInternal

    ''' <summary>
    ''' Layer that Text2FirstAtt and AttAllMoveRotate_Reduktion move a consumed source text onto
    ''' instead of erasing it; their error messages spell the same name literally, so both must
    ''' change together.
    ''' </summary>
    Const TextRemoveLayerName As String = "AN_OLD_SYMB"

    ''' <summary>
    ''' For every selected block reference with attributes, moves each attribute onto its own layer
    ''' named "&lt;block layer&gt;_&lt;tag&gt;". For example, a block on layer "P1" with tag
    ''' END_1_NOM_DIA sends that attribute to "P1_END_1_NOM_DIA". Blocks ELVONIA_6Q2C23 and
    ''' ELVONIA_6Q2C24 first receive an extra REDUCTION_TXTFULL attribute holding both diameters.
    ''' </summary>
    Public Shared Sub AttributesSplitLayer()

        Dim AcadDoc As Document = Nothing
        Dim DocLock As DocumentLock = Nothing
        Dim TrAct As Transaction = Nothing
        ' Captured before the Try so Finally can restore the caller's value even when an exception
        ' ends the command early.
        Dim EventsActiveBeforeCommand As Boolean = DocEvents.EventsActive
        Dim SelSet As Bricscad.EditorInput.SelectionSet
        Dim Editor As Editor

        Try

            ' Kept off for the whole command; any code that checks this flag stays inactive while
            ' the edits below run.
            DocEvents.EventsActive = False

            AcadDoc = AcadDocument_Current
            DocLock = AcadDoc.LockDocument()
            TrAct = AcadDoc.TransactionManager.StartTransaction()

            ' Sets the MIRRTEXT drawing variable to off, so text keeps its reading direction when
            ' mirrored; it is a drawing setting that stays in the file.
            AcadDoc.Database.Mirrtext = False

            Editor = AcadDoc.Editor
            ' "INSERT" is the DXF name of block references, so only those are offered for
            ' selection.
            SelSet = getSelectionSet_ByObjectType(Editor, "INSERT", "*", True, False)

            If SelSet IsNot Nothing AndAlso SelSet.GetObjectIds.Length > 0 Then

                For Each ObjId As ObjectId In SelSet.GetObjectIds()
                    ' Ids in a selection set can already be erased; skipping them avoids opening
                    ' dead objects.
                    If ObjId.IsValid AndAlso Not ObjId.IsErased Then
                        ' Opened for write because attributes may be appended to it and its
                        ' attributes are re-layered.
                        Dim BlockReference As BlockReference = getObjectByObjectID(TrAct, ObjId, OpenMode.ForWrite)
                        If BlockReference IsNot Nothing AndAlso
                        BlockReference.AttributeCollection IsNot Nothing AndAlso
                        BlockReference.AttributeCollection.Count > 0 Then

                            ' Uppercasing makes the block name comparison below case-insensitive.
                            Dim BlockName As String = getBlockName(TrAct, BlockReference, False).ToUpper
                            If BlockName = "ELVONIA_6Q2C23" OrElse BlockName = "ELVONIA_6Q2C24" Then
                                Dim ValEND_1_NOM_DIA As String = BlockRefGetAttValue(TrAct, BlockReference.AttributeCollection, "END_1_NOM_DIA")
                                Dim ValEND_2_NOM_DIA As String = BlockRefGetAttValue(TrAct, BlockReference.AttributeCollection, "END_2_NOM_DIA")
                                Dim ValTotal As String = ValEND_1_NOM_DIA & "/" & ValEND_2_NOM_DIA
                                ' Val compares the leading numeric part, so the larger diameter
                                ' always comes first: END_1 "50" and END_2 "80" give "80/50",
                                ' while "100" and "80" keep "100/80". Text without a leading
                                ' number, such as "DN50", evaluates to 0.
                                If Val(ValEND_1_NOM_DIA) < Val(ValEND_2_NOM_DIA) Then
                                    ValTotal = ValEND_2_NOM_DIA & "/" & ValEND_1_NOM_DIA
                                End If
                                ' The new attribute copies the look and position of END_1_NOM_DIA;
                                ' it is appended before the layer loop below, so it also gets its
                                ' own "<layer>_REDUCTION_TXTFULL" layer. Running the command twice
                                ' on a block appends a second one.
                                AddAttRef(TrAct, BlockReference, "REDUCTION_TXTFULL", ValTotal, "END_1_NOM_DIA")
                            End If

                            ' Iterates the attributes after any append, so the collection read
                            ' here includes the new REDUCTION_TXTFULL entry.
                            For Each AttId As ObjectId In BlockReference.AttributeCollection
                                If AttId.IsValid AndAlso Not AttId.IsErased Then
                                    Dim AttributeReference As AttributeReference = getObjectByObjectID(TrAct, AttId, OpenMode.ForWrite)
                                    ' The layer name is built from the block's layer, not the
                                    ' attribute's current layer, so running the command again
                                    ' yields the same names.
                                    AttributeReference.LayerId = createLayer(TrAct, AcadDoc.Database, BlockReference.Layer & "_" & AttributeReference.Tag)
                                End If
                            Next

                        End If
                    End If
                Next

                ' Reached only when a selection exists; the empty-selection branch leaves the
                ' transaction uncommitted, so Dispose discards it.
                TrAct.Commit()

            Else
                ' Nothing was changed yet, so only a message is written.
                MessageAdd(getResStr("No BlockReferences selected"), "TORTERIO.Symbolica.ELVONIAInternal.AttributesSplitLayer")
            End If

        Catch ex As Exception
            ' Commit is skipped on any exception, so disposing the transaction in Finally rolls
            ' back every change of this run.
            MessageAdd(getResStr("unknown Error"), "TORTERIO.Symbolica.ELVONIAInternal.AttributesSplitLayer", ex, MsgTypes.All, False)
        Finally
            ' Disposing an uncommitted transaction aborts it; a committed one is simply released.
            If TrAct IsNot Nothing Then
                TrAct.Dispose()
                TrAct = Nothing
            End If

            ' The lock is released after the transaction, the reverse of the order in which both
            ' were taken.
            If DocLock IsNot Nothing Then
                DocLock.Dispose()
                DocLock = Nothing
            End If

            ' Restoring the saved value rather than True keeps the flag off if it was already off
            ' before the command.
            DocEvents.EventsActive = EventsActiveBeforeCommand
        End Try

    End Sub

    ''' <summary>
    ''' Asks once for a positive width factor, then applies it to each attribute the user picks
    ''' inside blocks until a pick yields nothing; all picks share one transaction committed at the
    ''' end.
    ''' </summary>
    Public Shared Sub AttSetWidth()

        Dim AcadDoc As Document = Nothing
        Dim DocLock As DocumentLock = Nothing
        Dim TrAct As Transaction = Nothing
        Dim EventsActiveBeforeCommand As Boolean = DocEvents.EventsActive
        ' Full type name string that the selection helper uses to accept only attribute
        ' references.
        Dim DBObjTypeString As String = GetType(AttributeReference).ToString

        Try

            DocEvents.EventsActive = False

            AcadDoc = AcadDocument_Current

            ' The last value entered, stored in the settings, is offered as the default.
            Dim PromptOpt As New PromptDoubleOptions("New AttWidthFactor: ")
            PromptOpt.DefaultValue = My.Settings.Symbolica_AttSetWidth_LastInput
            ' Zero and negative factors are rejected by the prompt itself, so the value used below
            ' is always greater than zero.
            PromptOpt.AllowZero = False
            PromptOpt.AllowNegative = False

            Dim PromptResult As PromptDoubleResult = AcadDoc.Editor.GetDouble(PromptOpt)

            If PromptResult.Status = PromptStatus.OK Then

                Dim NewWidthFactor As Double = PromptResult.Value
                ' Stored before any edit, so the value becomes the next default even if the later
                ' picks change nothing.
                My.Settings.Symbolica_AttSetWidth_LastInput = NewWidthFactor

                ' Lock and transaction are taken only after valid input; when the prompt is
                ' cancelled both stay Nothing and Finally skips them.
                DocLock = AcadDoc.LockDocument()
                TrAct = AcadDoc.TransactionManager.StartTransaction()

                Do
                    ' A nested selection lets the user pick an attribute directly inside its block
                    ' reference.
                    Dim AttributeReference As AttributeReference = selectSingleNested_byGeomName(TrAct, AcadDoc, "Select Attribute: ", DBObjTypeString, OpenMode.ForWrite)
                    If AttributeReference IsNot Nothing Then
                        AttributeReference.WidthFactor = NewWidthFactor
                        ' Redraws the attribute at once so the new width is visible while the
                        ' transaction is still open.
                        AttributeReference.Draw()
                    Else
                        ' Leaving the loop is the normal way out; the edits made so far are then
                        ' committed.
                        Exit Do
                    End If
                Loop

                ' Commits the width changes of every attribute picked in this run.
                TrAct.Commit()
            End If

        Catch ex As Exception
            ' An exception skips the commit, so every width change of this run is discarded.
            MessageAdd(getResStr("unknown Error"), "TORTERIO.Symbolica.ELVONIAInternal.AttSetWidth", ex, MsgTypes.All, False)
        Finally
            If TrAct IsNot Nothing Then
                TrAct.Dispose()
                TrAct = Nothing
            End If

            If DocLock IsNot Nothing Then
                DocLock.Dispose()
                DocLock = Nothing
            End If

            DocEvents.EventsActive = EventsActiveBeforeCommand
        End Try
    End Sub

    ''' <summary>
    ''' Moves all attributes of a picked block by one displacement while the block itself stays in
    ''' place, repeating for further blocks until a pick or the target point fails.
    ''' </summary>
    Public Shared Sub AttAllMove()

        Dim AcadDoc As Document = Nothing
        Dim DocLock As DocumentLock = Nothing
        Dim TrAct As Transaction = Nothing
        Dim EventsActiveBeforeCommand As Boolean = DocEvents.EventsActive
        ' Restricts the pick to block references.
        Dim DBObjTypeString As String = GetType(BlockReference).ToString

        Try

            DocEvents.EventsActive = False

            AcadDoc = AcadDocument_Current

            DocLock = AcadDoc.LockDocument()
            TrAct = AcadDoc.TransactionManager.StartTransaction()

            Do
                Dim InPoint As Point3d = New Point3d
                Dim OutPoint As New Point3d
                ' InPoint is handed to the selection helper and then serves as the start of the
                ' displacement vector.
                Dim BlockReference As BlockReference = selectSingle_byGeomName(TrAct, AcadDoc, "Select BlockReference: ", DBObjTypeString, OpenMode.ForWrite, -1, InPoint)
                If BlockReference IsNot Nothing Then
                    If BlockReference.AttributeCollection IsNot Nothing AndAlso BlockReference.AttributeCollection.Count > 0 Then
                        ' OutPoint receives the target; the prompt starts from InPoint.
                        If getVector(AcadDoc.Editor, "To Point: ", InPoint, OutPoint) Then
                            ' The same vector moves every attribute; with InPoint (10,5,0) and
                            ' OutPoint (12,8,0) each attribute shifts by (2,3,0), keeping their
                            ' layout relative to each other.
                            Dim ResultMatrix As Matrix3d = Matrix3d.Displacement(InPoint.GetVectorTo(OutPoint))
                            For Each ObjId As ObjectId In BlockReference.AttributeCollection
                                If ObjId.IsValid AndAlso Not ObjId.IsErased Then
                                    Dim AttributeReference As AttributeReference = getObjectByObjectID(TrAct, ObjId, OpenMode.ForWrite)
                                    AttributeReference.TransformBy(ResultMatrix)
                                    AttributeReference.Draw()
                                End If
                            Next
                        Else
                            ' Cancelling the target point ends the command but still commits
                            ' attributes moved for earlier blocks.
                            Exit Do
                        End If
                    Else
                        ' A block without attributes does not end the loop; the user is simply
                        ' asked for the next block.
                        AcSendMessage(vbCr & "Block has no Attributes")
                    End If
                Else
                    Exit Do
                End If
            Loop

            TrAct.Commit()

        Catch ex As Exception
            ' Any exception skips the commit, discarding all moves of this run.
            MessageAdd(getResStr("unknown Error"), "TORTERIO.Symbolica.ELVONIAInternal.AttAllMove", ex, MsgTypes.All, False)
        Finally
            If TrAct IsNot Nothing Then
                TrAct.Dispose()
                TrAct = Nothing
            End If

            If DocLock IsNot Nothing Then
                DocLock.Dispose()
                DocLock = Nothing
            End If

            DocEvents.EventsActive = EventsActiveBeforeCommand
        End Try
    End Sub

    ''' <summary>
    ''' Rotates all attributes of a picked block together so that the first of them ends at the
    ''' angle the user shows, repeating for further blocks.
    ''' </summary>
    Public Shared Sub AttAllRotate()

        Dim AcadDoc As Document = Nothing
        Dim DocLock As DocumentLock = Nothing
        Dim TrAct As Transaction = Nothing
        Dim EventsActiveBeforeCommand As Boolean = DocEvents.EventsActive
        Dim DBObjTypeString As String = GetType(BlockReference).ToString

        Try

            DocEvents.EventsActive = False

            AcadDoc = AcadDocument_Current

            DocLock = AcadDoc.LockDocument()
            TrAct = AcadDoc.TransactionManager.StartTransaction()

            Do
                Dim InPoint As Point3d = New Point3d
                Dim OutPoint As New Point3d
                ' InPoint is passed for the pick point but is not used afterwards in this command.
                Dim BlockReference As BlockReference = selectSingle_byGeomName(TrAct, AcadDoc,
                                                                               "Select BlockReference: ", DBObjTypeString, OpenMode.ForWrite, -1, InPoint)
                If BlockReference IsNot Nothing Then
                    If BlockReference.AttributeCollection IsNot Nothing AndAlso BlockReference.AttributeCollection.Count > 0 Then
                        Dim AngleBase As New Point3d
                        Dim AngleDirection As New Point3d
                        ' The user gives a base point and a direction point; the angle between
                        ' them is the target angle.
                        If getVector(AcadDoc.Editor, "Rotation-Basepoint: ", "New Angle: ", AngleBase, AngleDirection) Then
                            Dim nAngle As Double = getAngle(AngleBase, AngleDirection)
                            ' The matrix is built from the first valid attribute only, so all
                            ' attributes turn by the same amount and keep their angles relative to
                            ' each other.
                            Dim First As Boolean = True
                            Dim ResultMatrix As Matrix3d
                            For Each ObjId As ObjectId In BlockReference.AttributeCollection
                                If ObjId.IsValid AndAlso Not ObjId.IsErased Then
                                    Dim AttributeReference As AttributeReference = getObjectByObjectID(TrAct, ObjId, OpenMode.ForWrite)
                                    If First Then
                                        ' Rotating by the difference makes the first attribute
                                        ' reach nAngle exactly: with its Rotation at 0.5 and
                                        ' nAngle 1.5 the matrix turns by 1.0 about AngleBase, so a
                                        ' second attribute at 0.2 ends at 1.2.
                                        ResultMatrix = Matrix3d.Rotation(nAngle - AttributeReference.Rotation, Vector3d.ZAxis, AngleBase)
                                        First = False
                                    End If
                                    AttributeReference.TransformBy(ResultMatrix)
                                    AttributeReference.Draw()
                                End If
                            Next
                        Else
                            ' Cancelling the angle input ends the command and commits earlier
                            ' blocks' rotations.
                            Exit Do
                        End If
                    Else
                        ' The loop continues with the next pick.
                        AcSendMessage(vbCr & "Block has no Attributes")
                    End If
                Else
                    Exit Do
                End If
            Loop

            TrAct.Commit()

        Catch ex As Exception
            ' Commit is skipped, so all rotations of this run are rolled back.
            MessageAdd(getResStr("unknown Error"), "TORTERIO.Symbolica.ELVONIAInternal.AttAllRotate", ex, MsgTypes.All, False)
        Finally
            If TrAct IsNot Nothing Then
                TrAct.Dispose()
                TrAct = Nothing
            End If

            If DocLock IsNot Nothing Then
                DocLock.Dispose()
                DocLock = Nothing
            End If

            DocEvents.EventsActive = EventsActiveBeforeCommand
        End Try
    End Sub

    ''' <summary>
    ''' For each picked text and block pair, copies the text's string into the block's first
    ''' attribute and moves the text onto the TextRemoveLayerName layer; the loop ends when either
    ''' pick yields nothing.
    ''' </summary>
    Public Shared Sub Text2FirstAtt()

        Dim AcadDoc As Document = Nothing
        Dim DocLock As DocumentLock = Nothing
        Dim TrAct As Transaction = Nothing
        Dim EventsActiveBeforeCommand As Boolean = DocEvents.EventsActive
        Dim DBObjTypeStringDBText As String = GetType(DBText).ToString
        Dim DBObjTypeStringBlockRef As String = GetType(BlockReference).ToString

        Try

            DocEvents.EventsActive = False

            AcadDoc = AcadDocument_Current

            DocLock = AcadDoc.LockDocument()
            TrAct = AcadDoc.TransactionManager.StartTransaction()

            Do
                ' The text is opened for write because its layer is changed afterwards.
                Dim DBTextObject As DBText = selectSingle_byGeomName(TrAct, AcadDoc, "Select Text: ", DBObjTypeStringDBText, OpenMode.ForWrite)
                If DBTextObject IsNot Nothing Then
                    ' The block is opened with the helper's default mode; only its attribute is
                    ' written, and that is opened for write separately.
                    Dim BlockReference As BlockReference = selectSingle_byGeomName(TrAct, AcadDoc, "Select Block: ", DBObjTypeStringBlockRef)
                    If BlockReference IsNot Nothing Then
                        If BlockReference.AttributeCollection IsNot Nothing AndAlso BlockReference.AttributeCollection.Count > 0 Then
                            Dim AttributeReference As AttributeReference
                            Try
                                ' Item(0) is the first attribute in collection order, whatever its
                                ' tag.
                                AttributeReference = getObjectByObjectID(TrAct, BlockReference.AttributeCollection.Item(0), OpenMode.ForWrite)
                                AttributeReference.TextString = DBTextObject.TextString
                                AttributeReference.Draw()
                                ' The layer change has its own handler, so a failure there keeps
                                ' the already copied attribute text and the loop goes on.
                                Try
                                    DBTextObject.LayerId = createLayer(TrAct, AcadDoc.Database, TextRemoveLayerName)
                                Catch ex As Exception
                                    MessageAdd(getResStr(getResStr("Error changing text-layer to ") & "'AN_OLD_SYMB'"), "TORTERIO.Symbolica.ELVONIAInternal.Text2FirstAtt", ex, MsgTypes.All, False)
                                End Try
                            Catch ex As Exception
                                ' A failure reaching the attribute ends the loop; the commit after
                                ' it still keeps the pairs handled earlier.
                                MessageAdd(getResStr(getResStr("Error accessing FIRST attribute")), "TORTERIO.Symbolica.ELVONIAInternal.Text2FirstAtt", ex, MsgTypes.All, False)
                                Exit Do
                            End Try
                        Else
                            ' The text stays unchanged and the loop asks for the next text.
                            AcSendMessage(vbCr & "Block has no Attributes")
                        End If
                    Else
                        Exit Do
                    End If
                Else
                    Exit Do
                End If
            Loop

            ' Commits every pair handled in this run.
            TrAct.Commit()

        Catch ex As Exception
            MessageAdd(getResStr("unknown Error"), "TORTERIO.Symbolica.ELVONIAInternal.Text2FirstAtt", ex, MsgTypes.All, False)
        Finally
            If TrAct IsNot Nothing Then
                TrAct.Dispose()
                TrAct = Nothing
            End If

            If DocLock IsNot Nothing Then
                DocLock.Dispose()
                DocLock = Nothing
            End If

            DocEvents.EventsActive = EventsActiveBeforeCommand
        End Try
    End Sub

    ''' <summary>
    ''' Erases every selected single-line text whose string is empty or only whitespace and reports
    ''' how many were erased; multiline text is not selected.
    ''' </summary>
    Public Shared Sub delEmptyText()

        Dim AcadDoc As Document = Nothing
        Dim DocLock As DocumentLock = Nothing
        Dim TrAct As Transaction = Nothing
        Dim EventsActiveBeforeCommand As Boolean = DocEvents.EventsActive
        Dim SelSet As Bricscad.EditorInput.SelectionSet

        Try

            DocEvents.EventsActive = False

            AcadDoc = AcadDocument_Current

            DocLock = AcadDoc.LockDocument()
            TrAct = AcadDoc.TransactionManager.StartTransaction()

            ' Counts only texts actually erased; it is reported even when it stays 0.
            Dim EraseCounter As Integer = 0

            ' "TEXT" is the DXF name of single-line text, so MText objects are not part of the
            ' set.
            SelSet = getSelectionSet_ByObjectType(AcadDoc.Editor, "TEXT", "*", True, False)

            If SelSet IsNot Nothing AndAlso SelSet.GetObjectIds.Length > 0 Then
                For Each ObjId As ObjectId In SelSet.GetObjectIds()
                    If ObjId.IsValid AndAlso Not ObjId.IsErased Then
                        Dim DBText As DBText = getObjectByObjectID(TrAct, ObjId, OpenMode.ForWrite)
                        ' Trim makes texts made only of spaces count as empty, so " " is erased as
                        ' well.
                        If DBText IsNot Nothing AndAlso DBText.TextString.Trim = "" Then
                            ' Marks the text as erased inside the transaction; it disappears for
                            ' good only when the transaction commits.
                            DBText.Erase(True)
                            EraseCounter += 1
                        End If
                    End If
                Next

                ' A selection with texts but none empty still commits and reports "0".
                AcSendMessage(vbCrLf & (EraseCounter).ToString & " " & getResStr("Objects erased"))

                TrAct.Commit()
            Else
                ' Without any text objects nothing is committed.
                MessageAdd(getResStr("No Textobjects available"), "TORTERIO.Symbolica.ELVONIAInternal.delEmptyText")
            End If

        Catch ex As Exception
            ' An exception skips the commit, so no text is erased.
            MessageAdd(getResStr("unknown Error"), "TORTERIO.Symbolica.ELVONIAInternal.delEmptyText", ex, MsgTypes.All, False)
        Finally
            If TrAct IsNot Nothing Then
                TrAct.Dispose()
                TrAct = Nothing
            End If

            If DocLock IsNot Nothing Then
                DocLock.Dispose()
                DocLock = Nothing
            End If

            DocEvents.EventsActive = EventsActiveBeforeCommand
        End Try
    End Sub

    ''' <summary>
    ''' Lines up the attributes of a picked reduction block with a picked text containing "/": all
    ''' attributes are moved so the one whose value is "/" sits at the slash's place in the text,
    ''' then turned to the text's rotation; the text then goes to the TextRemoveLayerName layer.
    ''' </summary>
    Public Shared Sub AttAllMoveRotate_Reduktion()

        Dim AcadDoc As Document = Nothing
        Dim DocLock As DocumentLock = Nothing
        Dim TrAct As Transaction = Nothing
        Dim EventsActiveBeforeCommand As Boolean = DocEvents.EventsActive
        Dim DBObjTypeStringDBText As String = GetType(DBText).ToString
        Dim DBObjTypeStringBlockRef As String = GetType(BlockReference).ToString

        Try

            DocEvents.EventsActive = False

            AcadDoc = AcadDocument_Current

            DocLock = AcadDoc.LockDocument()
            TrAct = AcadDoc.TransactionManager.StartTransaction()

            Do
                Dim BlockReference As BlockReference = selectSingle_byGeomName(TrAct, AcadDoc, "Select Block: ", DBObjTypeStringBlockRef)
                If BlockReference IsNot Nothing Then
                    ' Only ELVONIA_6Q2C23 is accepted here, not ELVONIA_6Q2C24. The name
                    ' comparison is case-insensitive.
                    If getBlockName(TrAct, BlockReference).ToUpper = "ELVONIA_6Q2C23" Then
                        ' The text is opened for write so its layer can be changed.
                        Dim DBTextObject As DBText = selectSingle_byGeomName(TrAct, AcadDoc, "Select Text: ", DBObjTypeStringDBText, OpenMode.ForWrite)
                        If DBTextObject IsNot Nothing Then
                            ' A text without "/" gives -1 here and is rejected with a message
                            ' below.
                            If DBTextObject.TextString.IndexOf("/") >= 0 Then
                                Dim BlockAtts As New DBObjectCollection      'für den Ziel-Text
                                Dim SlashAtt As AttributeReference = Nothing 'für den 2.Separator (oberen Wert)
                                ' Collects every valid attribute opened for write so they can all
                                ' be transformed together.
                                For Each AttId As ObjectId In BlockReference.AttributeCollection
                                    If AttId.IsValid AndAlso Not AttId.IsErased Then
                                        Dim AttributeReference As AttributeReference = getObjectByObjectID(TrAct, AttId, OpenMode.ForWrite)
                                        BlockAtts.Add(AttributeReference)
                                        ' If several attributes hold "/", the last one found is
                                        ' used.
                                        If AttributeReference.TextString.Trim = "/" Then
                                            SlashAtt = AttributeReference
                                        End If
                                    End If
                                Next
                                If SlashAtt IsNot Nothing Then
                                    Dim PositionPoint As Point3d = DBTextObject.Position
                                    ' Multiplication binds first, so the distance is 2.1 times the
                                    ' slash index minus 1: for "80/50" the slash is at index 2 and
                                    ' the point lies 3.2 units from the text position along the
                                    ' text's rotation.
                                    Dim OutPoint As Point3d = getPolarPoint(PositionPoint, 2.1 * DBTextObject.TextString.IndexOf("/") - 1, DBTextObject.Rotation)
                                    DBTextObject.Position = PositionPoint
                                    PositionPoint = SlashAtt.Position
                                    ' Moves the slash attribute's position exactly onto OutPoint;
                                    ' the other attributes follow by the same vector.
                                    Dim ResultMatrix = Matrix3d.Displacement(PositionPoint.GetVectorTo(OutPoint))
                                    ' Rotating about OutPoint after the move keeps the slash
                                    ' attribute on OutPoint while the whole group takes the text's
                                    ' angle.
                                    Dim ResultMatrix2 As Matrix3d = Matrix3d.Rotation(DBTextObject.Rotation - SlashAtt.Rotation, Vector3d.ZAxis, OutPoint)
                                    For Each AttributeReference As AttributeReference In BlockAtts
                                        ' Order matters: the displacement must run before the
                                        ' rotation, since the rotation centre is the slash's
                                        ' target point.
                                        AttributeReference.TransformBy(ResultMatrix)
                                        AttributeReference.TransformBy(ResultMatrix2)
                                        AttributeReference.Draw()
                                    Next
                                    Try
                                        ' A failure here is only reported; the attribute moves
                                        ' already made stay in the transaction.
                                        DBTextObject.LayerId = createLayer(TrAct, AcadDoc.Database, TextRemoveLayerName)
                                    Catch ex As Exception
                                        MessageAdd(getResStr(getResStr("Error changing text-layer to ") & "'AN_OLD_SYMB'"), "TORTERIO.Symbolica.ELVONIAInternal.AttAllMoveRotate_Reduktion", ex, MsgTypes.All, False)
                                    End Try
                                Else
                                    ' Nothing is changed for this block; the loop continues with
                                    ' the next pick.
                                    AcSendMessage(vbCr & "Reduction-symbol has no attribute with '/'")
                                End If
                                BlockAtts.Dispose()
                                BlockAtts = Nothing
                            Else
                                ' The attributes are not touched and the next block can be picked.
                                AcSendMessage(vbCr & "Text has no '/' included")
                            End If
                        Else
                            ' Cancelling the text pick ends the command and commits earlier work.
                            Exit Do
                        End If
                    Else
                        ' Any block other than ELVONIA_6Q2C23 is refused and the loop continues.
                        AcSendMessage(vbCr & "Block is no reduction-symbol")
                    End If
                Else
                    Exit Do
                End If
            Loop

            ' Commits all alignments done in this run.
            TrAct.Commit()

        Catch ex As Exception
            MessageAdd(getResStr("unknown Error"), "TORTERIO.Symbolica.ELVONIAInternal.Text2FirstAtt", ex, MsgTypes.All, False)
        Finally
            If TrAct IsNot Nothing Then
                TrAct.Dispose()
                TrAct = Nothing
            End If

            If DocLock IsNot Nothing Then
                DocLock.Dispose()
                DocLock = Nothing
            End If

            DocEvents.EventsActive = EventsActiveBeforeCommand
        End Try
    End Sub

    ''' <summary>
    ''' Rotates picked texts and blocks in 90° steps about their insertion point.
    ''' </summary>
    Public Shared Sub Rotate90_BasePoint()
        rotate90_WithOptions(True)
    End Sub

    ''' <summary>
    ''' Rotates picked texts and blocks in 90° steps about the centre of their extents.
    ''' </summary>
    Public Shared Sub Rotate90_GeomCenter()
        rotate90_WithOptions(False)
    End Sub

    ''' <summary>
    ''' Inserts a label block on the pipe curve lying between two picked texts, at the crossing
    ''' point and turned along the curve there. Only a valid insertion is committed; every other
    ''' path disposes the transaction and leaves the drawing unchanged. This command does not switch
    ''' the DocEvents flag.
    ''' </summary>
    Public Shared Sub LtgBlkSet()
        Dim AcadDoc As Document = Nothing
        Dim DocLock As DocumentLock = Nothing
        Dim TrAct As Transaction = Nothing

        Try

            AcadDoc = AcadDocument_Current

            DocLock = AcadDoc.LockDocument()
            TrAct = AcadDoc.TransactionManager.StartTransaction()

            Dim TextObject1 As DBText = Nothing
            Dim TextObject2 As DBText = Nothing
            Dim CurveObject As Curve = Nothing

            ' The second text is requested only after a first one was picked.
            TextObject1 = selectSingle_byGeomName(TrAct, AcadDoc, Symbolica_UiMain.getResStr("Select") & " Text 1: ", GetType(DBText).ToString, OpenMode.ForRead)
            If TextObject1 IsNot Nothing Then
                TextObject2 = selectSingle_byGeomName(TrAct, AcadDoc, Symbolica_UiMain.getResStr("Select") & " Text 2: ", GetType(DBText).ToString, OpenMode.ForRead)
            End If

            If TextObject1 IsNot Nothing AndAlso TextObject2 IsNot Nothing Then
                Dim T1CenterPnt As Point3d = getGeomCenterPoint(TextObject1)
                Dim T2CenterPnt As Point3d = getGeomCenterPoint(TextObject2)

                ' The fence runs from centre to centre of the two texts, so only objects crossing
                ' the gap between them are found.
                Dim FencePnts As Point3dCollection = New Point3dCollection
                FencePnts.Add(T1CenterPnt)
                FencePnts.Add(T2CenterPnt)

                Dim SelSet As Bricscad.EditorInput.SelectionSet = getSelectionSet_Fence(AcadDoc.Editor, "*", True, FencePnts)
                If SelSet IsNot Nothing AndAlso
                    SelSet.Count > 0 Then
                    For Each ObjId As ObjectId In SelSet.GetObjectIds
                        Dim dbObj As DBObject = getObjectByObjectID(TrAct, ObjId)
                        ' The first curve in selection order is taken; the texts themselves are
                        ' DBText and never match.
                        If dbObj IsNot Nothing AndAlso TypeOf dbObj Is Curve Then
                            CurveObject = dbObj
                            Exit For
                        End If
                    Next
                End If

                Dim DocRotPnt As Point3d = Point3d.Origin
                Dim DocRotAngle As Double = 0

                If CurveObject IsNot Nothing Then
                    ' A temporary line that is never added to the drawing, used only to intersect
                    ' with the curve and disposed right after.
                    Dim FenceLine As New Line(T1CenterPnt, T2CenterPnt)
                    Dim Pnts As Point3dCollection = getIntersectPoints(CurveObject, FenceLine, Intersect.OnBothOperands)
                    If Pnts IsNot Nothing AndAlso Pnts.Count > 0 Then
                        ' The first intersection point becomes the insertion point when the curve
                        ' crosses the line more than once.
                        DocRotPnt = Pnts(0)
                        Dim CrvDist As Double = CurveObject.GetDistAtPoint(DocRotPnt)
                        ' The direction is read from two points 0.1 either side along the curve;
                        ' at distance 50 these are at 49.9 and 50.1, so the block follows the
                        ' curve's local tangent.
                        DocRotAngle = getAngle(CurveObject.GetPointAtDist(CrvDist - 0.1), CurveObject.GetPointAtDist(CrvDist + 0.1))
                    End If

                    If FenceLine IsNot Nothing Then
                        FenceLine.Dispose()
                        FenceLine = Nothing
                    End If
                End If

                ' The origin serves as the "not found" marker, so a crossing lying exactly at the
                ' origin inserts nothing.
                If CurveObject IsNot Nothing AndAlso DocRotPnt <> Point3d.Origin Then

                    Dim BlkDefName As String = ""
                    Dim BlkPoint As Point3d = DocRotPnt
                    Dim BlkRefLayerId As ObjectId
                    Dim BlkDefFileName As String

                    ' Labels whose first hyphen is after index 5 get the ELVONIA_WH1A02 block,
                    ' shifted 10 units back along the curve. "ABCDEF-1" has its hyphen at 6 and
                    ' takes this branch. Text with no hyphen gives -1 and takes the other branch.
                    If TextObject1.TextString.IndexOf("-") > 5 Then
                        ' Both block choices use DocRotAngle; only this one moves the insertion
                        ' point along the curve and uses its own layer.
                        BlkDefName = "ELVONIA_WH1A02"
                        BlkPoint = getPolarPoint(DocRotPnt, -10, DocRotAngle)
                        BlkRefLayerId = createLayer(TrAct, AcadDoc.Database, "H_LGR_GRA_BES_")
                    Else
                        BlkDefName = "ELVONIA_WF1F01"
                        BlkRefLayerId = createLayer(TrAct, AcadDoc.Database, "AN_NEW_ltglabel")
                    End If

                    ' Resolves the block name to a file in the symbol directory from the settings,
                    ' after replacing the "<TORTERIOAcadAppsPath>" placeholder with the
                    ' applications path setting. An empty result means no file was found and
                    ' nothing is inserted.
                    BlkDefFileName = BlockNameToFullName(TrAct, AcadDoc, BlkDefName, New String() {My.Settings.Symbolica_SymbolBaseDirectory.Replace("<TORTERIOAcadAppsPath>", My.Settings.TORTERIOAcadAppsPath)}, True)
                    If BlkDefFileName.Length > 0 Then
                        ' The block goes into model space at unit scale, on the layer chosen
                        ' above, turned to the curve direction.
                        Dim BlkRefObjId As ObjectId = BlockRefInsert(TrAct, AcadDoc, getModelSpace(TrAct, AcadDoc.Database, OpenMode.ForWrite), BlkDefFileName, BlkPoint, BlkRefLayerId, New Scale3d(1, 1, 1), DocRotAngle, True)
                        If BlkRefObjId.IsValid Then
                            ' Committing only for a valid id keeps a failed insertion from leaving
                            ' the created layer behind.
                            TrAct.Commit()
                        End If
                    End If

                End If
            End If

        Catch ex As Exception
            ' An exception skips the commit, so neither layers nor the block remain.
            MessageAdd(getResStr("unknown Error"), "TORTERIO.Symbolica.ELVONIAInternal.LtgBlkSet", ex, MsgTypes.All, False)
        Finally
            If TrAct IsNot Nothing Then
                TrAct.Dispose()
                TrAct = Nothing
            End If

            If DocLock IsNot Nothing Then
                DocLock.Dispose()
                DocLock = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Puts every ELVONIA_WF1F01 and ELVONIA_WF1I01 label block on a layer derived from its line
    ''' number, and gives the first curve found at the block's insertion point the same layer and
    ''' the block's colour.
    ''' </summary>
    Public Shared Sub LtgLayerSet()

        Dim AcadDoc As Document = Nothing
        Dim DocLock As DocumentLock = Nothing
        Dim TrAct As Transaction = Nothing
        Dim EventsActiveBeforeCommand As Boolean = DocEvents.EventsActive

        Try

            DocEvents.EventsActive = False

            ' ZoomExtents
            Dim AcadApp As BricscadApp.AcadApplication = AcadAppCOM
            ' Zooms to the drawing extents before any selection, so the point searches below see
            ' the whole drawing on screen.
            AcadApp.ZoomExtents()

            AcadDoc = AcadDocument_Current

            DocLock = AcadDoc.LockDocument()
            TrAct = AcadDoc.TransactionManager.StartTransaction()

            Dim OldLtgNoString As String
            Dim NewLayerName As String
            Dim BlockBaseNameString As String
            ' Selects only the two label blocks named in the list.
            Dim SelSet As Bricscad.EditorInput.SelectionSet = getSelectionSet_ByBlockNames(AcadDoc.Editor, "ELVONIA_WF1F01,ELVONIA_WF1I01", "*", True, False)

            If SelSet IsNot Nothing AndAlso SelSet.GetObjectIds.Length > 0 Then
                For Each ObjectId As ObjectId In SelSet.GetObjectIds
                    If ObjectId.IsValid AndAlso Not ObjectId.IsErased Then
                        Dim BlkRef As BlockReference = getObjectByObjectID(TrAct, ObjectId, OpenMode.ForWrite)
                        BlockBaseNameString = getBlockName(TrAct, BlkRef)
                        OldLtgNoString = ""
                        ' This comparison is case-sensitive, unlike the uppercased comparisons in
                        ' other commands.
                        If BlockBaseNameString = "ELVONIA_WF1F01" Then
                            OldLtgNoString = BlockRefGetAttValue(TrAct, BlkRef.AttributeCollection, "ROHRKLASSE_ELVONIA06")
                        ElseIf BlockBaseNameString = "ELVONIA_WF1I01" Then
                            OldLtgNoString = BlockRefGetAttValue(TrAct, BlkRef.AttributeCollection, "LEITUNGSNUMMER")
                        End If

                        ' Blocks without a line number value are left untouched.
                        If OldLtgNoString.Trim.Length > 0 Then
                            ' Requires the hyphen at index 3 or later, so the part before it has
                            ' at least three characters for Mid below.
                            If OldLtgNoString.IndexOf("-") >= 3 Then
                                Dim StrArr() As String = OldLtgNoString.Split("-")
                                ' Val reads the leading digits after the first hyphen: "XY7-21"
                                ' gives 21, and "21A" would also give 21.
                                Dim LineNo As Integer = Val(StrArr(1))
                                ' The third character before the hyphen is passed as the first
                                ' argument; for "XY7-21" it is "7", and
                                ' getLayerNameByFluidCode("7", 21) yields "H_70D_GRA_BES_".
                                Dim LtgCode As String = Mid(StrArr(0), 3, 1)
                                NewLayerName = getLayerNameByFluidCode(LtgCode, LineNo, False)
                                If NewLayerName IsNot Nothing AndAlso NewLayerName.Length > 0 Then
                                    Dim NewLayerId As ObjectId = createLayer(TrAct, AcadDoc.Database, NewLayerName)
                                    If NewLayerId.IsValid Then
                                        BlkRef.LayerId = NewLayerId
                                    End If
                                    ' Looks for objects within 0.5 of the block's insertion point
                                    ' to find the pipe the label sits on.
                                    Dim SelSet2 As ObjectIdCollection = getSelectionSet_atPoint(AcadDoc.Editor, BlkRef.Position, 0.5)
                                    If SelSet2 IsNot Nothing AndAlso SelSet2.Count > 0 Then
                                        For Each ObjId2 As ObjectId In SelSet2
                                            If ObjId2.IsValid AndAlso Not ObjId2.IsErased Then
                                                Dim DBObj As DBObject = getObjectByObjectID(TrAct, ObjId2, OpenMode.ForWrite)
                                                If TypeOf (DBObj) Is Curve Then
                                                    DirectCast(DBObj, Entity).LayerId = NewLayerId
                                                    DirectCast(DBObj, Entity).Color = BlkRef.Color
                                                    ' Only the first curve found is changed; further
                                                    ' curves at the same point keep their layer.
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                    End If
                                End If
                            End If
                        End If

                    End If
                Next
                ' Commits whenever the selection had blocks, even if none of them could be
                ' changed.
                TrAct.Commit()
            End If

        Catch ex As Exception
            ' An exception skips the commit, so no block or curve keeps a new layer.
            MessageAdd(getResStr("unknown Error"), "TORTERIO.Symbolica.ELVONIAInternal.LtgLayerSet", ex, MsgTypes.All, False)
        Finally
            If TrAct IsNot Nothing Then
                TrAct.Dispose()
                TrAct = Nothing
            End If

            If DocLock IsNot Nothing Then
                DocLock.Dispose()
                DocLock = Nothing
            End If

            DocEvents.EventsActive = EventsActiveBeforeCommand
        End Try
    End Sub

    ''' <summary>
    ''' Spreads layers between touching lines and polylines: each one is probed at both ends with a
    ''' 0.25 tolerance through checkEntAtPnt. All checks share one transaction, so a layer copied
    ''' earlier in the loop is seen by later checks, and the result along a chain depends on
    ''' selection order.
    ''' </summary>
    Public Shared Sub NeighboursLayerSet()

        Dim AcadDoc As Document = Nothing
        Dim DocLock As DocumentLock = Nothing
        Dim TrAct As Transaction = Nothing
        Dim EventsActiveBeforeCommand As Boolean = DocEvents.EventsActive

        Try

            DocEvents.EventsActive = False

            ' ZoomExtents
            Dim AcadApp As BricscadApp.AcadApplication = AcadAppCOM
            ' Brings the whole drawing into view before the point searches run.
            AcadApp.ZoomExtents()

            AcadDoc = AcadDocument_Current

            DocLock = AcadDoc.LockDocument()
            TrAct = AcadDoc.TransactionManager.StartTransaction()

            Dim Counter As Integer = 0

            ' Lines and both polyline kinds are all curves, so the DirectCast to Curve below
            ' cannot fail on them.
            Dim SelSet As Bricscad.EditorInput.SelectionSet = getSelectionSet_ByObjectType(AcadDoc.Editor, "LINE,LWPOLYLINE,POLYLINE", "*", True, False)

            If SelSet IsNot Nothing AndAlso SelSet.Count > 0 Then
                For Each ObjectId As ObjectId In SelSet.GetObjectIds
                    If ObjectId.IsValid AndAlso Not ObjectId.IsErased Then
                        ' Opened for read; checkEntAtPnt reopens it for write when its layer has
                        ' to change.
                        Dim BaseEntity As Entity = getObjectByObjectID(TrAct, ObjectId, OpenMode.ForRead)
                        ' The pattern needs one character, "_", three, "_", three, "_", three,
                        ' then anything; "H_70D_GRA_BES_" matches. Such an entity pushes its layer
                        ' onto its neighbour instead of taking one.
                        If BaseEntity.Layer Like "?_???_???_???*" Then  'Live-Pipe found
                            checkEntAtPnt(TrAct, AcadDoc, BaseEntity, DirectCast(BaseEntity, Curve).StartPoint, 0.25, False, False)
                            checkEntAtPnt(TrAct, AcadDoc, BaseEntity, DirectCast(BaseEntity, Curve).EndPoint, 0.25, False, False)
                        Else
                            ' Reverse = True: this entity takes the layer of a single line-type
                            ' neighbour at its end, block references excluded.
                            checkEntAtPnt(TrAct, AcadDoc, BaseEntity, DirectCast(BaseEntity, Curve).StartPoint, 0.25, True, False)
                            checkEntAtPnt(TrAct, AcadDoc, BaseEntity, DirectCast(BaseEntity, Curve).EndPoint, 0.25, True, False)
                        End If
                        ' Counts checked entities; progress is written every 10.
                        Counter += 1
                        If Counter Mod 10 = 0 Then
                            AcSendMessage(vbCr & "Entities cross-checked: " & Counter.ToString, False)
                        End If
                    End If
                Next
                ' Commits only when the selection had entities; the final count is reported either
                ' way.
                TrAct.Commit()
            End If

            ' Reports the total after the loop, including 0 when nothing was selected.
            AcSendMessage(vbCr & "Entities cross-checked: " & Counter.ToString)

        Catch ex As Exception
            MessageAdd(getResStr("unknown Error"), "TORTERIO.Symbolica.ELVONIAInternal.NeighboursLayerSet", ex, MsgTypes.All, False)
        Finally
            If TrAct IsNot Nothing Then
                TrAct.Dispose()
                TrAct = Nothing
            End If

            If DocLock IsNot Nothing Then
                DocLock.Dispose()
                DocLock = Nothing
            End If

            DocEvents.EventsActive = EventsActiveBeforeCommand
        End Try
    End Sub

    ''' <summary>
    ''' Gives each listed symbol block the layer of the single line or block found at its insertion
    ''' point within 0.05, unless the block already sits on a layer matching the "?_???_???_???*"
    ''' pattern.
    ''' </summary>
    Public Shared Sub LtgBlockSet2()

        Dim AcadDoc As Document = Nothing
        Dim DocLock As DocumentLock = Nothing
        Dim TrAct As Transaction = Nothing
        Dim EventsActiveBeforeCommand As Boolean = DocEvents.EventsActive

        Try

            DocEvents.EventsActive = False

            ' ZoomExtents
            Dim AcadApp As BricscadApp.AcadApplication = AcadAppCOM
            AcadApp.ZoomExtents()

            AcadDoc = AcadDocument_Current

            DocLock = AcadDoc.LockDocument()
            TrAct = AcadDoc.TransactionManager.StartTransaction()

            Dim Counter As Integer = 0

            ' Only these five block names are checked.
            Dim SelSet As Bricscad.EditorInput.SelectionSet = getSelectionSet_ByBlockNames(AcadDoc.Editor, "ELVONIA_WF1B04,ELVONIA_WF1G01,ELVONIA_WF1G02,ELVONIA_6Q2C08,ELVONIA_6Q2C01", "*", True, False)

            If SelSet IsNot Nothing AndAlso SelSet.GetObjectIds.Length > 0 Then
                For Each ObjectId As ObjectId In SelSet.GetObjectIds
                    If ObjectId.IsValid AndAlso Not ObjectId.IsErased Then
                        ' The block is opened for write, and checkEntAtPnt is passed it as the
                        ' base entity.
                        Dim BaseBlockRef As BlockReference = getObjectByObjectID(TrAct, ObjectId, OpenMode.ForWrite)
                        Dim BaseEntity As Entity = BaseBlockRef
                        ' Reverse with block references included: the neighbour may be a line-type
                        ' object or another block reference.
                        checkEntAtPnt(TrAct, AcadDoc, BaseEntity, BaseBlockRef.Position, 0.05, True, True)
                        Counter += 1
                        If Counter Mod 10 = 0 Then
                            AcSendMessage(vbCr & "Entities cross-checked: " & Counter.ToString, False)
                        End If
                    End If
                Next
                ' Commits whenever blocks were selected, even if no layer changed.
                TrAct.Commit()
            End If

            AcSendMessage(vbCr & "Entities cross-checked: " & Counter.ToString)

        Catch ex As Exception
            ' An exception skips the commit, so no block keeps a new layer.
            MessageAdd(getResStr("unknown Error"), "TORTERIO.Symbolica.ELVONIAInternal.NeighboursLayerSet", ex, MsgTypes.All, False)
        Finally
            If TrAct IsNot Nothing Then
                TrAct.Dispose()
                TrAct = Nothing
            End If

            If DocLock IsNot Nothing Then
                DocLock.Dispose()
                DocLock = Nothing
            End If

            DocEvents.EventsActive = EventsActiveBeforeCommand
        End Try
    End Sub

    ''' <summary>
    ''' Stretches or trims the ends of lines and polylines so they meet the outline of a symbol
    ''' block lying within 2.5 of that end. IndexMod counts changed ends, up to two per curve.
    ''' </summary>
    Public Shared Sub ExtendLineToSymbol()

        Dim AcadDoc As Document = Nothing
        Dim DocLock As DocumentLock = Nothing
        Dim TrAct As Transaction = Nothing
        Dim EventsActiveBeforeCommand As Boolean = DocEvents.EventsActive

        Try

            DocEvents.EventsActive = False

            ' ZoomExtents
            Dim AcadApp As BricscadApp.AcadApplication = AcadAppCOM
            AcadApp.ZoomExtents()

            AcadDoc = AcadDocument_Current

            DocLock = AcadDoc.LockDocument()
            TrAct = AcadDoc.TransactionManager.StartTransaction()

            Dim IndexAll As Integer = 0
            Dim IndexMod As Integer = 0

            ' Only lines and polylines are processed; all are opened for write so their end points
            ' can be set.
            Dim SelSet As Bricscad.EditorInput.SelectionSet = getSelectionSet_ByObjectType(AcadDoc.Editor, "LINE,LWPOLYLINE,POLYLINE", "*", True, False)
            If SelSet IsNot Nothing AndAlso SelSet.GetObjectIds.Length > 0 Then
                For Each ObjectId As ObjectId In SelSet.GetObjectIds
                    If ObjectId.IsValid AndAlso Not ObjectId.IsErased Then
                        Dim Crv As Curve = getObjectByObjectID(TrAct, ObjectId, OpenMode.ForWrite)
                        ' RetPnt is only meaningful when findIntersection returns True; its value
                        ' is overwritten on each success.
                        Dim RetPnt As Point3d = Point3d.Origin
                        ' The start is handled first, so the end point check below already sees a
                        ' moved start.
                        If findIntersection(TrAct, AcadDoc, Crv, Crv.StartPoint, 2.5, RetPnt) Then
                            Crv.StartPoint = RetPnt
                            IndexMod += 1
                        End If
                        If findIntersection(TrAct, AcadDoc, Crv, Crv.EndPoint, 2.5, RetPnt) Then
                            Crv.EndPoint = RetPnt
                            IndexMod += 1
                        End If
                        ' Progress is written every 10 curves with the running count of changed
                        ' ends.
                        IndexAll += 1
                        If IndexAll Mod 10 = 0 Then
                            AcSendMessage(vbCr & "Entities checked: " & IndexAll.ToString & " / modifications: " & IndexMod.ToString, False)
                        End If
                    End If
                Next

                ' Commits whenever curves were selected.
                TrAct.Commit()

            End If
            AcSendMessage(vbCr & "Entities checked: " & IndexAll.ToString & " / modifications: " & IndexMod.ToString)
        Catch ex As Exception
            ' An exception skips the commit, so every moved end of this run is rolled back.
            MessageAdd(getResStr("unknown Error"), "TORTERIO.Symbolica.ELVONIAInternal.ExtendLineToSymbol", ex, MsgTypes.All, False)
        Finally
            If TrAct IsNot Nothing Then
                TrAct.Dispose()
                TrAct = Nothing
            End If

            If DocLock IsNot Nothing Then
                DocLock.Dispose()
                DocLock = Nothing
            End If

            DocEvents.EventsActive = EventsActiveBeforeCommand
        End Try
    End Sub
#Region "Private Member"
    ''' <summary>
    ''' Finds where a curve end meets the block drawn at it. The search first runs at half the
    ''' tolerance and widens to the full tolerance only if it finds fewer than two objects. It acts
    ''' only when exactly two objects are found, the curve and one other. If that other is a
    ''' BlockReference, the curve is intersected with it extended, and the intersection nearest the
    ''' end is returned when it lies more than 0 and at most Tol away. Any exception is swallowed
    ''' and yields False.
    ''' </summary>
    Private Shared Function findIntersection(ByRef TrAct As Transaction, ByRef AcadDoc As Document, ByRef Curve As Curve, Pnt As Point3d, Tol As Double, ByRef RetPnt As Point3d) As Boolean
        findIntersection = False
        Try
            Dim EntSS As ObjectIdCollection = getSelectionSet_atPoint(AcadDoc.Editor, Pnt, Tol / 2)
            ' With Tol 2.5 the first search uses 1.25; a search that already finds two or more
            ' objects is not widened.
            If EntSS Is Nothing OrElse EntSS.Count < 2 Then
                EntSS = getSelectionSet_atPoint(AcadDoc.Editor, Pnt, Tol)
            End If

            ' More than one other object at the end makes the match ambiguous, so nothing is
            ' changed.
            If EntSS IsNot Nothing AndAlso EntSS.Count = 2 Then
                For Each ObjectId As ObjectId In EntSS
                    If ObjectId.IsValid AndAlso Not ObjectId.IsErased AndAlso
                    Not ObjectId.Handle.Value = Curve.Handle.Value Then

                        Dim SymbolEnt As Entity = getObjectByObjectID(TrAct, ObjectId)
                        ' An exact type test, so types derived from BlockReference are not
                        ' accepted.
                        If SymbolEnt.GetType.Equals(GetType(BlockReference)) Then
                            ' ExtendThis extends the curve but not the block, so an end short of
                            ' the symbol can still meet it.
                            Dim Pnts As Point3dCollection = getIntersectPoints(Curve, SymbolEnt, Intersect.ExtendThis)
                            If Pnts IsNot Nothing AndAlso Pnts.Count > 0 Then
                                Dim NearestPnt As Point3d = getNearestPointInCollection(Pnt, Pnts)
                                ' An end already on the block outline gives distance 0 and counts
                                ' as no change.
                                If NearestPnt.DistanceTo(Pnt) > 0 Then
                                    ' For an end at (0,0) and a crossing at (1.8,0) with Tol 2.5,
                                    ' RetPnt becomes (1.8,0) and True is returned.
                                    If Pnt.DistanceTo(NearestPnt) <= Tol Then
                                        RetPnt = NearestPnt
                                        findIntersection = True
                                    End If
                                End If
                            End If
                        End If

                        ' Stops after the first object other than the curve, whether or not it was
                        ' a block.
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Probes the point and, when exactly one other object is left, copies a layer between that
    ''' neighbour and BaseEnt: forward from BaseEnt to the neighbour, or in reverse from the
    ''' neighbour to BaseEnt. Returns True only when a layer changed. Exceptions are swallowed and
    ''' give False.
    ''' </summary>
    Private Shared Function checkEntAtPnt(ByRef TrAct As Transaction, ByRef AcadDoc As Document,
    ByRef BaseEnt As Entity, Pnt As Point3d, Tol As Double, Reverse As Boolean, ReverseIncludeBlockRefs As Boolean) As Boolean
        checkEntAtPnt = False
        Try
            Dim EntCollection As ObjectIdCollection
            Dim EntDBObject As DBObject
            Dim NeighbourEnt As Entity

            ' All objects within Tol of Pnt, which normally include BaseEnt itself.
            EntCollection = getSelectionSet_atPoint(AcadDoc.Editor, Pnt, Tol)
            ' Filtering runs only when more than one object was found. A single hit is not
            ' filtered, and if it is BaseEnt itself, the layer comparisons below find equal layers
            ' and change nothing.
            If EntCollection IsNot Nothing AndAlso EntCollection.Count > 1 Then
                ' Iterating backwards lets entries be removed without skipping the next unvisited
                ' one.
                For i As Integer = EntCollection.Count - 1 To 0 Step -1
                    Dim ObjId As ObjectId = EntCollection(i)
                    If ObjId.IsValid AndAlso Not ObjId.IsErased Then
                        If ObjId.Handle.Value = BaseEnt.Handle.Value Then
                            EntCollection.Remove(ObjId)
                        Else
                            EntDBObject = getObjectByObjectID(TrAct, ObjId)
                            ' Blocks named ELVONIA_WF1B04 never count as neighbours, so they
                            ' neither receive nor pass on a layer here.
                            If EntDBObject.GetType.Equals(GetType(BlockReference)) _
                            AndAlso getBlockName(TrAct, DirectCast(EntDBObject, BlockReference)) = "ELVONIA_WF1B04" Then
                                EntCollection.Remove(ObjId) 'Temporary LCFIX
                            End If
                        End If
                    End If
                Next
            End If
            ' Two or more neighbours are ambiguous, so nothing is changed.
            If EntCollection IsNot Nothing AndAlso EntCollection.Count = 1 Then
                NeighbourEnt = getObjectByObjectID(TrAct, EntCollection(0), OpenMode.ForWrite)

                ' Forward: the neighbour takes BaseEnt's layer, but only if it is not already on a
                ' layer matching the pattern.
                If Not Reverse Then
                    If Not NeighbourEnt.Layer Like "?_???_???_???*" Then  'No Live-Pipe found / just changing layer if this is not already
                        ' The type test uses the uppercased full type name, so any type whose name
                        ' contains LINE passes, including splines and polylines, as do block
                        ' references.
                        If (NeighbourEnt.GetType.ToString.ToUpper Like "*LINE*" OrElse
                        NeighbourEnt.GetType.ToString.ToUpper Like "*BLOCKREFERENCE*") AndAlso
                            Not NeighbourEnt.Layer = BaseEnt.Layer Then
                            NeighbourEnt.Layer = BaseEnt.Layer
                            checkEntAtPnt = True
                        End If
                    End If

                Else
                    'Reverse
                    If Not ReverseIncludeBlockRefs Then
                        If Not BaseEnt.Layer Like "?_???_???_???*" Then  'No Live-Pipe found
                            ' Reverse without blocks: only a line-type neighbour can hand its
                            ' layer to BaseEnt, and only when BaseEnt is not on a pattern layer.
                            If NeighbourEnt.GetType.ToString.ToUpper Like "*LINE*" AndAlso
                            Not NeighbourEnt.Layer = BaseEnt.Layer Then
                                ' BaseEnt may have been opened for read by the caller, so it is
                                ' fetched again for write before its layer is set.
                                Dim dbEnt As Entity = getEntityByObjectID(TrAct, BaseEnt.ObjectId, OpenMode.ForWrite)
                                dbEnt.Layer = NeighbourEnt.Layer
                                checkEntAtPnt = True
                            End If
                        End If

                    Else
                        'Reverse
                        If Not BaseEnt.Layer Like "?_???_???_???*" Then  'No Live-Pipe found
                            ' Reverse with blocks: block references count as neighbours as well.
                            If (NeighbourEnt.GetType.ToString.ToUpper Like "*LINE*" OrElse
                            NeighbourEnt.GetType.ToString.ToUpper Like "*BLOCKREFERENCE*") AndAlso
                            Not NeighbourEnt.Layer = BaseEnt.Layer Then
                                Dim dbEnt As Entity = getEntityByObjectID(TrAct, BaseEnt.ObjectId, OpenMode.ForWrite)
                                dbEnt.Layer = NeighbourEnt.Layer
                                checkEntAtPnt = True
                            End If
                        End If

                    End If

                End If

            End If
        Catch ex As Exception

        End Try


    End Function

    ''' <summary>
    ''' Lets the user pick texts or blocks and turn each by 90° per answer about its insertion point
    ''' or extents centre. The chosen direction becomes the default for the next answer and the next
    ''' object. The result is set to True at the start and not changed.
    ''' </summary>
    Private Shared Function rotate90_WithOptions(RotAboutBasePoint As Boolean) As Boolean
        rotate90_WithOptions = True
        Dim AcadDoc As Document = Nothing
        Dim DocLock As DocumentLock = Nothing
        Dim TrAct As Transaction = Nothing
        Dim EventsActiveBeforeCommand As Boolean = DocEvents.EventsActive

        Try
            DocEvents.EventsActive = False

            AcadDoc = AcadDocument_Current

            DocLock = AcadDoc.LockDocument()
            TrAct = AcadDoc.TransactionManager.StartTransaction()

            ' Kept outside both loops, so the last direction used is offered as the default for
            ' later objects.
            Dim RotToggle As String = "+"

            Do
                ' Accepts single-line text, multiline text and block references.
                Dim Ent As Entity = selectSingle_byGeomName(TrAct, AcadDoc, Symbolica_UiMain.getResStr("Select Block/Text:") & " ", New String() {GetType(DBText).ToString, GetType(MText).ToString, GetType(BlockReference).ToString}, OpenMode.ForWrite)
                If Ent IsNot Nothing Then
                    Dim BasePnt As Point3d
                    If RotAboutBasePoint Then
                        BasePnt = getBasePoint(Ent)
                    Else
                        BasePnt = getGeomCenterPoint(Ent)
                    End If
                    ' The point helpers return the origin on failure, so an object whose point
                    ' really lies at the origin also stops the command with this error.
                    If Not BasePnt.Equals(Point3d.Origin) Then
                        ' Each OK answer rotates once more, so answering "+" twice gives 180°; any
                        ' other status returns to picking objects.
                        Do
                            Dim PromptOpt As New PromptKeywordOptions(vbCrLf & Symbolica_UiMain.getResStr("Direction of 90°-Rotation"))
                            PromptOpt.AllowNone = True
                            PromptOpt.AppendKeywordsToMessage = True
                            PromptOpt.Keywords.Add("+")
                            PromptOpt.Keywords.Add("-")
                            PromptOpt.Keywords.Default = RotToggle
                            Dim PromptResult As PromptResult = AcadDoc.Editor.GetKeywords(PromptOpt)
                            If PromptResult.Status = PromptStatus.OK Then
                                RotToggle = PromptResult.StringResult
                                Dim ResultMatrix As Matrix3d
                                If RotToggle = "+" Then
                                    ResultMatrix = Matrix3d.Rotation(0.5 * Math.PI, Vector3d.ZAxis, BasePnt)
                                Else
                                    ResultMatrix = Matrix3d.Rotation(-0.5 * Math.PI, Vector3d.ZAxis, BasePnt)
                                End If
                                ' The rotation is about the fixed base point taken before the
                                ' loop, so repeated turns keep the same centre.
                                Ent.TransformBy(ResultMatrix)
                                Ent.Draw()
                            Else
                                Exit Do
                            End If
                        Loop
                    Else
                        ' Ends the command; rotations done on earlier objects are still committed.
                        MessageAdd(Symbolica_UiMain.getResStr("Error evaluating basepoint for rotation"), "TORTERIO.Symbolica.ELVONIAInternal.Rotate90")
                        Exit Do
                    End If
                Else
                    Exit Do
                End If
            Loop

            ' Commits every rotation made in this run.
            TrAct.Commit()

        Catch ex As Exception
            MessageAdd(getResStr("unknown Error"), "TORTERIO.Symbolica.ELVONIAInternal.rotate90_WithOptions", ex, MsgTypes.All, False)
        Finally
            If TrAct IsNot Nothing Then
                TrAct.Dispose()
                TrAct = Nothing
            End If

            If DocLock IsNot Nothing Then
                DocLock.Dispose()
                DocLock = Nothing
            End If

            DocEvents.EventsActive = EventsActiveBeforeCommand
        End Try
    End Function

    ''' <summary>
    ''' Picks the insertion point by exact runtime type: text position, MText location or block
    ''' position. Any other type, or an exception, gives the origin.
    ''' </summary>
    Private Shared Function getBasePoint(ByRef Ent As Entity) As Point3d
        getBasePoint = Point3d.Origin
        Try
            Select Case Ent.GetType.ToString
                Case GetType(DBText).ToString
                    getBasePoint = getTextPositionPoint(DirectCast(Ent, DBText))
                Case GetType(MText).ToString
                    getBasePoint = DirectCast(Ent, MText).Location
                Case GetType(BlockReference).ToString
                    getBasePoint = DirectCast(Ent, BlockReference).Position
            End Select

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Centre of the object's extents box: with corners (0,0,0) and (10,4,0) it returns (5,2,0). If
    ''' the extents cannot be read, it returns the origin.
    ''' </summary>
    Private Shared Function getGeomCenterPoint(ByRef Ent As Entity) As Point3d
        getGeomCenterPoint = Point3d.Origin
        Try
            Dim SP As New Point3d
            Dim EP As New Point3d
            If getObjectExtents(Ent, SP, EP) Then
                getGeomCenterPoint = New Point3d((SP.X + EP.X) / 2, (SP.Y + EP.Y) / 2, (SP.Z + EP.Z) / 2)
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Builds a layer name from prefix, three-letter abbreviation and suffix: ("7", 21) gives
    ''' "H_70D_GRA_BES_", ("5", 21) gives "H_99D_GRA_BES_", and (any, 39, True) gives
    ''' "M_BFL_GRA_TXT_". Every branch, Case Else included, sets an abbreviation, so an unknown code
    ''' yields "H_ERR_________".
    ''' </summary>
    Private Shared Function getLayerNameByFluidCode(Druck As String, FluidCode As Integer, Optional IsText As Boolean = False) As String
        Dim LayerPrefix As String = "H_"
        ' IsText only switches the suffix; the abbreviation is the same for text and graphics
        ' layers.
        Dim LayerSuffix As String = IIf(IsText, "_GRA_TXT_", "_GRA_BES_").ToString
        Dim FluidAbbr As String = ""
        Select Case FluidCode
            Case 11
                FluidAbbr = "EG3"
            Case 12
                FluidAbbr = "KWG"
            Case 13
                FluidAbbr = "KWF"
            Case 14
                FluidAbbr = "FLG"
            Case 15
                FluidAbbr = "BIT"
            Case 16
                FluidAbbr = "HGA"

            Case 21
                ' Code 21 is the only case that depends on the first argument; only "7" gives 70D,
                ' any other value gives 99D.
                FluidAbbr = IIf(Druck = "7", "70D", "99D").ToString
            Case 23
                FluidAbbr = "12D"
            Case 25
                FluidAbbr = "04D"
            Case 26
                FluidAbbr = "04K"
            Case 24
                FluidAbbr = "12K"
            Case 29
                FluidAbbr = "DKO"
            Case 22
                FluidAbbr = "HDK"

            Case 31
                FluidAbbr = "DEO"
            Case 32
                FluidAbbr = "PRW"
            Case 33
                FluidAbbr = "KWV"
            Case 34
                FluidAbbr = "KWR"
            Case 35
                FluidAbbr = "KZW"
            Case 36
                FluidAbbr = "ROW"
            Case 37
                FluidAbbr = "TRW"
            Case 38
                FluidAbbr = "KSW"
            Case 39
                FluidAbbr = "BFL"
                ' Code 39 is the only case that changes the prefix.
                LayerPrefix = "M_"

            Case 41
                FluidAbbr = "FLU"
            Case 42
                FluidAbbr = "ILU"
            Case 44
                FluidAbbr = "STS"
            Case 45
                FluidAbbr = "TLU"
            Case 49
                FluidAbbr = "VLU"

            Case 59
                FluidAbbr = "RAG"
            Case 61
                FluidAbbr = "ESG"
            Case 62
                FluidAbbr = "ESF"
            Case 67
                FluidAbbr = "FGA"

            Case 71
                FluidAbbr = "AOF"
            Case 72
                FluidAbbr = "AOH"
            Case 73
                FluidAbbr = "SLO"
            Case 74
                FluidAbbr = "SLM"
            Case 79
                FluidAbbr = "DSL"

            Case 81
                FluidAbbr = "LAU"
            Case 82
                FluidAbbr = "SAE"
            Case 83
                FluidAbbr = "INH"
            Case 84
                FluidAbbr = "PHP"
            Case 85
                FluidAbbr = "AMM"
            Case 86
                FluidAbbr = "WST"
            Case 88
                FluidAbbr = "SCH"
            Case 89
                FluidAbbr = "DEA"

            Case 91
                FluidAbbr = "SWF"
            Case 92
                FluidAbbr = "PEG"
            Case 94
                FluidAbbr = "MEH"
            Case 95
                FluidAbbr = "SAW"
            Case 96
                FluidAbbr = "TEW"
            Case 99
                FluidAbbr = "EKG"

            Case Else
                ' The suffix is also replaced, so these names never match a regular "_GRA_" layer.
                FluidAbbr = "ERR"
                LayerSuffix = "_________"

        End Select

        If FluidAbbr.Length > 0 Then
            Return LayerPrefix & FluidAbbr & LayerSuffix
        End If

        Return ""

    End Function

    ''' <summary>
    ''' Clones the attribute tagged CopyFrom_AttTag, renames it to AttTag trimmed and uppercased,
    ''' sets AttValue, and appends it to the block reference, which must already be open for write.
    ''' Nothing checks whether AttTag exists, so each call adds one more attribute. A missing source
    ''' tag or a failed append is reported, and False is returned.
    ''' </summary>
    Private Shared Function AddAttRef(ByRef TrAct As Transaction, ByRef BlRef As BlockReference, AttTag As String, AttValue As String, CopyFrom_AttTag As String) As Boolean
        AddAttRef = False
        Try
            Dim AttibuteRef As AttributeReference = BlockRefGetAttRef(TrAct, BlRef.AttributeCollection, CopyFrom_AttTag, OpenMode.ForRead)
            ' The clone copies position, style and layer from the source attribute, so the new one
            ' appears where the source does.
            Dim AttibuteRefNew As AttributeReference = AttibuteRef.Clone
            AttibuteRefNew.Tag = AttTag.Trim.ToUpper
            AttibuteRefNew.TextString = AttValue
            BlRef.AttributeCollection.AppendAttribute(AttibuteRefNew)
            ' Registers the appended clone with the transaction, so it is committed or discarded
            ' together with the caller's other edits.
            TrAct.AddNewlyCreatedDBObject(AttibuteRefNew, True)
            AddAttRef = True
        Catch ex As Exception
            MessageAdd(getResStr("Error creating AttributeReference"), "TORTERIO.Symbolica.ELVONIAInternal.AddAttRef", ex, MsgTypes.All, False)
        End Try
    End Function


#End Region


End Class
