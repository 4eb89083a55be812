' Keeps the class bound to the active drawing of a Bricscad document collection, collects the IDs
' of block references that are inserted or whose attribute references change, and reprocesses them
' once the edit is over. ObjectAppended and ObjectModified fill two ID queues; CommandEnded, or
' ImpliedSelectionChanged when no command runs, drains them through getStringsUnderlaying and
' TORTERIOBlockCalcAtt.updateDBObjColl and can then queue the surrounding geometry for gripping.
' The selection itself is applied later, when the editor goes quiescent, by a one-shot handler.
' Nothing runs until AcadDocColl is set, and every handler also needs both EventsActive and the
' internal flag that is switched off while the queues are being drained.
Imports Teigha.Geometry
Imports Teigha.DatabaseServices

Partial Public Class DocEvents

    Const DebugPrint_DocChange As Boolean = False
    Const DebugPrint_ObjectEvents As Boolean = True
    Const DebugPrint_ObjectRejectedEvents As Boolean = False

#Region "AutoCAD Doc and Application State"
    '###############################################################################################
    '###############################################################################################
    '###############################################################################################

    'The following Properties are listed here for better Organization of this MyModule.You only need to select one of them
    'to flip to them and see how I programmed this section. Follow the rest via "GoTo Def." commands...
    Private Shared WithEvents pAcadDocColl As Bricscad.ApplicationServices.DocumentCollection = Nothing
    ''' <summary>
    ''' Assigning these WithEvents fields detaches the Handles clauses below from the old object and
    ''' attaches them to the new one, so rebinding them in DocChanged moves the database, editor and
    ''' document handlers to the active drawing, and setting them to Nothing stops those handlers.
    ''' </summary>
    Private Shared WithEvents pAcadDocDB As Database = Nothing
    Private Shared WithEvents pAcadDocED As Bricscad.EditorInput.Editor = Nothing
    Private Shared WithEvents pAcadDoc As Bricscad.ApplicationServices.Document = Nothing

    ''' <summary>
    ''' Clears the internal flag first so no handler queues or drains while the queues are disposed,
    ''' then drops the bound objects; the WithEvents assignments unhook the Handles-based handlers.
    ''' </summary>
    Public Shared Sub myFinalize()
        On Error Resume Next
        pEventsActiveInternal = False
        ObjIDColl_finalize()
        pAcadDocDB = Nothing
        pAcadDocED = Nothing
        pAcadDoc = Nothing
        If pAcadDocColl IsNot Nothing Then
            pAcadDocColl = Nothing
        End If
        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' Setting the collection starts everything: the internal flag is cleared before the assignment
    ''' so no handler runs mid-swap, and DocChanged then binds the collection's active drawing and
    ''' sets the flag again only if one exists.
    ''' </summary>
    Public Shared Property AcadDocColl() As Bricscad.ApplicationServices.DocumentCollection
        Get
            Return pAcadDocColl
        End Get

        Set(ByVal value As Bricscad.ApplicationServices.DocumentCollection)
            pEventsActiveInternal = False
            pAcadDocColl = value
            DocChanged()
        End Set
    End Property

    ''' <summary>
    ''' pEventsActive is the public on/off switch; pEventsActiveInternal is cleared whenever no
    ''' drawing is bound or the queues are being drained, so writes made while draining are not
    ''' queued again. Handlers act only when both are True.
    ''' </summary>
    Shared pEventsActive As Boolean = False
    Shared pEventsActiveInternal As Boolean = False
    Public Shared Property EventsActive As Boolean
        Get
            Return pEventsActive
        End Get
        Set(value As Boolean)
            pEventsActive = value
        End Set
    End Property


    ''' <summary>
    ''' Rebinds to the collection's active drawing. The queues are disposed rather than cleared and
    ''' are created again lazily by the first ID added, so IDs from one drawing are never drained
    ''' against another.
    ''' </summary>
    Private Shared Sub DocChanged()
        pEventsActiveInternal = False
        ObjIDColl_finalize()
        ' A grip hand-off still pending in the previous drawing is dropped with its ids.
        If pAcadDocED IsNot Nothing Then RemoveHandler pAcadDocED.EnteringQuiescentState, AddressOf setObjsUnderlayingGripped_EventHandler
        psetObjsUnderlayingGripped_EventHandler_IsSet = False
        pObjsToGrip = {}
        ' With no collection or no active drawing, all three references become Nothing and the
        ' internal flag stays False, so no handler acts until a drawing becomes current.
        If pAcadDocColl IsNot Nothing AndAlso pAcadDocColl.MdiActiveDocument IsNot Nothing Then
            pAcadDoc = pAcadDocColl.MdiActiveDocument
            pAcadDocDB = pAcadDoc.Database
            pAcadDocED = pAcadDoc.Editor
            pEventsActiveInternal = True
            Dim bla As Boolean = False
        Else
            pAcadDocDB = Nothing
            pAcadDocED = Nothing
            pAcadDoc = Nothing
            Dim bla As Boolean = False
        End If
        TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.ExportUI.resetPropGrid(False)
    End Sub
#End Region 'AutoCAD Doc and Application State
    '###############################################################################################
    '###############################################################################################
    '###############################################################################################

#Region "AcadDoc_Events"
    ''' <summary>
    ''' Every switch of the current drawing goes through DocChanged, which drops the queued IDs of
    ''' the drawing left behind.
    ''' </summary>
    Private Shared Sub pAcadDocColl_DocumentBecameCurrent(ByVal sender As Object, ByVal e As Bricscad.ApplicationServices.DocumentCollectionEventArgs) Handles pAcadDocColl.DocumentBecameCurrent
        Dim bla As Boolean = False
        DocChanged()
    End Sub

    ''' <summary>
    ''' Only drops the references and stops the handlers when the drawing they are bound to closes;
    ''' another drawing closing leaves them. The queues stay until DocChanged or myFinalize disposes
    ''' them.
    ''' </summary>
    Private Shared Sub pAcadDocColl_DocumentToBeDestroyed(ByVal sender As Object, ByVal e As Bricscad.ApplicationServices.DocumentCollectionEventArgs) Handles pAcadDocColl.DocumentToBeDestroyed
        If e.Document IsNot pAcadDoc Then Exit Sub
        ' Setting the WithEvents fields to Nothing detaches their database, editor and document
        ' handlers from the closing drawing.
        pAcadDocDB = Nothing
        pAcadDocED = Nothing
        pAcadDoc = Nothing
        pEventsActiveInternal = False
    End Sub

#End Region 'AcadDoc_Events
    '###############################################################################################
    '###############################################################################################
    '###############################################################################################

#Region "Manage CObjID Collection"
    ''' <summary>
    ''' Both queues hold block reference IDs: appended ones directly, modified ones as owners of
    ''' changed attribute references. They stay Nothing until first use.
    ''' </summary>
    Shared pAppendedObjs As ObjectIdCollection = Nothing
    Shared pModifiedObjs As ObjectIdCollection = Nothing

    ''' <summary>
    ''' Creates whichever queue is missing; either Add method calls it, so afterwards both exist,
    ''' which ModifiedColl_AddObjID relies on when it checks pAppendedObjs.
    ''' </summary>
    Private Shared Sub ObjIDColl_initialize()
        If pModifiedObjs Is Nothing Then
            pModifiedObjs = New ObjectIdCollection
        End If
        If pAppendedObjs Is Nothing Then
            pAppendedObjs = New ObjectIdCollection
        End If
    End Sub

    Private Shared Sub ObjIDColl_finalize()
        If pAppendedObjs IsNot Nothing Then
            If Not (pAppendedObjs.IsDisposed) Then
                pAppendedObjs.Dispose()
            End If
            pAppendedObjs = Nothing
        End If
        If pModifiedObjs IsNot Nothing Then
            If Not (pModifiedObjs.IsDisposed) Then
                pModifiedObjs.Dispose()
            End If
            pModifiedObjs = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Duplicates are ignored, so a block appended twice before a drain is processed once.
    ''' </summary>
    Private Shared Sub AppendedColl_AddObjID(ByRef ObjID As ObjectId)
        If pAppendedObjs Is Nothing Then
            ObjIDColl_initialize()
        End If
        If Not (pAppendedObjs.Contains(ObjID)) Then
            pAppendedObjs.Add(ObjID)
        End If
    End Sub

    Private Shared Sub AppendedColl_AddFromAttRef(ByRef AttRef As AttributeReference)
        If AttRef IsNot Nothing AndAlso AttRef.OwnerId.IsValid Then
            AppendedColl_AddObjID(AttRef.OwnerId)
        End If
    End Sub

    ''' <summary>
    ''' An ID is rejected when invalid, erased or already in the appended queue. Example: inserting
    ''' a block and then editing its attributes in the same command queues the block once, in the
    ''' appended queue, so it is not updated twice.
    ''' </summary>
    Private Shared Sub ModifiedColl_AddObjID(ByRef ObjID As ObjectId)
        If pModifiedObjs Is Nothing Then
            ObjIDColl_initialize()
        End If
        If ObjID.IsValid AndAlso Not (ObjID.IsErased) AndAlso Not (pAppendedObjs.Contains(ObjID)) Then
            If Not (pModifiedObjs.Contains(ObjID)) Then
                pModifiedObjs.Add(ObjID)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The owner of an attribute reference is its block reference, so the block, not the attribute,
    ''' is queued.
    ''' </summary>
    Private Shared Sub ModifiedColl_AddFromAttRef(ByRef AttRef As AttributeReference)
        If AttRef IsNot Nothing AndAlso AttRef.OwnerId.IsValid Then
            ModifiedColl_AddObjID(AttRef.OwnerId)
        End If
    End Sub

#End Region 'Manage CObjID Collection
    '###############################################################################################
    '###############################################################################################
    '###############################################################################################

#Region "AutoCAD DB_Events"

    ''' <summary>
    ''' These are compared with GetType.Equals, which matches the exact type only; objects of
    ''' derived types are not treated as block or attribute references.
    ''' </summary>
    Private Shared BlRefType As Type = GetType(BlockReference)
    Private Shared AttRefType As Type = GetType(AttributeReference)
    Private Shared SeqEndType As Type = GetType(SequenceEnd)


    ''' <summary>
    ''' Queues newly appended block references; SequenceEnd and every other type are ignored.
    ''' </summary>
    Private Shared Sub pAcadDocDB_ObjectAppended(sender As Object, e As Teigha.DatabaseServices.ObjectEventArgs) Handles pAcadDocDB.ObjectAppended
        If pEventsActive AndAlso pEventsActiveInternal Then
            If e.DBObject IsNot Nothing Then
                If (e.DBObject).GetType.Equals(BlRefType) Then
                    Dim bla As Boolean = True
                    Debug.Print("Appended BlockReference: " & (e.DBObject).GetType.ToString & " " & Hex(e.DBObject.Handle.Value))
                    AppendedColl_AddObjID(e.DBObject.ObjectId)

                ElseIf (e.DBObject).GetType.Equals(SeqEndType) Then
                Else
                    Dim bla As Boolean = False
                End If
            End If
        End If
    End Sub

    Private Shared Sub pAcadDocDB_ObjectModified(sender As Object, e As Teigha.DatabaseServices.ObjectEventArgs) Handles pAcadDocDB.ObjectModified
        ' Skipped while TORTERIOBlockCalcAtt is active, so the attribute writes made by
        ' updateDBObjColl are not queued again.
        If pEventsActive AndAlso pEventsActiveInternal AndAlso Not (TORTERIOBlockCalcAtt.isActive) Then
            If e.DBObject IsNot Nothing Then
                ' Only attribute reference changes count; changes to the block reference itself
                ' are not queued.
                If (e.DBObject).GetType.Equals(AttRefType) Then
                    ModifiedColl_AddFromAttRef(CType(e.DBObject, AttributeReference))
                    Dim bla As Boolean = True
                    Debug.Print("Handled ObjectModified: " & (e.DBObject).GetType.ToString & " " & Hex(e.DBObject.Handle.Value))

                Else
                    Dim bla As Boolean = False
                End If
            End If
        End If
    End Sub
#End Region

    '###############################################################################################
    '###############################################################################################
    '###############################################################################################


#Region "AutoCAD Applikation Events"

    ''' <summary>
    ''' Drains the modified queue when the implied selection changes outside any command
    ''' (CommandInProgress is empty) and TORTERIOBlockCalcAtt is idle; inside a command,
    ''' CommandEnded does the draining instead.
    ''' </summary>
    Private Shared Sub pAcadDoc_ImpliedSelectionChanged(sender As Object, e As EventArgs) Handles pAcadDoc.ImpliedSelectionChanged
        If pEventsActiveInternal AndAlso pEventsActive AndAlso
            pAcadDoc.CommandInProgress = "" AndAlso
            Not (TORTERIOBlockCalcAtt.isActive) Then
            ' Cleared during the drain so the database writes done by the LISP call and
            ' updateDBObjColl, and any selection change they cause, are not handled again.
            pEventsActiveInternal = False

            If pModifiedObjs IsNot Nothing Then
                If pModifiedObjs.Count > 0 Then
                    getStringsUnderlaying(pAcadDoc, pModifiedObjs)
                    TORTERIOBlockCalcAtt.updateDBObjColl(pAcadDoc, pModifiedObjs, True)

                    If My.Settings.AcEvent_GripAfterModified Then
                        setObjsUnderlayingGripped(pAcadDoc, pModifiedObjs)
                    End If
                End If
            End If

            ' Both queues are cleared, so appended IDs gathered outside a command are dropped here
            ' without being processed.
            If pAppendedObjs IsNot Nothing Then pAppendedObjs.Clear()
            If pModifiedObjs IsNot Nothing Then pModifiedObjs.Clear()
            pEventsActiveInternal = True
        End If
    End Sub


    ''' <summary>
    ''' Drains both queues at the end of each command except QUIT, which leaves the queues and the
    ''' flag as they are.
    ''' </summary>
    Private Shared Sub pAcadDoc_CommandEnded(sender As Object, e As Bricscad.ApplicationServices.CommandEventArgs) Handles pAcadDoc.CommandEnded
        If pEventsActiveInternal AndAlso pEventsActive AndAlso Not (TORTERIOBlockCalcAtt.isActive) Then
            If e.GlobalCommandName <> "QUIT" Then
                pEventsActiveInternal = False

                ' After UNDO or AUDIT the queued IDs are cleared without being processed.
                If e.GlobalCommandName.ToUpper <> "UNDO" AndAlso
                   e.GlobalCommandName.ToUpper <> "AUDIT" Then

                    ' Appended blocks are drained before modified ones, each queue going through
                    ' the same text cloning, update and optional gripping.
                    If pAppendedObjs IsNot Nothing Then
                        If pAppendedObjs.Count > 0 Then
                            getStringsUnderlaying(pAcadDoc, pAppendedObjs)
                            TORTERIOBlockCalcAtt.updateDBObjColl(pAcadDoc, pAppendedObjs, True)

                            ' The properties tab's switch for gripping after an insert.
                            If My.Settings.Symbolica_GripGeomAfterInsert Then
                                setObjsUnderlayingGripped(pAcadDoc, pAppendedObjs)
                            End If
                        End If
                    End If

                    If pModifiedObjs IsNot Nothing Then
                        If pModifiedObjs.Count > 0 Then
                            getStringsUnderlaying(pAcadDoc, pModifiedObjs)
                            TORTERIOBlockCalcAtt.updateDBObjColl(pAcadDoc, pModifiedObjs, True)

                            ' When both queues grip, setObjsUnderlayingGripped adds to the pending
                            ' IDs, so the geometry of appended and modified blocks ends up in one
                            ' selection.
                            If My.Settings.AcEvent_GripAfterModified Then
                                setObjsUnderlayingGripped(pAcadDoc, pModifiedObjs)
                            End If
                        End If
                    End If
                End If

                If pAppendedObjs IsNot Nothing Then pAppendedObjs.Clear()
                If pModifiedObjs IsNot Nothing Then pModifiedObjs.Clear()

                ' Set again only after both queues are cleared, so nothing written during the
                ' drain is queued.
                pEventsActiveInternal = True
            End If

        End If
    End Sub

    ''' <summary>
    ''' Runs a LISP expression once for each valid, non-erased block reference in the collection,
    ''' holding a document lock and one transaction for the whole loop; both are disposed in Finally
    ''' whether or not the transaction commits.
    ''' </summary>
    Private Shared Sub getStringsUnderlaying(ByRef AcadDoc As Bricscad.ApplicationServices.Document, ByRef ObjIDColl As ObjectIdCollection)
        If ObjIDColl IsNot Nothing AndAlso ObjIDColl.Count > 0 Then

            Dim AcadDocLock As Bricscad.ApplicationServices.DocumentLock = Nothing
            Dim blBlockTransaction As Teigha.DatabaseServices.Transaction = Nothing
            Try
                AcadDocLock = AcadDoc.LockDocument
                blBlockTransaction = AcadDoc.TransactionManager.StartTransaction
                Dim clonedBlIds As New ObjectIdCollection
                For Each Obj As ObjectId In ObjIDColl
                    ' clonedBlIds makes sure each block gets the LISP call only once, even if
                    ' the same ID appears twice in the input.
                    If Obj.IsValid AndAlso Not (Obj.IsErased) AndAlso Not (clonedBlIds.Contains(Obj)) Then
                        Dim dbObj As DBObject = TORTERIOAcadConn.TORTERIOAcTools.getObjectByObjectID(blBlockTransaction, Obj, OpenMode.ForRead)
                        If (dbObj).GetType.Equals(BlRefType) Then
                            ' Hex gives the handle in uppercase hexadecimal without leading zeros,
                            ' the form handent takes; a handle value of 675 yields "2A3", so the
                            ' expression starts with (handent "2A3").
                            Dim blHandle As String = Hex(dbObj.Handle.Value)
                            Dim lispExpr As String = "(adr_textclone_block_mit_ersatztext (handent """ & blHandle & """) 'adr_textconvert ""III"" """")"
                            Dim lispResult As IntPtr
                            TORTERIOAcadConn.AcadVersionSpecific.acedEvaluateLisp(lispExpr, lispResult)
                            clonedBlIds.Add(dbObj.ObjectId)
                        End If
                    End If
                Next
                ' If an exception occurs, the catch reports it, the remaining IDs are not processed,
                ' and Dispose ends the transaction without committing.
                blBlockTransaction.Commit()
            Catch ex As Exception
                TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("Error cloning texts of the changed blocks", ex)
            Finally
                If blBlockTransaction IsNot Nothing Then
                    blBlockTransaction.Dispose()
                    blBlockTransaction = Nothing
                End If
                If AcadDocLock IsNot Nothing Then
                    AcadDocLock.Dispose()
                    AcadDocLock = Nothing
                End If
            End Try
        End If
    End Sub


    ''' <summary>
    ''' IDs waiting to be gripped; they build up across calls to setObjsUnderlayingGripped until the
    ''' quiescent-state handler selects and empties them. The flag keeps that handler attached at
    ''' most once.
    ''' </summary>
    Shared pObjsToGrip() As ObjectId = {}
    Shared psetObjsUnderlayingGripped_EventHandler_IsSet As Boolean = False

    ''' <summary>
    ''' Adds the entities lying within the extents of each block reference (the geometry the
    ''' symbol was set over) to the objects to grip and attaches the one-shot quiescent-state
    ''' handler once; the handler sets them as the implied selection.
    ''' </summary>
    Private Shared Sub setObjsUnderlayingGripped(Doc As Bricscad.ApplicationServices.Document, ObjIds As ObjectIdCollection)
        ' Starts from the IDs still pending, so a second call before the editor goes quiescent
        ' adds to them instead of replacing them.
        Dim Ids As New List(Of ObjectId)(pObjsToGrip)
        Using Tr As Transaction = Doc.TransactionManager.StartTransaction
            For Each BlId As ObjectId In ObjIds
                Dim BlRef As Entity = TORTERIOAcadConn.TORTERIOAcTools.getEntityByObjectID(Tr, BlId, OpenMode.ForRead)
                Dim BlMin, BlMax, EntMin, EntMax As Point3d
                If BlRef IsNot Nothing AndAlso TORTERIOAcadConn.TORTERIOAcTools.getObjectExtents(BlRef, BlMin, BlMax) Then
                    ' Walks every entity of the space that owns the block reference. An entity is
                    ' taken when its X/Y extents lie fully inside the block's; Z is ignored, and
                    ' input IDs and ones already collected are skipped. Example: block extents
                    ' (0,0) to (10,5); a line from (2,1) to (8,4) is taken, one ending at (12,4)
                    ' is not, since 12 > 10.
                    For Each Id As ObjectId In CType(Tr.GetObject(BlRef.OwnerId, OpenMode.ForRead), BlockTableRecord)
                        If Not ObjIds.Contains(Id) AndAlso Not Ids.Contains(Id) AndAlso
                           TORTERIOAcadConn.TORTERIOAcTools.getObjectExtents(TORTERIOAcadConn.TORTERIOAcTools.getEntityByObjectID(Tr, Id, OpenMode.ForRead), EntMin, EntMax) AndAlso
                           EntMin.X >= BlMin.X AndAlso EntMin.Y >= BlMin.Y AndAlso EntMax.X <= BlMax.X AndAlso EntMax.Y <= BlMax.Y Then Ids.Add(Id)
                    Next
                End If
            Next
            Tr.Commit()
        End Using
        pObjsToGrip = Ids.ToArray
        ' The handler goes on the editor of Doc; DocChanged removes it from the bound editor,
        ' clears this flag and drops the pending IDs when the drawing changes.
        If Not psetObjsUnderlayingGripped_EventHandler_IsSet Then
            AddHandler Doc.Editor.EnteringQuiescentState, AddressOf setObjsUnderlayingGripped_EventHandler
            psetObjsUnderlayingGripped_EventHandler_IsSet = True
        End If
    End Sub

    ''' <summary>
    ''' One-shot: detaches itself from the editor that raised the event and clears the flag before
    ''' selecting, so the next setObjsUnderlayingGripped call attaches it again.
    ''' </summary>
    Private Shared Sub setObjsUnderlayingGripped_EventHandler(sender As Object, e As EventArgs)
        Dim AcadDocEd As Bricscad.EditorInput.Editor = CType(sender, Bricscad.EditorInput.Editor)
        RemoveHandler AcadDocEd.EnteringQuiescentState, AddressOf setObjsUnderlayingGripped_EventHandler
        psetObjsUnderlayingGripped_EventHandler_IsSet = False

        ' GetUpperBound(0) is -1 for the empty array, so nothing is selected when no IDs were
        ' collected.
        If Not (pObjsToGrip Is Nothing) AndAlso Not (pObjsToGrip.GetUpperBound(0) < 0) Then
            ' Setting the implied selection can raise ImpliedSelectionChanged; the drain that
            ' queued these IDs has already cleared both queues, so that handler finds nothing of
            ' theirs to process.
            AcadDocEd.SetImpliedSelection(pObjsToGrip)
            pObjsToGrip = {}
        End If
    End Sub

#End Region 'AutoCAD Applikation Events

End Class
