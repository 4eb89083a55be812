' Command bodies for the Symbolica add-in in BricsCAD: joining text, editing attributes and
' blocks, switching layer visibility, plotting, building heating-circuit layouts and blocks, and
' an import that ends in a PDF publish. CommandStartFromInternal stores a public method name in
' pLastCommand and sends SymbolicaCommand. CommandStartFromCommandLine later checks the editor
' through CommandBeforeStart, calls that method by name on MyInstance and finishes with
' CommandAfterEnd, which shows new messages and re-enables the main dialog. Several editing
' commands switch DocEvents.EventsActive off, lock the document and work in one transaction that
' is committed only on success. They release the transaction, the lock and the flag in Finally.
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports TORTERIO.TORTERIOAcadConn.TORTERIOAcConn
Imports TORTERIO.TORTERIOAcadConn.TORTERIOAcTools
Imports TORTERIO.TORTERIOTools.TORTERIOMessaging
Imports Bricscad.Windows
Imports System.Windows.Forms
Imports System.Data
Imports TORTERIO.TORTERIOAcadConn
Imports Bricscad.ApplicationServices
Imports TORTERIO.Symbolica.SymbolicaAcad

''' <summary>
''' All members are Shared. The single instance exists only because CallByName needs an object to
''' call a method on, and VB lets Shared methods be reached through an instance.
''' </summary>
Public Class DocCommands

#Region "Variables"

    '**********************************************************
    'Internal Variables for this Class
    'Type: Private, dimensioned, initialised
    '**********************************************************

    '----------------------------------------------------------
    'Dimensioning of the local Variables
    '----------------------------------------------------------
    Private Shared pLastErrID As Long

#End Region

#Region "parameterdefinitions for subs"

    'Declaration of Module Constants
    Private Const FileName_TextLesbar As String = "TextLesbar.cfg"

#End Region

#Region "Properties"

    ''' <summary>
    ''' Evaluated on every access, so it follows whatever AcadDocument_Current returns at that
    ''' moment instead of a document cached earlier. CommandStartFromInternal and CommandBeforeStart
    ''' test it for Nothing before they use it.
    ''' </summary>
    Public Shared ReadOnly Property AcadDoc As Bricscad.ApplicationServices.Document
        Get
            Return TORTERIOAcConn.AcadDocument_Current
        End Get
    End Property

#End Region

#Region "Methods"

#Region "CommandStart / myInstance"

    'property for commandstarts from later calls
    Private Shared pLastCommand As String = ""
    ''' <summary>
    ''' Created on the first read of MyInstance and then kept in this Shared field.
    ''' </summary>
    Private Shared pMyInstance As DocCommands = Nothing
    ''' <summary>
    ''' Lazy getter: the first read creates the object and every later read returns the same one.
    ''' The object holds no state of its own and only serves as the target for CallByName.
    ''' </summary>
    Public Shared ReadOnly Property MyInstance() As DocCommands
        Get
            If pMyInstance Is Nothing Then pMyInstance = New DocCommands
            Return pMyInstance
        End Get
    End Property
    ''' <summary>
    ''' Queues a named command instead of running it. The name goes into pLastCommand and the
    ''' SymbolicaCommand string is sent to the command line; CommandStartFromCommandLine reads the
    ''' name when it runs. Returns True only when both steps happened. A second call before the
    ''' first command runs replaces the stored name. Nothing is queued when no document is open or
    ''' the editor is busy, and each of these cases is reported by a message box.
    ''' </summary>
    Public Shared Function CommandStartFromInternal(ByVal FunctionName As String) As Boolean
        Dim Res As Boolean = False

        If AcadDoc IsNot Nothing Then
            ' IsQuiescent False means another command is active, so nothing is sent and the user
            ' is told so.
            If AcadDoc.Editor.IsQuiescent = True Then
                'Be sure a Command is given
                If Not FunctionName Is Nothing AndAlso FunctionName.Length > 0 Then
                    ' Stored before the command string is sent, so the name is already in place
                    ' when the SymbolicaCommand run asks for it.
                    pLastCommand = FunctionName
                    'Starting the command
                    Call AcSendCommand("SymbolicaCommand" & vbCr)
                    Res = True
                Else
                    ' An empty name is only logged. For Nothing the concatenation still works and
                    ' shows empty quotes, because & treats Nothing as an empty string.
                    MessageAdd(Symbolica_UiMain.getResStr("unknown command") & " '" & FunctionName & "'", "TORTERIO.Symbolica.DocCommands.CommandStartFromInternal")
                End If
            Else
                MsgBox(Symbolica_UiMain.getResStr("AutoCAD-command is active"))
            End If
        Else
            MsgBox(Symbolica_UiMain.getResStr("AutoCAD-Handler not initialized") & " (AcadDoc)")
        End If

        Return Res
    End Function
    ''' <summary>
    ''' Runs the method named in pLastCommand on MyInstance once CommandBeforeStart accepts the
    ''' call. Res starts True and is set False only when the call throws, so a rejected start also
    ''' returns True without running anything. CommandAfterEnd runs in Finally only on the accepted
    ''' path, which pairs each disabling of the main dialog with its re-enabling.
    ''' </summary>
    Public Shared Function CommandStartFromCommandLine() As Boolean
        Dim Res As Boolean = True

        'Be sure a Command is set
        Dim lastErr As Long = MessagesLastID()

        If Res = True Then
            'Call the current command
            If CommandBeforeStart() = True Then
                Try
                    ' CallByName with CallType.Method and no arguments, so pLastCommand must match
                    ' a public parameterless method. For example, "RescaleAttributes" runs
                    ' RescaleAttributes. An unknown name, or an exception that escapes the method,
                    ' ends in the Catch below.
                    Call CallByName(MyInstance, pLastCommand, CallType.Method)
                Catch ex As Exception
                    MessageAdd(Symbolica_UiMain.getResStr("SYMBOLICACommand: call failed"), "TORTERIO.Symbolica.DocCommands.CommandStartFromCommandLine", ex)
                    Res = False
                Finally
                    ' Runs after success and failure alike, so messages from the call are shown
                    ' and the dialog is enabled again.
                    CommandAfterEnd()
                End Try
            End If
        End If

        Return Res
    End Function
    ''' <summary>
    ''' Gatekeeper run just before the named method. It returns True only when a document exists, a
    ''' name is stored and the editor is currently inside SymbolicaCommand; only then is the main
    ''' dialog disabled. Focus is set and pLastErrID is refreshed in every case that does not throw,
    ''' even when the checks fail.
    ''' </summary>
    Private Shared Function CommandBeforeStart() As Boolean
        Dim Res As Boolean = True
        Try
            If Res = True Then
                If AcadDoc Is Nothing Then
                    Res = False
                End If
            End If
            'no command is given
            If Res = True Then
                ' Nothing and empty are both rejected. OrElse keeps Length from being read on
                ' Nothing.
                If pLastCommand Is Nothing OrElse pLastCommand.Length = 0 Then
                    Res = False
                End If
            End If

            'Damit auf Grund des manuellen Starts von Kommandos bzw. Befehls-Combinationen
            '=being Quiescent oder error encountered
            If Res = True Then
                ' The call must come from inside SymbolicaCommand: the editor must be busy (not
                ' quiescent), and the active command name must equal SymbolicaCommand ignoring
                ' case. With CommandInProgress "SYMBOLICACOMMAND" the check passes; with "LINE" or
                ' an idle editor it fails.
                If AcadDoc.Editor.IsQuiescent OrElse AcadDoc.CommandInProgress.ToUpper <> "SymbolicaCommand".ToUpper Then
                    Res = False
                End If
            End If

            'Disable Dialog (Perform Command); CommandAfterEnd enables it again only when the command runs
            If Res = True Then Symbolica_UiMain.MainUI.Enabled = False

            'Fokus setzen
            Call AcSetFocus()

            'Initialisieren
            pLastErrID = MessagesLastID()
        Catch ex As System.Exception
            MessageAdd(Symbolica_UiMain.getResStr("Error at SymbolicaCommand-Start"), "TORTERIO.Symbolica.DocCommands.CommandBeforeStart", ex)
            ' CommandAfterEnd is not called when this method returns False, so the dialog is
            ' re-enabled here in case it had already been disabled.
            Symbolica_UiMain.MainUI.Enabled = True
            Res = False
        End Try
        CommandBeforeStart = Res
    End Function
    ''' <summary>
    ''' Closes a run started by CommandBeforeStart. It shows messages when the last ID is above
    ''' pLastErrID and re-enables the main dialog in Finally, even if showing the messages fails.
    ''' Returns False only when that showing throws.
    ''' </summary>
    Private Shared Function CommandAfterEnd() As Boolean
        Dim Res As Boolean = True
        Try
            ' A last ID above the snapshot means messages were added during the run. For example,
            ' with snapshot 10 and last ID 12, MessagesShow is given 10 as its starting point.
            If MessagesLastID() > pLastErrID Then
                Call MessagesShow(pLastErrID)
            End If
        Catch ex As System.Exception
            MessageAdd(Symbolica_UiMain.getResStr("Error at SymbolicaCommand-End"), "TORTERIO.Symbolica.DocCommands.CommandAfterEnd", ex)
            Res = False
        Finally
            'Enable Dialog
            Symbolica_UiMain.MainUI.Enabled = True
        End Try
        CommandAfterEnd = Res
    End Function

#End Region

#Region "Document"

#Region "Text"

#Region "Concatonate Symbolica-TextLine"

    ''' <summary>
    ''' Joins single-character TEXT entities that sit on one line into one new TEXT. Only
    ''' one-character texts are kept from the selection, and the leftmost one fixes a height band;
    ''' characters outside the band are dropped. The rest are read left to right, erased and
    ''' concatenated into a clone of the leftmost character, which is appended next to where the
    ''' originals were. Every failing branch ends with a command-line message and no commit, so the
    ''' drawing stays unchanged then.
    ''' </summary>
    Public Shared Sub SingleCharToTextLine()
        'Lockt das Document

        'Das Acad-Document und Database
        Dim tmpDoc As Bricscad.ApplicationServices.Document = Nothing
        Dim tmpDocLock As DocumentLock = Nothing
        Dim TrAct As Transaction = Nothing

        Try
            Dim SelSet As SelectionSet

            tmpDoc = AcadDoc
            tmpDocLock = AcadDoc.LockDocument
            TrAct = AcadDoc.TransactionManager.StartTransaction
            SelSet = getSelectionSet_ByObjectType(tmpDoc.Editor, "TEXT", "*", False, True, Symbolica_UiMain.getResStr("Select Characters") & ": ")
            If SelSet IsNot Nothing AndAlso SelSet.GetObjectIds.Length > 0 Then
                Dim tmpDBObjects As New DBObjectCollection
                For Each ObjId As ObjectId In SelSet.GetObjectIds
                    Dim tmpDBTxt As DBText = getObjectByObjectID(TrAct, ObjId, OpenMode.ForRead)
                    ' Trim is used only for this test: " A " qualifies while "AB" does not. The
                    ' untrimmed TextString is what gets concatenated later, so surrounding blanks
                    ' end up in the joined text.
                    If tmpDBTxt.TextString.Trim.Length = 1 Then tmpDBObjects.Add(tmpDBTxt)
                Next
                If tmpDBObjects.Count > 0 Then
                    If tmpDBObjects.Count > 1 Then
                        ' Start value for the minimum search. Only characters with X below it can
                        ' be chosen; if none is, tmpDBTxt stays Nothing and the error message
                        ' further down is shown.
                        Dim tmpMinX As Double = 999999999
                        Dim tmpDBTxt As DBText = Nothing

                        'Find most left char
                        For Each dbtxt As DBText In tmpDBObjects
                            Dim p As Point3d = getTextPositionPoint(dbtxt)
                            If p.X < tmpMinX Then
                                tmpMinX = p.X
                                tmpDBTxt = dbtxt
                            End If
                        Next

                        If tmpDBTxt IsNot Nothing Then
                            Dim tmpMinY As Double = getTextPositionPoint(tmpDBTxt).Y
                            ' Band around the leftmost character's Y, with both bounds counting as
                            ' inside. For example, Y 100 and tolerance 0.5 keep characters with Y
                            ' from 99.5 to 100.5.
                            Dim tmpYLow As Double = tmpMinY - Symbolica_UiMain.MainUI.SingleCharToTextLine_Tolerance
                            Dim tmpYHigh As Double = tmpMinY + Symbolica_UiMain.MainUI.SingleCharToTextLine_Tolerance
                            'Remove all Characters outside tolerance
                            For tmpIdx As Integer = tmpDBObjects.Count - 1 To 0 Step -1
                                ' Indices run from the end downwards, so RemoveAt shifts only
                                ' items already checked, never ones still to be visited.
                                Dim p As Point3d = getTextPositionPoint(tmpDBObjects.Item(tmpIdx))
                                If p.Y > tmpYHigh OrElse p.Y < tmpYLow Then
                                    tmpDBObjects.RemoveAt(tmpIdx)
                                End If
                            Next

                            'Concatonate Characters in TextLine
                            If tmpDBObjects.Count > 1 Then
                                Dim NewTxt As String = ""
                                Dim NewTxtDBText As DBText = Nothing
                                ' Repeated minimum search: each pass takes the remaining character
                                ' with the smallest X. Characters "B" at X 5, "A" at X 2 and "C"
                                ' at X 9 are taken as "A", then "B", then "C", so NewTxt becomes
                                ' "ABC". Of two characters with equal X, the one earlier in the
                                ' collection wins, since only a strictly smaller X replaces the
                                ' current pick.
                                Do Until tmpDBObjects.Count = 0
                                    Dim tmpMinX1 As Double = 9999999999
                                    Dim tmpDBTxt1 As DBText = Nothing
                                    For Each dbtxt As DBText In tmpDBObjects
                                        Dim p As Point3d = getTextPositionPoint(dbtxt)
                                        If p.X < tmpMinX1 Then
                                            tmpMinX1 = p.X
                                            'Add First Character to Textstring
                                            tmpDBTxt1 = dbtxt
                                            ' Overwritten on every pass, so after the loop it
                                            ' holds the last character taken, which is the
                                            ' rightmost one. It serves below as the right end for
                                            ' fit alignment.
                                            NewTxtDBText = dbtxt
                                        End If
                                    Next
                                    ' Each picked character is opened again for write and erased
                                    ' inside TrAct. The erase only lasts once the Commit further
                                    ' down runs, and Dispose without Commit undoes it. The
                                    ' character is then removed from the collection, which is what
                                    ' eventually ends the loop.
                                    If tmpDBTxt1 IsNot Nothing Then
                                        'Erase first Character within collection
                                        getObjectByObjectID(TrAct, tmpDBTxt1.ObjectId, OpenMode.ForWrite).Erase(True)
                                        NewTxt = NewTxt & tmpDBTxt1.TextString
                                        'Remove Character from Collection
                                        tmpDBObjects.Remove(tmpDBTxt1)
                                    Else
                                        Exit Do
                                    End If
                                Loop

                                'Create new DBTEXT
                                If NewTxtDBText IsNot Nothing AndAlso NewTxt.Length > 0 Then
                                    Dim BTR As BlockTableRecord
                                    'Klon des ersten Characters erstellen
                                    Dim NewTxtClone As DBText = tmpDBTxt.Clone
                                    ' The new text is a clone of tmpDBTxt, the leftmost character,
                                    ' so it keeps that character's position, height, style and
                                    ' layer; only the string is replaced.
                                    NewTxtClone.TextString = NewTxt

                                    ' With the fit option the text is set to TextFit. It then
                                    ' spans from the clone's own position to an alignment point
                                    ' one character pitch past the rightmost character's position.
                                    If Symbolica_UiMain.MainUI.SingleCharToTextLine_AlignFit = True Then
                                        Dim p1 As Point3d = getTextPositionPoint(NewTxtClone)
                                        Dim p2 As Point3d = NewTxtDBText.Position
                                        NewTxtClone.HorizontalMode = TextHorizontalMode.TextFit
                                        ' With n = TextString.Length, the pitch is (p2.X - p1.X) /
                                        ' (n - 1) and the end lies n pitches from p1. For example,
                                        ' p1.X 0, p2.X 30 and four characters give 0 + 30 * 4 / 3
                                        ' = 40. n is at least 2 because at least two characters
                                        ' were joined. Y comes from the rightmost character and Z
                                        ' from the clone.
                                        NewTxtClone.AlignmentPoint = New Point3d(p1.X + (p2.X - p1.X) * NewTxtClone.TextString.Length / (NewTxtClone.TextString.Length - 1), p2.Y, p1.Z)
                                    End If

                                    'Write into database
                                    BTR = getObjectByObjectID(TrAct, tmpDBTxt.OwnerId, OpenMode.ForWrite)
                                    ' Appended to the owner of the leftmost character, so the
                                    ' joined text lands in the same model or paper space as the
                                    ' originals.
                                    BTR.AppendEntity(NewTxtClone)
                                    TrAct.AddNewlyCreatedDBObject(NewTxtClone, True)

                                    ' The only Commit in this method; it makes the erasures and
                                    ' the new text lasting together.
                                    TrAct.Commit()
                                End If

                            Else
                                Call AcSendMessage(Symbolica_UiMain.getResStr("Only one character within tolerance, concatenation impossible"), True, False, True)
                            End If
                        Else
                            Call AcSendMessage(Symbolica_UiMain.getResStr("Error evaluating first/leftmost character"), True, False, True)
                        End If
                    Else
                        Call AcSendMessage(Symbolica_UiMain.getResStr("Only one text-object selected, concatenation impossible"), True, False, True)
                    End If
                Else
                    Call AcSendMessage(Symbolica_UiMain.getResStr("No text with 1-char length selected"), True, False, True)
                End If
            Else
                Call AcSendMessage(Symbolica_UiMain.getResStr("No text-objects selected"), True, False, True)

            End If

        Catch ex As System.Exception
            MessageAdd(Symbolica_UiMain.getResStr("Error in module SingleCharToTextLine"), "TORTERIO.Symbolica.DocCommands.SingleCharToTextLine", ex)
        Finally
            ' The transaction is released before the document lock, the reverse of the order in
            ' which they were taken. Disposing an uncommitted transaction discards its changes.
            If TrAct IsNot Nothing Then
                TrAct.Dispose()
                TrAct = Nothing
            End If
            If tmpDocLock IsNot Nothing Then
                tmpDocLock.Dispose()
                tmpDocLock = Nothing
            End If
        End Try
    End Sub

#End Region

#Region "Rescale Attributes"
    ''' <summary>
    ''' Resets the visible attributes of selected block references to their definition's size times
    ''' RescaleAttributes_ScaleFactor. For each reference, every AttributeDefinition in its block
    ''' definition is matched by tag to the reference's attribute, whose height becomes definition
    ''' height times factor. Optionally the attribute's distance from the insertion point and its
    ''' width factor are reset too. All changes share one transaction that is committed after the
    ''' last reference.
    ''' </summary>
    Public Shared Sub RescaleAttributes()
        'Lockt das Document

        'Das Acad-Document und Database
        Dim tmpDoc As Bricscad.ApplicationServices.Document = Nothing
        Dim tmpDocLock As DocumentLock = Nothing
        Dim TrAct As Transaction = Nothing

        ' The earlier value is saved and put back in Finally rather than set to True, so a caller
        ' that had events off keeps them off.
        Dim lLoadModulEventsActive As Boolean = DocEvents.EventsActive
        DocEvents.EventsActive = False

        Try
            Dim SelSet As SelectionSet

            tmpDoc = AcadDoc
            tmpDocLock = AcadDoc.LockDocument
            TrAct = AcadDoc.TransactionManager.StartTransaction
            ' INSERT is the DXF type name of block references.
            SelSet = getSelectionSet_ByObjectType(tmpDoc.Editor, "INSERT", "*", False, True, Symbolica_UiMain.getResStr("Select Blockreferences") & ": ")
            If SelSet IsNot Nothing AndAlso SelSet.GetObjectIds.Length > 0 Then
                For Each id As ObjectId In SelSet.GetObjectIds
                    Dim BREF As BlockReference
                    Dim BTR As BlockTableRecord

                    BREF = getObjectByObjectID(TrAct, id, OpenMode.ForWrite)
                    BTR = getObjectByObjectID(TrAct, BREF.BlockTableRecord, OpenMode.ForRead)
                    ' References without attributes are skipped before the definition is walked.
                    If BREF.AttributeCollection IsNot Nothing AndAlso BREF.AttributeCollection.Count > 0 Then
                        ' Iterating the BlockTableRecord yields the ObjectIds of all entities in
                        ' the definition; only attribute definitions among them are used.
                        For Each DefEntId As ObjectId In BTR
                            Dim tmpEnt As DBObject = getObjectByObjectID(TrAct, DefEntId, OpenMode.ForRead)
                            ' Exact type comparison: only objects whose runtime type is
                            ' AttributeDefinition itself pass.
                            If tmpEnt.GetType.Equals(GetType(AttributeDefinition)) = True Then
                                'Vorlage einlesen
                                Dim AttDef As AttributeDefinition = tmpEnt
                                ' Found by tag. The result is Nothing when the reference has no
                                ' attribute with that tag, for example one added to the definition
                                ' after the block was inserted, and such tags are skipped.
                                Dim AttRef As AttributeReference = BlockRefGetAttRef(TrAct, BREF.AttributeCollection, AttDef.Tag, OpenMode.ForWrite)
                                If AttRef IsNot Nothing Then
                                    ' Invisible attributes keep their position, height and width.
                                    If AttRef.Invisible = False Then
                                        'Attribut-Reference 
                                        If Symbolica_UiMain.MainUI.RescaleAttributes_ScaleAttPos = True Then
                                            Dim tmpDist As Double
                                            ' Scale for the position: the definition's distance
                                            ' from the block origin divided by the reference's
                                            ' current distance from the insertion point, times the
                                            ' factor. The new distance therefore equals the
                                            ' definition distance times the factor. For example,
                                            ' definition at 5, reference at 8 and factor 3 give 5
                                            ' / 8 * 3 = 1.875, and 8 * 1.875 = 15. Only the
                                            ' distance changes; the direction from the insertion
                                            ' point stays.
                                            tmpDist = getTextPositionPoint(AttRef).DistanceTo(BREF.Position)
                                            tmpDist = getTextPositionPoint(AttDef).DistanceTo(Point3d.Origin) / tmpDist
                                            'Scale Attributeposition based on given scale/original scale (one at the insertion point stays there)
                                            If Not Double.IsInfinity(tmpDist) AndAlso Not Double.IsNaN(tmpDist) Then AttRef.TransformBy(Matrix3d.Scaling(tmpDist * Symbolica_UiMain.MainUI.RescaleAttributes_ScaleFactor, BREF.Position))
                                        End If
                                        'Attribut-Height
                                        If AttRef.Height <> AttDef.Height * Symbolica_UiMain.MainUI.RescaleAttributes_ScaleFactor Then
                                            ' Taken from the definition, not from the current
                                            ' height, so running the command twice gives the same
                                            ' result. It also replaces the height change caused by
                                            ' the scaling transform above.
                                            AttRef.Height = AttDef.Height * Symbolica_UiMain.MainUI.RescaleAttributes_ScaleFactor
                                        End If
                                        'Set Attribute with to 1
                                        If Symbolica_UiMain.MainUI.RescaleAttributes_SetTextWidth = True Then
                                            ' Width factor 1 is applied only when
                                            ' RescaleAttributes_SetTextWidth is set; otherwise the
                                            ' current width stays.
                                            If AttRef.WidthFactor <> 1 Then AttRef.WidthFactor = 1
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
                ' Single commit for all references. An exception on any one of them discards every
                ' change made so far.
                TrAct.Commit()
            Else
                Call AcSendMessage(Symbolica_UiMain.getResStr("No blockreferences selected"), True, False, True)
            End If

        Catch ex As System.Exception
            MessageAdd(Symbolica_UiMain.getResStr("Error in module RescaleAttributes"), "TORTERIO.Symbolica.DocCommands.RescaleAttributes", ex)
        Finally
            If TrAct IsNot Nothing Then
                TrAct.Dispose()
                TrAct = Nothing
            End If
            If tmpDocLock IsNot Nothing Then
                tmpDocLock.Dispose()
                tmpDocLock = Nothing
            End If
            DocEvents.EventsActive = lLoadModulEventsActive
        End Try

    End Sub


#End Region

    ''' <summary>
    ''' Hands the whole update to updateAll for the current document; only exceptions thrown out of
    ''' it are logged here.
    ''' </summary>
    Public Shared Sub UpdateReferencedBlockAtts()
        'For all blocks getting the description form block referenced

        Try
            Dim lastErr As Long = MessagesLastID()

            'Acad-Doc holen
            TORTERIOBlockCalcAtt.updateAll(AcadDoc, True, False, True)

        Catch ex As System.Exception
            MessageAdd(Symbolica_UiMain.getResStr("Error in module UpdateReferencedBlockAtts"), "TORTERIO.Symbolica.DocCommands.UpdateReferencedBlockAtts", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Runs the TextLesbar routine with TextLesbar.cfg from ExportUI's config directory, with
    ''' document events off for the run. A missing file is reported and nothing runs. The event flag
    ''' gets its previous value back in every case.
    ''' </summary>
    Public Shared Sub TextLesbar()
        Dim lLoadModulEventsActive As Boolean = DocEvents.EventsActive
        DocEvents.EventsActive = False

        Try
            'Get Name of ConfigFile
            Dim CfgFileFullname As String = Symbolica_UiMain.ExportUI.CfgFullDirName & "\" & FileName_TextLesbar

            'Check if file existes
            If My.Computer.FileSystem.FileExists(CfgFileFullname) Then
                'Execute command
                Call TORTERIOAcadTextLesbar.TextLesbar(CfgFileFullname, True, False)
            Else
                MessageAdd(Symbolica_UiMain.getResStr("ConfigFile for TextPlanReadable not found (" & CfgFileFullname & ")"), "TORTERIO.Symbolica.DocCommands.TextLesbar")
            End If

        Catch ex As System.Exception
            MessageAdd(Symbolica_UiMain.getResStr("Error executing TextPlanReadable"), "TORTERIO.Symbolica.DocCommands.TextLesbar", ex)
        Finally
            DocEvents.EventsActive = lLoadModulEventsActive
        End Try

    End Sub

#End Region

#Region "Blocks"

    ''' <summary>
    ''' Hides the block references whose names match the text box entry; the work is done by
    ''' setBlockVisibility.
    ''' </summary>
    Public Shared Sub setBlocksVisibleOFF()
        Call setBlockVisibility(Symbolica_UiMain.MainUI.TXT_BlockNames_setVisible.Text, False)
    End Sub

    ''' <summary>
    ''' Shows the block references whose names match the same text box entry that
    ''' setBlocksVisibleOFF uses.
    ''' </summary>
    Public Shared Sub setBlocksVisibleON()
        Call setBlockVisibility(Symbolica_UiMain.MainUI.TXT_BlockNames_setVisible.Text, True)
    End Sub

    ''' <summary>
    ''' Sets Visible to toON on every block reference that getSelectionSet_ByBlockNames returns for
    ''' the name pattern BlNames. Only references whose state differs are changed, and one commit
    ''' covers all of them. When none are found, a command-line message is sent and nothing is
    ''' committed.
    ''' </summary>
    Private Shared Sub setBlockVisibility(ByVal BlNames As String, ByVal toON As Boolean)
        'Lockt das Document

        'Das Acad-Document und Database
        Dim tmpDoc As Bricscad.ApplicationServices.Document = Nothing
        Dim tmpDocLock As DocumentLock = Nothing
        Dim TrAct As Transaction = Nothing

        Dim lLoadModulEventsActive As Boolean = DocEvents.EventsActive
        DocEvents.EventsActive = False

        Try

            tmpDoc = AcadDoc
            tmpDocLock = AcadDoc.LockDocument
            TrAct = AcadDoc.TransactionManager.StartTransaction

            Dim SelSet As SelectionSet
            Dim tmpBlockNames As String = BlNames
            ' Blank or whitespace-only input becomes "*", so an empty text box targets every block
            ' reference the helper returns.
            If tmpBlockNames.Trim.Length = 0 Then tmpBlockNames = "*"
            SelSet = getSelectionSet_ByBlockNames(tmpDoc.Editor, tmpBlockNames, "*", True, False, "")
            If SelSet IsNot Nothing AndAlso SelSet.GetObjectIds.Length > 0 Then
                For Each id As ObjectId In SelSet.GetObjectIds
                    ' Invalid or erased IDs are skipped because they cannot be opened.
                    If id.IsValid = True AndAlso id.IsErased = False Then
                        Dim Bref As BlockReference
                        Bref = getObjectByObjectID(TrAct, id, OpenMode.ForWrite)
                        If Bref.Visible <> toON Then
                            Bref.Visible = toON
                        End If
                    End If
                Next
                TrAct.Commit()
            Else
                Call AcSendMessage(Symbolica_UiMain.getResStr("No BlockReferences selected"), True, False, True)
            End If

        Catch ex As System.Exception
            MessageAdd(Symbolica_UiMain.getResStr("Error setting visibility of BlockReferences"), "TORTERIO.Symbolica.DocCommands.setBlockVisibility", ex)
        Finally
            If TrAct IsNot Nothing Then
                TrAct.Dispose()
                TrAct = Nothing
            End If
            If tmpDocLock IsNot Nothing Then
                tmpDocLock.Dispose()
                tmpDocLock = Nothing
            End If
            DocEvents.EventsActive = lLoadModulEventsActive
        End Try
    End Sub

#End Region

#Region "Attributes"

    ''' <summary>
    ''' Makes every attribute of every block reference matched by the name pattern "*" visible, in
    ''' one transaction with one commit. Unlike setAttVisibleOFF, no picking is needed.
    ''' </summary>
    Public Shared Sub setAttVisibleON()
        'Lockt das Document

        'Das Acad-Document und Database
        Dim tmpDoc As Bricscad.ApplicationServices.Document = Nothing
        Dim tmpDocLock As DocumentLock = Nothing
        Dim TrAct As Transaction = Nothing

        Dim lLoadModulEventsActive As Boolean = DocEvents.EventsActive
        DocEvents.EventsActive = False

        Try
            Dim SelSet As SelectionSet

            tmpDoc = AcadDoc
            tmpDocLock = AcadDoc.LockDocument
            TrAct = AcadDoc.TransactionManager.StartTransaction
            SelSet = getSelectionSet_ByBlockNames(tmpDoc.Editor, "*", "*", True, False, "")
            If SelSet IsNot Nothing AndAlso SelSet.GetObjectIds.Length > 0 Then
                For Each id As ObjectId In SelSet.GetObjectIds
                    If id.IsValid = True AndAlso id.IsErased = False Then
                        Dim AttRef As AttributeReference
                        Dim Bref As BlockReference
                        Bref = getObjectByObjectID(TrAct, id, OpenMode.ForWrite)
                        If Bref.AttributeCollection IsNot Nothing AndAlso Bref.AttributeCollection.Count > 0 Then
                            ' Iterating AttributeCollection yields the ObjectIds of the
                            ' reference's attributes.
                            For Each AttRefId As ObjectId In Bref.AttributeCollection
                                AttRef = getObjectByObjectID(TrAct, AttRefId, OpenMode.ForWrite)
                                If AttRef.Visible = False Then
                                    AttRef.Visible = True
                                End If
                            Next
                        End If
                    End If
                Next
                TrAct.Commit()
            Else
                Call AcSendMessage(Symbolica_UiMain.getResStr("No BlockReferences selected"), True, False, True)
            End If

        Catch ex As System.Exception
            MessageAdd(Symbolica_UiMain.getResStr("Error setting visibility of BlockReferences"), "TORTERIO.Symbolica.DocCommands.setAttVisibleON", ex)
        Finally
            If TrAct IsNot Nothing Then
                TrAct.Dispose()
                TrAct = Nothing
            End If
            If tmpDocLock IsNot Nothing Then
                tmpDocLock.Dispose()
                tmpDocLock = Nothing
            End If
            DocEvents.EventsActive = lLoadModulEventsActive
        End Try
    End Sub

    ''' <summary>
    ''' Hides attributes one pick at a time until a pick returns nothing. Each pick runs in its own
    ''' transaction that is committed at once, so attributes already hidden stay hidden even if a
    ''' later pick fails. A message is logged only when the very first pick returns nothing.
    ''' </summary>
    Public Shared Sub setAttVisibleOFF()
        'Lockt das Document

        'Das Acad-Document und Database
        Dim tmpDoc As Bricscad.ApplicationServices.Document = Nothing
        Dim tmpDocLock As DocumentLock = Nothing
        Dim TrAct As Transaction = Nothing

        Dim lLoadModulEventsActive As Boolean = DocEvents.EventsActive
        DocEvents.EventsActive = False


        Try
            ' Stays True until one attribute has been hidden; it decides whether an empty pick is
            ' reported.
            Dim first As Boolean = True

            tmpDoc = AcadDoc
            tmpDocLock = AcadDoc.LockDocument

            'evaluate Entity of different EntityTypes
            Do
                ' A new transaction per pick; the previous one was committed and disposed at the
                ' end of the last pass.
                TrAct = AcadDoc.TransactionManager.StartTransaction
                ' Returns the picked nested AttributeReference opened for write, or Nothing, which
                ' ends the loop. The last argument is the text used when a wrong entity type is
                ' picked.
                Dim tmpAttRef As AttributeReference = selectSingleNested_byGeomName(TrAct, tmpDoc, Symbolica_UiMain.getResStr("select attribute:") & " ", GetType(AttributeReference).ToString, OpenMode.ForWrite, Symbolica_UiMain.getResStr("wrong entity type"))
                If tmpAttRef IsNot Nothing Then
                    tmpAttRef.Visible = False
                    ' Redrawn at once so the hidden state shows before the next pick prompt.
                    tmpAttRef.Draw()
                    TrAct.Commit()
                    first = False
                Else
                    ' Empty picks after the first end the loop silently, since ending the picking
                    ' is the normal way out.
                    If first = True Then MessageAdd(Symbolica_UiMain.getResStr("no attribute selected"), "TORTERIO.Symbolica.DocCommands.setAttVisibleOFF")
                    Exit Do
                End If
                ' Disposed here so the next pass starts with a fresh transaction; the Exit Do path
                ' leaves this to Finally.
                If TrAct IsNot Nothing Then
                    TrAct.Dispose()
                    TrAct = Nothing
                End If
            Loop

        Catch ex As System.Exception
            MessageAdd(Symbolica_UiMain.getResStr("Error setting visibility of BlockReferences"), "TORTERIO.Symbolica.DocCommands.setAttVisibleOFF", ex)
        Finally
            If TrAct IsNot Nothing Then
                TrAct.Dispose()
                TrAct = Nothing
            End If
            If tmpDocLock IsNot Nothing Then
                tmpDocLock.Dispose()
                tmpDocLock = Nothing
            End If
            DocEvents.EventsActive = lLoadModulEventsActive
        End Try
    End Sub

#End Region

#Region "XRefs"

    ''' <summary>
    ''' Turns on and thaws the layers named in the setting OMVspec_XRefBorderLayersToFreeze. Each
    ''' layer that is off or frozen is compared with every entry, by Like when the entry holds ? or
    ''' * and by exact match otherwise. Both sides are upper-cased, so case never matters. Commit
    ''' and Regen happen only when at least one layer changed.
    ''' </summary>
    Public Shared Sub setXRefBordersVisibleON()
        ' An empty setting makes the whole command do nothing.
        If My.Settings.OMVspec_XRefBorderLayersToFreeze.Trim.Length > 0 Then
            'Layer to thaw
            Dim XRefLayerNamesSplit() As String = My.Settings.OMVspec_XRefBorderLayersToFreeze.Trim.ToUpper.Replace(",", ";").Split(";")
            ' These locals hide the class property AcadDoc inside this method.
            Dim AcadDoc As Bricscad.ApplicationServices.Document = Nothing
            Dim AcadDocLock As DocumentLock = Nothing
            Dim TrAct As Teigha.DatabaseServices.Transaction = Nothing

            Try
                '*** Get Database or Open New Document ***
                AcadDoc = AcadDocument_Current
                AcadDocLock = AcadDoc.LockDocument()
                TrAct = AcadDoc.TransactionManager.StartTransaction

                Dim Changes As Boolean = False

                Dim LayerTbl As Teigha.DatabaseServices.LayerTable = getObjectByObjectID(TrAct, AcadDoc.Database.LayerTableId, OpenMode.ForRead)

                For Each Id As ObjectId In LayerTbl
                    If Id.IsValid = True AndAlso Id.IsErased = False Then
                        ' Every layer is opened for write before matching, so the changes below
                        ' need no second open.
                        Dim tmpLayerTblRec As LayerTableRecord = getObjectByObjectID(TrAct, Id, OpenMode.ForWrite)
                        ' Layers that are already on and thawed are not compared at all.
                        If tmpLayerTblRec.IsOff = True OrElse tmpLayerTblRec.IsFrozen = True Then
                            Dim tmpLayerName As String = tmpLayerTblRec.Name.ToUpper
                            For Each XRefLayerName As String In XRefLayerNamesSplit
                                ' Empty entries, such as those produced by ";;", are skipped.
                                If XRefLayerName.Trim.Length > 0 Then
                                    'Test on wildcards
                                    If XRefLayerName.IndexOfAny(New Char() {"?", "*"}) >= 0 Then
                                        ' Like is used only for entries that contain ? or *. An
                                        ' entry such as "A#B" has neither and is compared exactly,
                                        ' so # and [ ] never act as Like patterns here.
                                        If tmpLayerName Like XRefLayerName Then
                                            If tmpLayerTblRec.IsFrozen = True Then
                                                tmpLayerTblRec.IsFrozen = False
                                                Changes = True
                                            End If
                                            If tmpLayerTblRec.IsOff = True Then
                                                tmpLayerTblRec.IsOff = False
                                                Changes = True
                                            End If
                                        End If
                                    Else
                                        If tmpLayerName = XRefLayerName Then
                                            If tmpLayerTblRec.IsFrozen = True Then
                                                tmpLayerTblRec.IsFrozen = False
                                                Changes = True
                                            End If
                                            If tmpLayerTblRec.IsOff = True Then
                                                tmpLayerTblRec.IsOff = False
                                                Changes = True
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next

                ' Commit and Regen run only when something changed; otherwise Finally disposes the
                ' uncommitted transaction.
                If Changes = True Then TrAct.Commit() : AcadDoc.Editor.Regen()

            Catch ex As System.Exception
                MessageAdd(Symbolica_UiMain.getResStr("Error changing layerstaus to ON/THAW"), "TORTERIO.Symbolica.DocCommands.setXRefBordersVisibleON", ex)
            Finally
                If TrAct IsNot Nothing Then
                    TrAct.Dispose()
                    TrAct = Nothing
                End If
                If AcadDocLock IsNot Nothing Then
                    AcadDocLock.Dispose()
                    AcadDocLock = Nothing
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Counterpart to setXRefBordersVisibleON: every layer that is not yet frozen and whose name
    ''' matches an entry is frozen, while its on/off state is not touched. Matching, commit and
    ''' Regen follow the same rules as in setXRefBordersVisibleON.
    ''' </summary>
    Public Shared Sub setXRefBordersVisibleOFF()
        If My.Settings.OMVspec_XRefBorderLayersToFreeze.Trim.Length > 0 Then
            If My.Settings.OMVspec_XRefBorderLayersToFreeze.Trim.Length > 0 Then
                'Layer to freeze
                Dim XRefLayerNamesSplit() As String = My.Settings.OMVspec_XRefBorderLayersToFreeze.Trim.ToUpper.Replace(",", ";").Split(";")
                Dim AcadDoc As Bricscad.ApplicationServices.Document = Nothing
                Dim AcadDocLock As DocumentLock = Nothing
                Dim TrAct As Teigha.DatabaseServices.Transaction = Nothing

                Try
                    '*** Get Database or Open New Document ***
                    AcadDoc = AcadDocument_Current
                    AcadDocLock = AcadDoc.LockDocument()
                    TrAct = AcadDoc.TransactionManager.StartTransaction

                    Dim Changes As Boolean = False

                    Dim LayerTbl As Teigha.DatabaseServices.LayerTable = getObjectByObjectID(TrAct, AcadDoc.Database.LayerTableId, OpenMode.ForRead)

                    For Each Id As ObjectId In LayerTbl
                        If Id.IsValid = True AndAlso Id.IsErased = False Then
                            Dim tmpLayerTblRec As LayerTableRecord = getObjectByObjectID(TrAct, Id, OpenMode.ForWrite)
                            ' Already frozen layers are left out, so Changes is set only by a real
                            ' state change.
                            If tmpLayerTblRec.IsFrozen = False Then
                                Dim tmpLayerName As String = tmpLayerTblRec.Name.ToUpper
                                For Each XRefLayerName As String In XRefLayerNamesSplit
                                    If XRefLayerName.Trim.Length > 0 Then
                                        'Test on wildcards
                                        If XRefLayerName.IndexOfAny(New Char() {"?", "*"}) >= 0 Then
                                            If tmpLayerName Like XRefLayerName Then

                                                tmpLayerTblRec.IsFrozen = True
                                                Changes = True

                                            End If
                                        Else
                                            If tmpLayerName = XRefLayerName Then

                                                tmpLayerTblRec.IsFrozen = True
                                                Changes = True

                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next

                    If Changes = True Then TrAct.Commit() : AcadDoc.Editor.Regen()

                Catch ex As System.Exception
                    MessageAdd(Symbolica_UiMain.getResStr("Error changing layerstaus to OFF/FREEZE"), "TORTERIO.Symbolica.DocCommands.setXRefBordersVisibleON", ex)
                Finally
                    If TrAct IsNot Nothing Then
                        TrAct.Dispose()
                        TrAct = Nothing
                    End If
                    If AcadDocLock IsNot Nothing Then
                        AcadDocLock.Dispose()
                        AcadDocLock = Nothing
                    End If
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the XRef layer colour dialog modally over the main window. setLayer fills it from the
    ''' current database and must return True for the dialog to open. On OK the chosen colours are
    ''' applied through setNewColor to the current document and the view is regenerated. The dialog
    ''' is disposed in Finally on every path.
    ''' </summary>
    Public Shared Sub XRefLayerColorDialog()
        Dim myDialog As F_XRefLayerColor = Nothing
        Try
            myDialog = New F_XRefLayerColor
            myDialog.setLocation(Bricscad.ApplicationServices.Application.MainWindow)
            Call Symbolica_UiMain.translateForm(myDialog)
            If myDialog.setLayer(AcadDocDatabase_Current) Then
                myDialog.myShowAsDialog()
                If myDialog.ButtonPressed_OK = True Then
                    myDialog.setNewColor(TORTERIOAcConn.AcadDocument_Current)
                    AcadDocument_Current.Editor.Regen()
                End If
            Else
                MessageAdd(Symbolica_UiMain.getResStr("Error filling XRefLayerColor-information"), "TORTERIO.Symbolica.DocCommands.XRefLayerColorDialog")
            End If

        Catch ex As System.Exception
            MessageAdd(Symbolica_UiMain.getResStr("Error filling XRefLayerColor-information"), "TORTERIO.Symbolica.DocCommands.XRefLayerColorDialog", ex)
        Finally
            If myDialog IsNot Nothing Then
                If Not myDialog.IsDisposed Then myDialog.Dispose()
                myDialog = Nothing
            End If
        End Try

    End Sub

#End Region

#Region "PlotALL"
    ''' <summary>
    ''' Plots either the active drawing or every top-level .dwg file in PlotFilesDirectory, using
    ''' the settings from the main dialog. BACKGROUNDPLOT is stored and set to 0 first; if that
    ''' fails, nothing is plotted and nothing is restored. In folder mode the first failing file
    ''' stops the rest. At the end, the messages since the start are shown when an error is among
    ''' them.
    ''' </summary>
    Public Shared Sub SymbolicaPlot()
        ' Message ID at the start; errors logged after it decide whether the final display
        ' appears.
        Dim tlastMsgID As Long = MessagesLastID(MsgTypes.All)
        Dim lActive As Boolean = True
        Dim lBackGroundPlot As Integer = 0

        'Store Systemvariable BackGroundPrint and set background print to off
        Try
            ' The old value is read before it is overwritten, so it can be set back after
            ' plotting.
            lBackGroundPlot = CInt(Bricscad.ApplicationServices.Application.GetSystemVariable("BACKGROUNDPLOT"))
            Bricscad.ApplicationServices.Application.SetSystemVariable("BACKGROUNDPLOT", 0)
        Catch ex As Exception
            MessageAdd2("Error setting systemvariable to prepare plot", ex)
            lActive = False
        End Try

        If lActive = True Then
            ' An empty folder setting means the active document's database file name is plotted.
            If Symbolica_UiMain.MainUI.PlotFilesDirectory = "" Then
                If Not Global.TORTERIO.Symbolica.SymbolicaPlot.execPlotSingle(Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database.Filename, Symbolica_UiMain.MainUI.PlotConfigName, Symbolica_UiMain.MainUI.PlotMediaName, Symbolica_UiMain.MainUI.PlotToPlotter, Symbolica_UiMain.MainUI.PlotScaleLineWeights, "") Then
                    MessageAdd2(Symbolica_UiMain.getResStr("Error(s) during print/plot occured"))
                End If
            Else
                Dim tmpPlotfiles As Collection = getPlotFileNames(Symbolica_UiMain.MainUI.PlotFilesDirectory)
                If tmpPlotfiles IsNot Nothing AndAlso tmpPlotfiles.Count > 0 Then
                    For Each tmpCollItem In tmpPlotfiles
                        Dim tmpPlotFile As String = CStr(tmpCollItem)
                        ' execPlotSingle returns False on failure; the loop then logs it, prints
                        ' the cancel notice and stops.
                        If Not Global.TORTERIO.Symbolica.SymbolicaPlot.execPlotSingle(tmpPlotFile, Symbolica_UiMain.MainUI.PlotConfigName, Symbolica_UiMain.MainUI.PlotMediaName, Symbolica_UiMain.MainUI.PlotToPlotter, Symbolica_UiMain.MainUI.PlotScaleLineWeights, "") Then
                            MessageAdd2(Symbolica_UiMain.getResStr("Error(s) during print/plot occured"))
                            Call AcSendMessage(Symbolica_UiMain.getResStr("PlotCommand cancelled"), True, False, True)
                            Exit For
                        End If
                    Next
                Else
                    MessageAdd2(Symbolica_UiMain.getResStr("No files to plot"))
                End If
            End If
        End If

        'Restore Systemvariable BackGroundPrint
        If lActive = True Then
            ' Restored only when the first step succeeded; lActive cannot have turned False in
            ' between, because only that first step sets it.
            Try
                Bricscad.ApplicationServices.Application.SetSystemVariable("BACKGROUNDPLOT", lBackGroundPlot)
            Catch ex As Exception
                MessageAdd2("Error re-setting systemvariable after plot", ex)
                lActive = False
            End Try
        End If

        ' MessagesErrOccured checks for error messages after tlastMsgID, and only then is the list
        ' shown.
        If MessagesErrOccured(tlastMsgID) Then Call MessagesShow(tlastMsgID, MsgTypes.All, Nothing, False, False)
    End Sub

    ''' <summary>
    ''' Returns a VB Collection with the full paths of the *.dwg files directly in DirName, without
    ''' subfolders. The result is never Nothing: a missing folder or no matches give an empty
    ''' Collection, which SymbolicaPlot reports as having no files.
    ''' </summary>
    Private Shared Function getPlotFileNames(ByVal DirName As String) As Collection
        Dim Res As New Collection
        If My.Computer.FileSystem.DirectoryExists(DirName) = True Then
            Dim tmpNames As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(DirName, FileIO.SearchOption.SearchTopLevelOnly, New String() {"*.dwg"})
            If tmpNames IsNot Nothing AndAlso tmpNames.Count > 0 Then
                For Each tmpFileName As String In tmpNames
                    Res.Add(tmpFileName)
                Next
            End If
        End If
        Return Res
    End Function

#End Region

#End Region

#Region "Attributes (Symbolica)"
    '------------------------------------------------------------------
    'Set defined attributes in dialog
    '------------------------------------------------------------------

    Public Shared Sub transferCODETYPEtoSymbols()

        ' Sets one fixed attribute tag to 0 or 1 on selected block references. The keyword prompt
        ' is answered first, and only then are the document lock, transaction and selection made.
        ' References that are proxies, have no attributes, lack the tag or already hold the value
        ' are skipped. Commit and Regen happen only when a value changed. Finally releases
        ' resources, shows new errors, restores focus and queues a regen and a prompt.
        Dim lastErr As Long = MessagesLastID()
        Dim BlockChanged As Boolean = False

        Dim DrawingLock As DocumentLock = Nothing
        Dim TrAct As Transaction = Nothing

        Try
            Call AcSetFocus()
            'Check for existence of Object
            Dim PO As New PromptKeywordOptions(Symbolica_UiMain.getResStr("New value for TAG_STANDARD_ELVONIA [0/1]: "), "0 1")
            ' Only the keywords 0 and 1 are valid; Enter alone and free text are not accepted.
            PO.AllowNone = False
            PO.AllowArbitraryInput = False

            Dim pen As PromptResult = AcadDoc.Editor.GetKeywords(PO)
            If pen.Status = PromptStatus.OK OrElse pen.Status = PromptStatus.Keyword Then
                ' StringResult holds the chosen keyword. The Case repeats the 0/1 limit, so no
                ' other value can be written.
                Select Case pen.StringResult
                    Case "0", "1"
                        'get Drawinglock
                        DrawingLock = AcadDoc.LockDocument()
                        ' The lock and transaction exist only after a valid answer. When the
                        ' prompt is cancelled, TrAct stays Nothing, and the commit below is not
                        ' reached because BlockChanged is still False.
                        TrAct = AcadDoc.TransactionManager.StartTransaction()

                        'Select Blocks
                        Dim SelSet As SelectionSet = getSelectionSet_ByObjectType(AcadDocEditor_Current, "INSERT", "*", True, True, Symbolica_UiMain.getResStr("Select Blocks to write attributes to: "))
                        If SelSet IsNot Nothing AndAlso SelSet.GetObjectIds.Length > 0 Then
                            For Each id As ObjectId In SelSet.GetObjectIds
                                If id.IsValid = True AndAlso id.IsErased = False Then
                                    'Blockreference
                                    Dim tmpBref As BlockReference = getObjectByObjectID(TrAct, id, OpenMode.ForRead)
                                    ' Proxy entities and references without attributes are skipped
                                    ' before the tag lookup.
                                    If tmpBref.IsAProxy = False AndAlso tmpBref.AttributeCollection IsNot Nothing AndAlso tmpBref.AttributeCollection.Count > 0 Then
                                        Dim AttRef As AttributeReference = BlockRefGetAttRef(TrAct, tmpBref.AttributeCollection, "TAG_STANDARD_ELVONIA", OpenMode.ForWrite)
                                        ' Written only when different, so BlockChanged marks a
                                        ' real change and an unchanged drawing gets no commit.
                                        If AttRef IsNot Nothing AndAlso AttRef.TextString <> pen.StringResult Then
                                            AttRef.TextString = pen.StringResult
                                            BlockChanged = True
                                        End If
                                    End If
                                End If
                            Next
                        End If
                End Select

                If BlockChanged = True Then TrAct.Commit() : AcadDoc.Editor.Regen()
            End If

        Catch ex As System.Exception
            MessageAdd(Symbolica_UiMain.getResStr("Error transfering TAG_NUMMER_NORM to Symbols"), "TORTERIO.Symbolica.DocCommands.transferCODETYPEtoSymbols", ex)
        Finally
            If TrAct IsNot Nothing Then
                TrAct.Dispose()
                TrAct = Nothing
            End If
            If DrawingLock IsNot Nothing Then
                DrawingLock.Dispose()
                DrawingLock = Nothing
            End If
            ' Errors from this run are shown even when an exception ended it early.
            If MessagesErrOccured(lastErr) = True Then
                Call MessagesShow(lastErr)
            End If
            Call AcSetFocus()
            ' The regen is queued through the command line after the lock and transaction are
            ' released.
            Call AcSendCommand("_regen" & vbCrLf)
            Call AcSendCommandPrompt()
        End Try

    End Sub

    ''' <summary>
    ''' Copies the plant code from the title block's ANLCODE attribute into the PLANTCODE and
    ''' PLANTMEMBER attributes of selected block references. A dialog, prefilled with that code in
    ''' both fields, lets the user edit the values and choose per attribute whether filled values
    ''' may be overwritten. An empty attribute is always filled; a filled one that differs is
    ''' replaced only when the matching overwrite option is set. One commit covers all changes.
    ''' Finally shows new errors, restores focus and queues a regen.
    ''' </summary>
    Public Shared Sub transferANLCODEtoSymbols()

        Dim lastErr As Long = MessagesLastID()
        Dim BlockChanged As Boolean = False

        Dim DrawingLock As DocumentLock = Nothing
        Dim TrAct As Transaction = Nothing

        Dim tmpForm As F_PlantCodeOverwrite = Nothing

        Try
            'get Drawinglock
            DrawingLock = AcadDoc.LockDocument()
            TrAct = AcadDoc.TransactionManager.StartTransaction()

            'Get Title-Block
            Dim RefBlock As AttributeCollection = OMVspecific.getSkAttributes(TrAct, AcadDoc.Database)
            ' Missing title block attributes or an empty collection both stop here with a message;
            ' nothing is selected or written.
            If RefBlock Is Nothing Then
                MessageAdd(Symbolica_UiMain.getResStr("TitleBlock not found"), "TORTERIO.Symbolica.DocCommands.transferANLCODEtoSymbols")
            ElseIf RefBlock.Count <= 0 Then
                MessageAdd(Symbolica_UiMain.getResStr("TitleBlock not found"), "TORTERIO.Symbolica.DocCommands.transferANLCODEtoSymbols")
            Else
                ' Trimmed value of ANLCODE from the title block.
                Dim AttVal_PlantCode As String = BlockRefGetAttValue(TrAct, RefBlock, "ANLCODE").Trim

                tmpForm = New F_PlantCodeOverwrite()
                Call tmpForm.setLocation(Bricscad.ApplicationServices.Application.MainWindow)
                Call Symbolica_UiMain.translateForm(tmpForm)
                ' Both fields start with the same title block value; the user can change or clear
                ' either.
                tmpForm.AttVal_PlantCode = AttVal_PlantCode
                tmpForm.AttVal_PlantMember = AttVal_PlantCode
                tmpForm.myShowAsDialog()
                ' Needs OK plus at least one non-empty field. A field holding only blanks passes
                ' this test, but WithPlantCode or WithPlantMember below is then False, so that
                ' attribute is left alone.
                If tmpForm.ButtonPressed_OK = True AndAlso (tmpForm.AttVal_PlantCode.Length > 0 OrElse tmpForm.AttVal_PlantMember.Length > 0) Then
                    Dim NewPlantCode As String = tmpForm.AttVal_PlantCode
                    Dim WithPlantCode As Boolean = NewPlantCode.Trim.Length > 0
                    Dim WithPlantCodeOverwrite As Boolean = tmpForm.OverwritePlantCode
                    Dim NewPlantMember As String = tmpForm.AttVal_PlantMember
                    Dim WithPlantMember As Boolean = NewPlantMember.Trim.Length > 0
                    Dim WithPlantMemberOverwrite As Boolean = tmpForm.OverwritePlantMember
                    'Select Blocks
                    Dim SelSet As SelectionSet = getSelectionSet_ByObjectType(AcadDocEditor_Current, "INSERT", "*", True, True, Symbolica_UiMain.getResStr("Select Blocks to write attributes to: "))
                    If SelSet IsNot Nothing AndAlso SelSet.GetObjectIds.Length > 0 Then
                        For Each id As ObjectId In SelSet.GetObjectIds
                            If id.IsValid = True AndAlso id.IsErased = False Then
                                'Blockreference
                                Dim tmpBref As BlockReference = getObjectByObjectID(TrAct, id, OpenMode.ForRead)
                                If tmpBref.IsAProxy = False AndAlso tmpBref.AttributeCollection IsNot Nothing AndAlso tmpBref.AttributeCollection.Count > 0 Then
                                    If WithPlantCode = True Then
                                        Dim AttRefPlantCode As AttributeReference = BlockRefGetAttRef(TrAct, tmpBref.AttributeCollection, "PLANTCODE", OpenMode.ForWrite)
                                        If AttRefPlantCode IsNot Nothing Then
                                            ' Three cases per attribute. Empty after Trim is
                                            ' filled: "" becomes "A1". Equal to the new value
                                            ' stays. Different, such as "B2", becomes "A1" only
                                            ' when overwrite is chosen.
                                            If AttRefPlantCode.TextString.Trim.Length = 0 Then
                                                AttRefPlantCode.TextString = NewPlantCode
                                                BlockChanged = True
                                            Else
                                                If AttRefPlantCode.TextString <> NewPlantCode Then
                                                    If WithPlantCodeOverwrite = True Then AttRefPlantCode.TextString = NewPlantCode : BlockChanged = True
                                                End If
                                            End If
                                        End If
                                    End If
                                    ' Same three cases as for PLANTCODE, using the member value
                                    ' and its own overwrite option.
                                    If WithPlantMember = True Then
                                        Dim AttRefPlantMember As AttributeReference = BlockRefGetAttRef(TrAct, tmpBref.AttributeCollection, "PLANTMEMBER", OpenMode.ForWrite)
                                        If AttRefPlantMember IsNot Nothing Then
                                            If AttRefPlantMember.TextString.Trim.Length = 0 Then
                                                AttRefPlantMember.TextString = NewPlantMember
                                                BlockChanged = True
                                            Else
                                                If AttRefPlantMember.TextString <> NewPlantMember Then
                                                    If WithPlantMemberOverwrite = True Then AttRefPlantMember.TextString = NewPlantMember : BlockChanged = True
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            End If
            If BlockChanged = True Then TrAct.Commit() : AcadDoc.Editor.Regen()

        Catch ex As System.Exception
            MessageAdd(Symbolica_UiMain.getResStr("Error transfering PlantCode to Symbols"), "TORTERIO.Symbolica.DocCommands.transferANLCODEtoSymbols", ex)
        Finally
            If TrAct IsNot Nothing Then
                TrAct.Dispose()
                TrAct = Nothing
            End If
            If DrawingLock IsNot Nothing Then
                DrawingLock.Dispose()
                DrawingLock = Nothing
            End If
            ' The form is disposed whether or not it was shown.
            If tmpForm IsNot Nothing Then tmpForm.Dispose()
            If MessagesErrOccured(lastErr) = True Then
                Call MessagesShow(lastErr)
            End If
            Call AcSetFocus()
            Call AcSendCommand("_regen" & vbCrLf)
            Call AcSendCommandPrompt()
        End Try

    End Sub

#End Region

#Region "CreatePDF-Layout"
    '------------------------------------------------------------------
    'Create a sheet-layout
    '------------------------------------------------------------------

    Friend Shared Function getElvoniaSkAttributes(ByRef AcadDoc As Bricscad.ApplicationServices.Document, ByVal DocTypeName As String, ByVal AttName As String) As String
        ' Reads attribute AttName from the title block and returns its trimmed value with the
        ' DocTypeName prefix removed. It returns "" when the title block or attribute is missing
        ' or empty, or when the value does not start with DocTypeName ignoring case, and each of
        ' those cases is logged. The transaction only reads and is disposed without commit. For
        ' example, value "ISO 12-345-6" with DocTypeName "ISO" returns "12-345-6"; with
        ' DocTypeName "" the whole trimmed value comes back.
        Dim Res As String = ""
        Dim TrAct As Transaction = Nothing
        Dim ok As Boolean = False

        Try
            TrAct = AcadDoc.TransactionManager.StartTransaction()
            Dim result As String = ""

            'Get Title-Block
            Dim RefBlock As AttributeCollection = OMVspecific.getSkAttributes(TrAct, AcadDoc.Database)
            If RefBlock Is Nothing OrElse RefBlock.Count <= 0 Then
                MessageAdd(Symbolica_UiMain.getResStr("TitleBlock not found"), "TORTERIO.Symbolica.DocCommands.getElvoniaSkAttributes")
            Else
                result = BlockRefGetAttValue(TrAct, RefBlock, AttName).Trim()

                If result Is Nothing OrElse result.Length = 0 Then
                    MessageAdd(Symbolica_UiMain.getResStr("TitleBlock not found or invalid (Attribute '" & AttName & "' missing or not filled)"), "TORTERIO.Symbolica.DocCommands.getElvoniaSkAttributes")
                ElseIf DocTypeName.Trim.Length > 0 AndAlso result.ToUpper.StartsWith(DocTypeName.ToUpper) = False Then
                    MessageAdd(Symbolica_UiMain.getResStr("Drawing seems to be no " & DocTypeName & " (Attribute '" & AttName & "' does not start with '" & DocTypeName & "')"), "TORTERIO.Symbolica.DocCommands.getElvoniaSkAttributes")
                Else
                    ' Mid is 1-based: for "ISO" (length 3) the copy starts at the fourth
                    ' character, and Trim removes the blank after the prefix.
                    Res = Mid(result, DocTypeName.Length + 1).Trim
                    ok = True
                End If
            End If
        Catch ex As System.Exception
            MessageAdd(Symbolica_UiMain.getResStr("unknown Error"), "TORTERIO.Symbolica.DocCommands.getElvoniaSkAttributes", ex)
        Finally
            If TrAct IsNot Nothing Then
                TrAct.Dispose()
                TrAct = Nothing
            End If
        End Try
        Return Res
    End Function

#Region "ELVONIA-Specific Heating Circuit Layout"

    ''' <summary>
    ''' Creates one layout per heating circuit confirmed in the F_HeizKreise dialog. It first
    ''' prepares the pipe number from the title block's BEZEICHNUNG and a media name built from
    ''' attribute F. Then, for each grid row, the layout name is the prefix plus the circuit number,
    ''' and execPlotSingle is called with a plotter chosen from the installed printers. On success,
    ''' SymbolicaHeatingCircuit_prepareLayout works on the current space. The automatic layout
    ''' viewport preference is off during the loop, and events are off for the whole run.
    ''' </summary>
    Public Shared Sub SymbolicaHeatingCircuit_CreateLayouts()
        Dim lastErr As Long = MessagesLastID()

        Dim lLoadModulEventsActive As Boolean = DocEvents.EventsActive
        DocEvents.EventsActive = False

        Dim AcadApp As BricscadApp.IAcadApplication = Nothing
        Dim Doc As BricscadApp.IAcadDocument = Nothing

        ' Holds the user's LayoutCreateViewport preference so it can be restored after the loop.
        Dim PreferenceLayoutViewport As Boolean = True

        Dim myDialog As F_HeizKreise = Nothing

        Try
            Dim GO As Boolean = True
            Dim ltgNr As String = ""
            ' Default media rule, used when attribute F is unusable.
            Dim FNrule As String = "7"

            'Get Information for Layout
            If GO = True Then
                ltgNr = getElvoniaSkAttributes(AcadDocument_Current, "ISO", "BEZEICHNUNG")
                ' Needs at least two dashes. ltgNr then becomes the part that TORTERIO_StringPart
                ' returns for index 1 of the dash-split value; otherwise it is emptied.
                If ltgNr.Length > 0 AndAlso TORTERIO.TORTERIOTools.TORTERIOString.TORTERIO_CharCount(ltgNr, "-") >= 2 Then
                    ltgNr = TORTERIO.TORTERIOTools.TORTERIOString.TORTERIO_StringPart(ltgNr, 1, "-")
                Else
                    ltgNr = ""
                End If
            End If

            If GO = True Then
                FNrule = getElvoniaSkAttributes(AcadDocument_Current, "", "F")
                ' A one-character F, such as "3", gives "A3q"; anything else, including "" or
                ' "10", gives "A7q". The result is passed to execPlotSingle in the argument
                ' position where SymbolicaPlot passes PlotMediaName.
                If FNrule IsNot Nothing AndAlso FNrule.Trim.Length = 1 Then
                    FNrule = "A" & FNrule & "q"
                Else
                    FNrule = "A7q"
                End If
            End If

            If GO = True Then
                ' GO is cleared before the dialog, so only OK with grid data lets the run
                ' continue; any other outcome ends it without a message.
                GO = False
                myDialog = New F_HeizKreise()

                myDialog.LtgNr = ltgNr
                myDialog.setLocation(Bricscad.ApplicationServices.Application.MainWindow)
                Call Symbolica_UiMain.translateForm(myDialog)
                If myDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    If myDialog.XlsGridData IsNot Nothing Then
                        GO = True
                    End If
                End If
            End If

            If GO = True Then
                'Get References to current drawing
                AcadApp = AcadAppCOM
                Doc = AcadDocCOM

                If Doc IsNot Nothing Then
                    ' Read and switched off before the loop, then restored in the inner Finally,
                    ' also when a row throws.
                    PreferenceLayoutViewport = AcadApp.Preferences.Display.LayoutCreateViewport
                    AcadApp.Preferences.Display.LayoutCreateViewport = False
                    Try
                        ' One Try wraps the whole loop, so an exception in any row also ends the
                        ' remaining rows.
                        For Each row As DataGridViewRow In myDialog.XlsGridData
                            ' Rows must be bound to DataRowView items, such as rows of a
                            ' DataTable; otherwise CType throws and the loop ends in the Catch
                            ' below.
                            Dim rowTableRow As DataRow = CType(row.DataBoundItem, DataRowView).Row
                            'Get DB-Record from GridData
                            'HCNR_[HEIZKREISNUMMER]
                            Dim LayoutName As String = ""
                            ' The circuit-number column is accepted under two spellings. When
                            ' neither exists, the number is empty and the layout name is only the
                            ' prefix. For example, "12" gives "HCNR_12".
                            If rowTableRow.Table.Columns.Contains("Heizkreis-Nr#:") = True Then
                                LayoutName = rowTableRow.Item("Heizkreis-Nr#:").ToString
                            ElseIf rowTableRow.Table.Columns.Contains("Heizkreis-Nr.:") = True Then
                                LayoutName = rowTableRow.Item("Heizkreis-Nr.:").ToString
                            End If
                            LayoutName = SymbolicaHeatingCircuit_LayoutNamePrefix & LayoutName
                            ' Default plotter configuration, replaced below only when a printer
                            ' name matches the narrower pattern.
                            Dim LayoutPlotter As String = "ELVONIA_TiffFileOut.pc3"
                            Dim isAdobeExist As Boolean = False
                            ' The printer list is scanned again for every row, and the result is
                            ' the same each time.
                            For Each strPrinter As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
                                If strPrinter.ToUpper Like "*ADOBE*" Then
                                    isAdobeExist = True
                                    Exit For
                                End If
                            Next
                            If isAdobeExist = True Then
                                For Each strPrinter As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
                                    Debug.Print("")
                                    ' The second scan needs the narrower pattern; a printer that
                                    ' matches only the first pattern leaves the default in place.
                                    If strPrinter.ToUpper Like "*ADOBE*PDF*" Then
                                        LayoutPlotter = "ELVONIA_PdfFileOut_AdobePro9.pc3"
                                        Exit For
                                    End If
                                Next
                            End If

                            ' Called with the drawing's full path, the chosen plotter, the media
                            ' name and the layout name. On False the row is reported and not
                            ' prepared.
                            If Global.TORTERIO.Symbolica.SymbolicaPlot.execPlotSingle(Doc.FullName, LayoutPlotter, FNrule, False, False, LayoutName) = False Then
                                MessageAdd(Symbolica_UiMain.getResStr("Error(s) during print/plot occured"), "TORTERIO.Symbolica.DocCommands.SymbolicaPlot")
                            Else
                                ' Works on the database's current space; ZoomExtents follows only
                                ' for rows where the plot call succeeded.
                                SymbolicaHeatingCircuit_prepareLayout(AcadDocDatabase_Current, rowTableRow)
                                AcadApp.ZoomExtents()
                            End If
                        Next
                    Catch ex As System.Exception
                        MessageAdd("Unknown Error creating HeatingCitcuit Layout(s)", "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaCommands.SymbolicaHeatingCircuit_CreateLayouts", ex)
                    Finally
                        AcadApp.Preferences.Display.LayoutCreateViewport = PreferenceLayoutViewport
                    End Try
                Else
                    MessageAdd("Can not connect to AcadDocCOM", "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaCommands.SymbolicaHeatingCircuit_CreateLayouts")
                End If
            Else
                'Zwangsabbruch angefordert
            End If

        Catch ex As System.Exception
            MessageAdd("Error in function SymbolicaHeatingCircuit_CreateLayouts", "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaCommands.SymbolicaHeatingCircuit_CreateLayouts", ex)
        Finally
            Try
                If myDialog IsNot Nothing Then
                    If myDialog.IsDisposed = False Then myDialog.Dispose()
                    myDialog = Nothing
                End If
            Catch ex As Exception
            End Try

            ' The events flag is restored in Finally, and messages are shown only afterwards.
            DocEvents.EventsActive = lLoadModulEventsActive

        End Try

        ' Any message added since the start triggers the display, not only errors.
        If lastErr < MessagesLastID() Then Call MessagesShow(lastErr)
    End Sub

    ''' <summary>
    ''' Prepares the current paper layout for one heating circuit inside one transaction. It freezes
    ''' six fixed layers in the layout's model viewport, then copies the drawing's title block with
    ''' its attributes into the layout and places and scales it by sheet size. It then inserts the
    ''' language-dependent heating circuit block and fills its attributes from Row. Each step runs
    ''' only while GO is True, and the transaction is committed only when GO is still True at the
    ''' end.
    ''' </summary>
    Private Shared Function SymbolicaHeatingCircuit_prepareLayout(ByRef AcadDocDB As Database, ByRef Row As DataRow) As Boolean
        Dim Res As Boolean = False
        Dim TrAct As Transaction = Nothing

        Try
            TrAct = AcadDocDB.TransactionManager.StartTransaction

            Dim GO As Boolean = True

            'Switch to current Layout
            Dim CurSpace As BlockTableRecord = Nothing
            If GO = True Then
                ' Nothing unless the current space is a paper space, which stops all further
                ' steps.
                CurSpace = getCurrentLayoutSpace(AcadDocDB, TrAct)
                GO = CurSpace IsNot Nothing
            End If

            Dim tmpLayout As Layout = Nothing
            ' 1 for all paper units except pixels; for pixels, the fixed coordinates and scales
            ' below are multiplied by the constant set here.
            Dim dwgToLayoutFactor As Double = 1
            If GO = True Then
                ' The layout object behind the current space, read only for its paper units.
                tmpLayout = TrAct.GetObject(CurSpace.LayoutId, OpenMode.ForRead)
                If tmpLayout.PlotPaperUnits = PlotPaperUnit.Pixels Then
                    'Change Paper Units for DIN A4
                    dwgToLayoutFactor = 11.811023622047244
                End If
            End If

            If GO = True Then
                'Hide X_SKO_ALG_____
                'Hide X_SKO_IND_____
                'Hide X_SKO_TXT_____

                'Hide X_ALG_STL_____
                'Hide X_STL_ALG_____
                'Hide X_STL_TXT_____

                Dim VpId As ObjectId = SymbolicaHeatingCircuit_getLayoutViewport(AcadDocDB, TrAct, CurSpace)

                'HC-Description-Texlayer
                Call TORTERIOAcLayout.ViewportFreezeLayer(TrAct, VpId, "X_SKO_ALG_____")

                ' Each call passes the same VpId from SymbolicaHeatingCircuit_getLayoutViewport.
                ' It is the null ObjectId when the layout has no matching viewport.
                Call TORTERIOAcLayout.ViewportFreezeLayer(TrAct, VpId, "X_SKO_IND_____")
                Call TORTERIOAcLayout.ViewportFreezeLayer(TrAct, VpId, "X_SKO_TXT_____")

                Call TORTERIOAcLayout.ViewportFreezeLayer(TrAct, VpId, "X_ALG_STL_____")
                Call TORTERIOAcLayout.ViewportFreezeLayer(TrAct, VpId, "X_STL_ALG_____")
                Call TORTERIOAcLayout.ViewportFreezeLayer(TrAct, VpId, "X_STL_TXT_____")
            End If

            'Get Properties from Titleblock
            Dim tmpFNR As String = ""
            Dim tmpTitleBlockLayerId As ObjectId = Nothing

            'Copy Title-Block into the layout
            If GO = True Then
                ' Title block reference found by getSkBlockRefID; an invalid or erased ID cancels
                ' the rest with a message.
                Dim tmpTitleBRefId As ObjectId = OMVspecific.getSkBlockRefID(TrAct, AcadDocDB)
                If tmpTitleBRefId.IsValid = True AndAlso tmpTitleBRefId.IsErased = False Then
                    Dim tmpTitleBRef As BlockReference = getObjectByObjectID(TrAct, tmpTitleBRefId, OpenMode.ForRead)
                    ' Sheet-size attribute F, read before cloning. "3" selects one set of
                    ' placements below, and any other value selects the other set.
                    tmpFNR = BlockRefGetAttValue(TrAct, tmpTitleBRef.AttributeCollection, "F")
                    tmpTitleBlockLayerId = tmpTitleBRef.LayerId
                    ' Clone of the reference object only, carrying the original's block, layer,
                    ' position and scale.
                    Dim tmpNewBRef As BlockReference = tmpTitleBRef.Clone

                    'Place to new space (during getTitleBlock the Current-layer may have changed to a non-layout-layer or other layout)
                    If CurSpace.IsWriteEnabled = False Then CurSpace = getObjectByObjectID(TrAct, CurSpace.ObjectId, OpenMode.ForWrite)
                    ' The clone first becomes a database object in the layout; the attribute
                    ' clones are then appended to it and registered in the same transaction.
                    CurSpace.AppendEntity(tmpNewBRef)
                    TrAct.AddNewlyCreatedDBObject(tmpNewBRef, True)
                    ' The clone carries no attribute references: each one is copied onto it.
                    For Each tmpAttId As ObjectId In tmpTitleBRef.AttributeCollection
                        Dim tmpNewAtt As AttributeReference = CType(TrAct.GetObject(tmpAttId, OpenMode.ForRead), AttributeReference).Clone
                        tmpNewBRef.AttributeCollection.AppendAttribute(tmpNewAtt)
                        TrAct.AddNewlyCreatedDBObject(tmpNewAtt, True)
                    Next

                    'A3
                    If tmpFNR = "3" Then
                        ' For F "3", both the move target and the scale are multiplied by
                        ' dwgToLayoutFactor.
                        Call TORTERIOAcTools.BlockRefMove(TrAct, tmpNewBRef, New Point3d((412.0145548 * dwgToLayoutFactor), (11.9963212 * dwgToLayoutFactor), 0)) 'A3
                        Call TORTERIOAcTools.BlockRefScale(TrAct, tmpNewBRef, (0.9855 * dwgToLayoutFactor)) 'A3
                    Else
                        'A0
                        If dwgToLayoutFactor <> 1 Then
                            ' For other sheets, pixel layouts use fixed values that are not
                            ' multiplied by the factor. All other layouts use the pair in the Else
                            ' branch, where the factor is 1.
                            Call TORTERIOAcTools.BlockRefMove(TrAct, tmpNewBRef, New Point3d(6945.0118, 35.0641, 0))
                            Call TORTERIOAcTools.BlockRefScale(TrAct, tmpNewBRef, 11.5739)
                        Else
                            Call TORTERIOAcTools.BlockRefMove(TrAct, tmpNewBRef, New Point3d(591.0977199, 1.4511401, 0))
                            Call TORTERIOAcTools.BlockRefScale(TrAct, tmpNewBRef, 0.990226 * dwgToLayoutFactor) 'A3
                        End If
                    End If
                Else
                    MessageAdd("Error getting Title-Block in drawing, Function cancelled", "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaCommands.SymbolicaHeatingCircuit_prepareLayout")
                    GO = False
                End If
            End If

            Dim BlockName2Insert As String = ""
            'Load Block to drawindocument (paperspace)
            If GO = True Then
                ' Language DE or EN picks the block file. Any other value leaves the name empty,
                ' FileExists fails, and nothing of this layout preparation is committed.
                Select Case My.Settings.OMVspec_HeatingBlockLanguage
                    Case "DE" : BlockName2Insert = My.Settings.OMVspec_HeatingBlockGerman
                    Case "EN" : BlockName2Insert = My.Settings.OMVspec_HeatingBlockEnglish
                End Select
                ' The placeholder in the setting is replaced by the configured apps folder.
                BlockName2Insert = BlockName2Insert.Replace("<TORTERIOAcadAppsPath>", My.Settings.TORTERIOAcadAppsPath)
                If My.Computer.FileSystem.FileExists(BlockName2Insert) = False Then
                    MessageAdd("Error getting HeatingCircuit-Block (" & BlockName2Insert & " does not exist), Function cancelled", "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaCommands.SymbolicaHeatingCircuit_prepareLayout")
                    GO = False
                End If
            End If

            If GO = True Then
                'Insert at given Position
                Dim InsertPosition As New Point3d(0, 0, 0)
                Dim InsertScale As New Scale3d
                ' Same sheet-size split as for the title block: F "3" uses factor-scaled values,
                ' and other sheets use a fixed pixel or non-pixel placement.
                If tmpFNR = "3" Then
                    InsertPosition = New Point3d((412.0451 * dwgToLayoutFactor), (289.9316 * dwgToLayoutFactor), 0)  'A3
                    InsertScale = New Scale3d((0.8 * dwgToLayoutFactor), (0.8 * dwgToLayoutFactor), (0.8 * dwgToLayoutFactor)) 'A3
                Else
                    If dwgToLayoutFactor <> 1 Then
                        InsertPosition = New Point3d(6887.142449, 3414.636529, 0)
                        InsertScale = New Scale3d(dwgToLayoutFactor, dwgToLayoutFactor, dwgToLayoutFactor)
                    Else
                        InsertPosition = New Point3d(586.14658, 290.59772, 0)  'A3
                        InsertScale = New Scale3d(dwgToLayoutFactor, dwgToLayoutFactor, dwgToLayoutFactor) 'A3
                    End If
                End If
                ' Inserted on the layer of the original title block; an invalid ID means the
                ' insert failed.
                Dim tmpBrefId As ObjectId = TORTERIOAcTools.BlockRefInsert(TrAct, CurSpace, BlockName2Insert, InsertPosition, tmpTitleBlockLayerId, InsertScale, 0, True, MsgTypes.Error)
                'Place to readable
                If tmpBrefId.IsValid = True Then
                    Dim tmpNewBRef As BlockReference = getObjectByObjectID(TrAct, tmpBrefId, OpenMode.ForRead)

                    'Fill AttValues
                    BlockRefSetAttValue(TrAct, tmpNewBRef.AttributeCollection, "ROHRLEITUNGSNR.:", Row("Rohrleitungsnummer").ToString, False, False)
                    ' Attributes are filled partly from named columns and partly by column index.
                    ' Row must therefore contain the named columns and at least 35 columns (up to
                    ' index 34). A missing column throws, and the Catch discards the whole layout
                    ' preparation.
                    BlockRefSetAttValue(TrAct, tmpNewBRef.AttributeCollection, "HEIZKVERTEILER", Row.Item(1).ToString, False, False)
                    BlockRefSetAttValue(TrAct, tmpNewBRef.AttributeCollection, "HEIZKREISNUMMER", Row.Item(2).ToString, False, False)
                    BlockRefSetAttValue(TrAct, tmpNewBRef.AttributeCollection, "BEZEICHNUNG", Row("Bezeichnung").ToString, False, False)
                    BlockRefSetAttValue(TrAct, tmpNewBRef.AttributeCollection, "NENNWEITE", Row("Nennweite DN").ToString, False, False)
                    BlockRefSetAttValue(TrAct, tmpNewBRef.AttributeCollection, "ROHRLEITUNG", Row.Item(5).ToString, False, False)
                    BlockRefSetAttValue(TrAct, tmpNewBRef.AttributeCollection, "ISOLIERSTAERKE", Row.Item(6).ToString, False, False)
                    BlockRefSetAttValue(TrAct, tmpNewBRef.AttributeCollection, "TEMPERATUR", Row.Item(7).ToString, False, False)
                    BlockRefSetAttValue(TrAct, tmpNewBRef.AttributeCollection, "WAERMEBEDARF", Row.Item(8).ToString, False, False)
                    BlockRefSetAttValue(TrAct, tmpNewBRef.AttributeCollection, "BELEGUNG", Row("Belegung -fach").ToString, False, False)
                    BlockRefSetAttValue(TrAct, tmpNewBRef.AttributeCollection, "EX", Row("Ex").ToString, False, False)
                    BlockRefSetAttValue(TrAct, tmpNewBRef.AttributeCollection, "HEIZK.O.HEIZB.", Row.Item(11).ToString, False, False)
                    BlockRefSetAttValue(TrAct, tmpNewBRef.AttributeCollection, "LAENGE", Row.Item(12).ToString, False, False)
                    BlockRefSetAttValue(TrAct, tmpNewBRef.AttributeCollection, "WIDERSTAND", Row.Item(13).ToString, False, False)
                    BlockRefSetAttValue(TrAct, tmpNewBRef.AttributeCollection, "ISOL.WIDERST.", Row.Item(14).ToString, False, False)
                    BlockRefSetAttValue(TrAct, tmpNewBRef.AttributeCollection, "HOCHSPANNUNG", Row.Item(15).ToString, False, False)
                    BlockRefSetAttValue(TrAct, tmpNewBRef.AttributeCollection, "LEISTUNG", Row.Item(16).ToString, False, False)
                    BlockRefSetAttValue(TrAct, tmpNewBRef.AttributeCollection, "GESAMTLEISTUNG", Row.Item(17).ToString, False, False)
                    BlockRefSetAttValue(TrAct, tmpNewBRef.AttributeCollection, "SPANNUNG", Row.Item(18).ToString, False, False)
                    BlockRefSetAttValue(TrAct, tmpNewBRef.AttributeCollection, "STROM", Row.Item(19).ToString, False, False)
                    BlockRefSetAttValue(TrAct, tmpNewBRef.AttributeCollection, "E.-KST", Row.Item(20).ToString, False, False)
                    BlockRefSetAttValue(TrAct, tmpNewBRef.AttributeCollection, "UE-KST1", Row.Item(21).ToString, False, False)
                    BlockRefSetAttValue(TrAct, tmpNewBRef.AttributeCollection, "STK1", Row.Item(22).ToString, False, False)
                    BlockRefSetAttValue(TrAct, tmpNewBRef.AttributeCollection, "R.-KST", Row.Item(23).ToString, False, False)
                    BlockRefSetAttValue(TrAct, tmpNewBRef.AttributeCollection, "UE-KST2", Row.Item(24).ToString, False, False)
                    BlockRefSetAttValue(TrAct, tmpNewBRef.AttributeCollection, "STK2", Row.Item(25).ToString, False, False)
                    BlockRefSetAttValue(TrAct, tmpNewBRef.AttributeCollection, "REGL", Row.Item(26).ToString, False, False)
                    BlockRefSetAttValue(TrAct, tmpNewBRef.AttributeCollection, "TEMP1", Row.Item(27).ToString, False, False)
                    BlockRefSetAttValue(TrAct, tmpNewBRef.AttributeCollection, "STK3", Row.Item(28).ToString, False, False)
                    BlockRefSetAttValue(TrAct, tmpNewBRef.AttributeCollection, "U.-TEM", Row.Item(29).ToString, False, False)
                    BlockRefSetAttValue(TrAct, tmpNewBRef.AttributeCollection, "TEMP2", Row.Item(30).ToString, False, False)
                    BlockRefSetAttValue(TrAct, tmpNewBRef.AttributeCollection, "STK4", Row.Item(31).ToString, False, False)
                    BlockRefSetAttValue(TrAct, tmpNewBRef.AttributeCollection, "BEGR", Row.Item(32).ToString, False, False)
                    BlockRefSetAttValue(TrAct, tmpNewBRef.AttributeCollection, "TEMP3", Row.Item(33).ToString, False, False)
                    BlockRefSetAttValue(TrAct, tmpNewBRef.AttributeCollection, "STK5", Row.Item(34).ToString, False, False)
                Else
                    MessageAdd("Unknown Error inserting Title-Block in drawing, Function cancelled", "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaCommands.SymbolicaHeatingCircuit_prepareLayout")
                End If
            End If

            ' The commit covers the frozen layers, the title block copy and the inserted block
            ' together.
            If GO = True Then
                TrAct.Commit()
            End If
        Catch ex As System.Exception
            MessageAdd("Unknown Error preparing heating-circuit layout, Function cancelled", "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaCommands.SymbolicaHeatingCircuit_prepareLayout", ex)
        Finally
            If TrAct IsNot Nothing Then
                TrAct.Dispose()
                TrAct = Nothing
            End If
        End Try
        Return Res
    End Function

    ''' <summary>
    ''' Returns the block record of the database's current space when its name contains PAPER in any
    ''' case, otherwise Nothing with a message. Exceptions are logged and also give Nothing.
    ''' </summary>
    Private Shared Function getCurrentLayoutSpace(ByRef AcadDocDB As Database, ByVal TrAct As Transaction) As BlockTableRecord
        Dim Res As BlockTableRecord = Nothing
        Try
            ' The test below reads (name Like "*PAPER*") = False, because Like and = share
            ' precedence and group from the left. For example, "*MODEL_SPACE" fails, while
            ' "*PAPER_SPACE" passes.
            Dim curEnt As BlockTableRecord = getObjectByObjectID(TrAct, AcadDocDB.CurrentSpaceId, OpenMode.ForRead)

            'Wenn Ok, dann Layout-Teil extrahieren
            If curEnt Is Nothing OrElse curEnt.Name.ToUpper Like "*PAPER*" = False Then
                MessageAdd("Current Space is no Layout", "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaCommands.getCurrentLayoutSpace")
                Res = Nothing
            Else
                Res = curEnt
            End If

        Catch ex As System.Exception
            MessageAdd("Error getting Current LayoutSpace", "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaCommands.getCurrentLayoutSpace")
        End Try

        Return Res

    End Function

    ''' <summary>
    ''' Returns the first viewport in the space, after the layout's own, whose COM object is a paper space viewport. Returns
    ''' a null ObjectId when there is none or when Space is not a paper space.
    ''' </summary>
    Private Shared Function SymbolicaHeatingCircuit_getLayoutViewport(ByRef AcadDocDB As Database, ByRef TrAct As Transaction, ByRef Space As BlockTableRecord) As ObjectId

        ' A new ObjectId is the null ID; it is returned when no viewport qualifies or when Space
        ' is not a paper space.
        Dim Res As New ObjectId
        'Wenn Ok, dann Layout-Teil extrahieren
        If Space IsNot Nothing AndAlso Space.Name.ToUpper Like "*PAPER*" Then
            For Each tmpDBObjId As ObjectId In Space
                ' Only entities whose DXF class name is VIEWPORT are opened.
                If tmpDBObjId.ObjectClass.DxfName.ToUpper = "VIEWPORT" Then
                    Dim tmpViewport As Viewport = getObjectByObjectID(TrAct, tmpDBObjId, OpenMode.ForRead)
                    ' Number 1 is the layout's own paper viewport; the text layers are frozen in the one showing the model.
                    If tmpViewport.Number > 1 AndAlso tmpViewport.AcadObject.GetType.Equals(GetType(BricscadDb.AcadPViewportClass)) Then
                        Res = tmpDBObjId
                        Exit For
                    End If
                End If
            Next
        Else
            'Paper-Space -not supported
        End If

        Return Res
    End Function


#End Region

#Region "ELVONIA-Specific Heating Circuit Block"
    ''' <summary>
    ''' Shared prefix for heating circuit layout names. SymbolicaHeatingCircuit_CreateLayouts builds
    ''' names with it, and createPublishConfigFile publishes only layouts whose names start with it,
    ''' so both sides depend on this one value.
    ''' </summary>
    Private Shared SymbolicaHeatingCircuit_LayoutNamePrefix As String = "HCNR_"


    ''' <summary>
    ''' Inserts the circuit start block. The file name is the start prefix setting plus "D.dwg" for
    ''' DE or "E.dwg" for EN, with the apps path placeholder replaced. Any other language keeps the
    ''' prefix as it is, without suffix or extension. Only an existing file is handed to
    ''' setHeatingBlockRef, with the circuit number filled in.
    ''' </summary>
    Public Shared Sub SymbolicaHeatingCircuit_InsertBlock_HCStart()
        Dim tmpFName As String = My.Settings.OMVspec_HeatingBlock_Start_PREFIX
        Select Case My.Settings.OMVspec_HeatingBlockLanguage
            Case "DE" : tmpFName = tmpFName & "D" & ".dwg"
            Case "EN" : tmpFName = tmpFName & "E" & ".dwg"
        End Select

        tmpFName = tmpFName.Replace("<TORTERIOAcadAppsPath>", My.Settings.TORTERIOAcadAppsPath)

        If My.Computer.FileSystem.FileExists(tmpFName) = True Then
            If setHeatingBlockRef(tmpFName, True) = False Then
                MessageAdd("Unknown Error inserting Block (" & tmpFName & "), Function cancelled", "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaCommands.SymbolicaHeatingCircuit_InsertBlock_HCStart")
            End If
        Else
            MessageAdd("Error inserting Block (" & tmpFName & " not found), Function cancelled", "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaCommands.SymbolicaHeatingCircuit_InsertBlock_HCStart")
        End If
    End Sub

    ''' <summary>
    ''' Same as the start block, but the file name comes from the end prefix setting.
    ''' </summary>
    Public Shared Sub SymbolicaHeatingCircuit_InsertBlock_HCEnd()
        Dim tmpFName As String = My.Settings.OMVspec_HeatingBlock_End_PREFIX
        Select Case My.Settings.OMVspec_HeatingBlockLanguage
            Case "DE" : tmpFName = tmpFName & "D" & ".dwg"
            Case "EN" : tmpFName = tmpFName & "E" & ".dwg"
        End Select

        tmpFName = tmpFName.Replace("<TORTERIOAcadAppsPath>", My.Settings.TORTERIOAcadAppsPath)

        If My.Computer.FileSystem.FileExists(tmpFName) = True Then
            If setHeatingBlockRef(tmpFName, True) = False Then
                MessageAdd("Unknown Error inserting Block (" & tmpFName & "), Function cancelled", "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaCommands.SymbolicaHeatingCircuit_InsertBlock_HCEnd")
            End If
        Else
            MessageAdd("Error inserting Block (" & tmpFName & " not found), Function cancelled", "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaCommands.SymbolicaHeatingCircuit_InsertBlock_HCEnd")
        End If

    End Sub

    ''' <summary>
    ''' The description block's full path comes straight from its setting with no language suffix;
    ''' only the placeholder is replaced.
    ''' </summary>
    Public Shared Sub SymbolicaHeatingCircuit_InsertBlock_HCDivDescription()
        Dim tmpFName As String = My.Settings.OMVspec_HeatingBlock_DivDescription

        tmpFName = tmpFName.Replace("<TORTERIOAcadAppsPath>", My.Settings.TORTERIOAcadAppsPath)

        If My.Computer.FileSystem.FileExists(tmpFName) = True Then
            If setHeatingBlockRef(tmpFName, True) = False Then
                MessageAdd("Unknown Error inserting Block (" & tmpFName & "), Function cancelled", "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaCommands.SymbolicaHeatingCircuit_InsertBlock_HCDivDescription")
            End If
        Else
            MessageAdd("Error inserting Block (" & tmpFName & " not found), Function cancelled", "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaCommands.SymbolicaHeatingCircuit_InsertBlock_HCDivDescription")
        End If

    End Sub

    ''' <summary>
    ''' Returns the trimmed HEIZKREISNUMMER of the first block reference in Space whose name starts
    ''' with HC_SK_DESC, ignoring case, and whose value is not blank. References are checked in the
    ''' space's own order, and with none found the result is "". For example, descriptions holding
    ''' "" and then " 7 " give "7".
    ''' </summary>
    Private Shared Function getHeatingCircuitNumber(ByRef TrAct As Transaction, ByRef Space As BlockTableRecord) As String
        Dim Res As String = ""
        For Each tmpObjId As ObjectId In Space
            If tmpObjId.IsValid = True AndAlso tmpObjId.IsErased = False Then
                ' DXF class INSERT marks block references; other entities are skipped without
                ' being opened.
                If tmpObjId.ObjectClass.DxfName = "INSERT" Then
                    Dim tmpBlkRef As BlockReference = getObjectByObjectID(TrAct, tmpObjId, OpenMode.ForRead)
                    If tmpBlkRef.Name.ToUpper Like "HC_SK_DESC*" = True Then
                        Dim tmpAttRef As AttributeReference = BlockRefGetAttRef(TrAct, tmpBlkRef.AttributeCollection, "HEIZKREISNUMMER", OpenMode.ForRead)
                        If tmpAttRef IsNot Nothing Then
                            If tmpAttRef.TextString.Trim.Length > 0 Then
                                Res = tmpAttRef.TextString.Trim
                                Exit For
                            End If
                        End If
                    End If
                End If
            End If
        Next

        Return Res
    End Function

    ''' <summary>
    ''' Inserts block file BlName at the origin of the current paper layout on the heating text
    ''' layer, scaled by dwgToLayoutFactor, and gives it the heating colour and a continuous
    ''' linetype. With FillAttHC, its HC attribute receives the circuit number found in that same
    ''' space. After the commit, a MOVE is sent so the user drags the block into place. Returns True
    ''' only when the MOVE was sent.
    ''' </summary>
    Private Shared Function setHeatingBlockRef(ByVal BlName As String, ByVal FillAttHC As Boolean) As Boolean
        Dim Res As Boolean = False
        'Neue Heizkreisnummer als Attributwert eintragen
        'Lockt das Document
        'Das Acad-Document und Database
        Dim tmpDoc As Bricscad.ApplicationServices.Document = Nothing
        Dim tmpDocLock As DocumentLock = Nothing
        Dim TrAct As Transaction = Nothing

        Try
            'Get Drawing-Lock
            tmpDoc = AcadDocument_Current
            tmpDocLock = tmpDoc.LockDocument
            TrAct = tmpDoc.TransactionManager.StartTransaction
            Dim GO As Boolean = True
            Dim CurrentSpace As BlockTableRecord = Nothing
            If GO = True Then
                ' Only a paper space passes; model space ends the method with Res False.
                CurrentSpace = getCurrentLayoutSpace(tmpDoc.Database, TrAct)
                GO = (CurrentSpace IsNot Nothing)
            End If

            If GO = True Then

                Dim InsertPoint As New Point3d(0, 0, 0)

                'Make Element on HC-Layer
                Dim HCLayerId As ObjectId = createLayer(TrAct, tmpDoc.Database, My.Settings.OMVspec_HeatingLayer_Text, 7, LineWeight.ByLayer, 0.5, "", True, True, False)

                'Get DimScale for Viewport thats whatever assigned to active layout
                Dim dwgToLayoutFactor As Double = 1
                ' IsLayout guards the layout lookup; for pixel paper units, the factor set here
                ' scales the block.
                If CurrentSpace.IsLayout = True Then
                    Dim tmpLayout As Layout = TrAct.GetObject(CurrentSpace.LayoutId, OpenMode.ForRead)
                    If tmpLayout.PlotPaperUnits = PlotPaperUnit.Pixels Then
                        'Change Paper Units for DIN A4
                        dwgToLayoutFactor = 11.811023622047244
                    End If
                End If

                ' Inserted at 0,0,0, which is also the MOVE base point below, so the block's
                ' insertion point follows the cursor.
                Dim tmpBrefId As ObjectId = BlockRefInsert(TrAct, CurrentSpace, BlName, InsertPoint, HCLayerId, New Scale3d(dwgToLayoutFactor, dwgToLayoutFactor, dwgToLayoutFactor), 0, True, MsgTypes.Error)

                'Place to readable
                Dim tmpBref As BlockReference = getObjectByObjectID(TrAct, tmpBrefId, OpenMode.ForRead)

                'Modify Color
                tmpBref.ColorIndex = My.Settings.OMVspec_HeatingColor
                ' Colour from OMVspec_HeatingColor and linetype CONTINUOUS are set on the
                ' reference itself, independent of the layer's settings.
                tmpBref.Linetype = "CONTINUOUS"

                ' The circuit number comes from the current paper space, the same space the block
                ' is inserted into.
                If FillAttHC = True Then
                    'Get Next Heating CircuitNumber from modelspace
                    BlockRefSetAttValue(TrAct, tmpBref.AttributeCollection, "HC", getHeatingCircuitNumber(TrAct, CurrentSpace))
                End If

                'Turn Ortho Off
                tmpDoc.Database.Orthomode = False

                ' Committed and disposed before the MOVE is sent, and set to Nothing so Finally
                ' does not dispose it again. The MOVE names the block through handent with its
                ' handle in hex: handle value 756 becomes "2F4". An empty answer and base point
                ' 0,0,0 follow.
                TrAct.Commit()
                TrAct.Dispose()
                TrAct = Nothing

                'call Moveing within command
                Call AcSendCommand("(command ""_MOVE"" (handent """ & Hex(tmpBref.Handle.Value) & """) """" ""0,0,0"")" & vbCr)

                Res = True

            End If

        Catch ex As System.Exception
            MessageAdd("Error inserting Block (" & BlName & "), Function cancelled", "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaCommands.setHeatingBlockRef")
        Finally
            If TrAct IsNot Nothing Then
                TrAct.Dispose()
                TrAct = Nothing
            End If
            If tmpDocLock IsNot Nothing Then
                tmpDocLock.Dispose()
                tmpDocLock = Nothing
            End If
        End Try
        Return Res
    End Function

    ''' <summary>
    ''' Prepares drawing a heating pipe and starts PLINE. It makes sure the graphic layer and
    ''' linetype exist, then sets the current layer, colour, linetype and linetype scale in the
    ''' database from the settings. It turns ortho off and sends PLINE. These current values stay
    ''' set after the polyline is drawn. A linetype that cannot be found or loaded is reported, and
    ''' PLINE is not started.
    ''' </summary>
    Public Shared Sub SymbolicaHeatingCircuit_DrawPLine()
        'Lockt das Document

        'Das Acad-Document und Database
        Dim tmpDoc As Bricscad.ApplicationServices.Document = Nothing
        Dim tmpDocLock As DocumentLock = Nothing
        Dim TrAct As Transaction = Nothing

        Try
            'Get Document-Lock
            tmpDoc = AcadDocument_Current
            tmpDocLock = tmpDoc.LockDocument
            TrAct = tmpDoc.TransactionManager.StartTransaction

            'Make Element on HC-Layer
            Dim HCLayerId As ObjectId = createLayer(TrAct, tmpDoc.Database, My.Settings.OMVspec_HeatingLayer_Graphic, 7, LineWeight.ByLayer, 0, "", True, True, False)

            'Test existence and load HeaingLinetype
            Dim tmpLType As LinetypeTableRecord = getLinetypeDef(TrAct, tmpDoc.Database, My.Settings.OMVspec_HeatingLinetype_Graphic, OpenMode.ForRead)
            ' Missing linetype: it is loaded by name from ACAD.lin and then looked up again.
            If tmpLType Is Nothing Then
                'Load linetype
                tmpDoc.Database.LoadLineTypeFile(My.Settings.OMVspec_HeatingLinetype_Graphic, "ACAD.lin")

                'Get Linetype
                tmpLType = getLinetypeDef(TrAct, tmpDoc.Database, My.Settings.OMVspec_HeatingLinetype_Graphic, OpenMode.ForRead)
            End If

            If tmpLType IsNot Nothing Then
                'Create LineInsert within command
                tmpDoc.Database.Clayer = HCLayerId
                ' The colour setting must fit in a Short ACI index; CShort throws otherwise, and
                ' the Catch reports it.
                tmpDoc.Database.Cecolor = Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByAci, CShort(My.Settings.OMVspec_HeatingColor))
                tmpDoc.Database.Celtype = tmpLType.ObjectId
                tmpDoc.Database.Celtscale = My.Settings.OMVspec_HeatingLinetypeScale_Graphic


                'Turn Ortho Off
                tmpDoc.Database.Orthomode = False

                ' Committed and disposed before PLINE is queued.
                TrAct.Commit()
                TrAct.Dispose()
                TrAct = Nothing

                'call Pline within command
                Call AcSendCommand("(command ""_PLINE"")" & vbCr)
            Else
                MessageAdd("Error loading Linetype '" & My.Settings.OMVspec_HeatingLinetype_Graphic & "', Function cancelled", "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaCommands.SymbolicaHeatingCircuit_DrawPLine")
            End If

        Catch ex As System.Exception
            MessageAdd("Unknown Error starting PLine-Draw, Function cancelled", "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaCommands.SymbolicaHeatingCircuit_DrawPLine")
        Finally
            If TrAct IsNot Nothing Then
                TrAct.Commit()
                TrAct.Dispose()
                TrAct = Nothing
            End If
            If tmpDocLock IsNot Nothing Then
                tmpDocLock.Dispose()
                tmpDocLock = Nothing
            End If
        End Try

    End Sub

#End Region

#Region "ELVONIA Publish PDF Attachment to mail"

    ''' <summary>
    ''' Writes the DSD file for all heating circuit layouts and, when that yields a path, sends
    ''' -PUBLISH for it. An empty path means an error was already logged and nothing is sent.
    ''' </summary>
    Public Shared Sub SymbolicaHeatingCircuit_PublishToPDF()
        Dim tmpConfigFileName As String = createPublishConfigFile(AcadDocument_Current)
        If tmpConfigFileName.Length > 0 Then
            Try
                ' FILEDIA 0 makes -PUBLISH read the DSD path from the command line. Afterwards
                ' FILEDIA gets its earlier value back. Backslashes are turned into
                ' slashes because a backslash is an escape character inside LISP strings.
                AcSendCommand("(progn (setvar ""FILEDIA"" 0)(command ""-PUBLISH"" """ & tmpConfigFileName.Replace("\", "/") & """)(setvar ""FILEDIA"" " & CStr(Bricscad.ApplicationServices.Application.GetSystemVariable("FILEDIA")) & "))" & vbCr)
            Catch ex As System.Exception
                MessageAdd("Error publishing PDF-File, Function cancelled", "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaCommands.createPublishConfigFile")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Builds SymbolicaPublish.DSD in the temp folder with a header, one sheet section per layout
    ''' whose name starts with the heating circuit prefix, and a target section naming the PDF. The
    ''' PDF name is the drawing path without .DWG, plus an underscore and the circuit part of each
    ''' such layout. For example, drawing ...\a.dwg with HCNR_1 and HCNR_2 gives ...\a_1_2.PDF.
    ''' Returns the DSD path only if the file exists after writing, otherwise "" with a message.
    ''' </summary>
    Private Shared Function createPublishConfigFile(ByRef AcadDoc As Bricscad.ApplicationServices.Document) As String
        Dim Res As String = ""

        Dim DirName As String = My.Computer.FileSystem.SpecialDirectories.Temp
        Dim FileName As String = My.Computer.FileSystem.CombinePath(DirName, "SymbolicaPublish.DSD")

        'Check if file exists
        If My.Computer.FileSystem.FileExists(FileName) Then
            ' An old DSD is deleted first. A failed delete is swallowed here and caught by the
            ' existence check that follows.
            Try
                My.Computer.FileSystem.DeleteFile(FileName)
            Catch ex As Exception
            End Try
        End If

        If My.Computer.FileSystem.FileExists(FileName) = True Then
            MessageAdd("Error deleting Temp-File (" & FileName & "), Function cancelled", "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaCommands.createPublishConfigFile")
        Else
            Try
                ' COM document, used to enumerate the layouts.
                Dim tmpDoc As BricscadApp.IAcadDocument = AcadVersionSpecific.getAcadDocCOM(AcadDoc, False)
                Dim SourceDwgFullFileName As String = AcadDoc.Database.Filename
                'Get Filename
                Dim SourceDwgFilenameWOPath As String = TORTERIO.TORTERIOTools.TORTERIOString.TORTERIO_StringPart(SourceDwgFullFileName, -1, "\")

                Dim DestPdfName As String = SourceDwgFullFileName
                ' Only a .DWG ending, in any case, is cut off; any other extension stays in the
                ' PDF name.
                If DestPdfName.ToUpper.EndsWith(".DWG") = True Then DestPdfName = Left(DestPdfName, DestPdfName.Length - 4)


                Dim filestr As String = createPublishConfigFile_Str1()

                'Add all necessary layouts to file
                For Each AcadLayout As BricscadDb.AcadLayout In tmpDoc.Layouts
                    ' Layouts are selected by the prefix followed by anything.
                    If AcadLayout.Name Like SymbolicaHeatingCircuit_LayoutNamePrefix & "*" Then
                        filestr = filestr & createPublishConfigFile_LayoutStr(SourceDwgFullFileName, AcadLayout.Name)
                        ' Replace removes every occurrence of the prefix in the layout name, not
                        ' only the leading one.
                        DestPdfName = DestPdfName & "_" & AcadLayout.Name.Replace(SymbolicaHeatingCircuit_LayoutNamePrefix, "")
                    End If
                Next

                'Add final path and create filestr
                DestPdfName = DestPdfName & ".PDF"
                filestr = filestr & createPublishConfigFile_Str2(SourceDwgFilenameWOPath, DestPdfName)

                'Save File
                My.Computer.FileSystem.WriteAllText(FileName, filestr, False)

                If My.Computer.FileSystem.FileExists(FileName) = True Then
                    Res = FileName
                Else
                    MessageAdd("Error writing Temp-File (" & FileName & "), Function cancelled", "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaCommands.createPublishConfigFile")
                End If

            Catch ex As System.Exception
                MessageAdd("Unknown Error writing Temp-File (" & FileName & "), Function cancelled", "TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaCommands.createPublishConfigFile", ex)
            End Try
        End If

        Return Res
    End Function

#Region "Internal functions"

    ''' <summary>
    ''' First DSD section: the version header, written as bracketed section names each followed by
    ''' key lines.
    ''' </summary>
    Private Shared Function createPublishConfigFile_Str1() As String
        Dim Res As String = "[DWF6Version]" & vbNewLine
        Res = Res & "Ver = 1" & vbNewLine

        Res = Res & "[DWF6MinorVersion]" & vbNewLine
        Res = Res & "MinorVer = 1" & vbNewLine
        Return Res
    End Function

    ''' <summary>
    ''' Sheet section for one layout of the drawing. The sheet name joins the file name and the
    ''' layout name, such as "a.dwg-HCNR_1". Setup is left empty.
    ''' </summary>
    Private Shared Function createPublishConfigFile_LayoutStr(ByVal DwgFullFileName As String, ByVal LayoutName As String) As String
        Dim DwgFileName As String = TORTERIO.TORTERIOTools.TORTERIOString.TORTERIO_StringPart(DwgFullFileName, -1, "\")
        Dim SheetName As String = DwgFileName & "-" & LayoutName
        Dim Res As String = "[DWF6Sheet:" & SheetName & "]" & vbNewLine
        Res = Res & "DWG=" & DwgFullFileName & vbNewLine
        Res = Res & "Layout = " & LayoutName & vbNewLine
        Res = Res & "Setup = " & vbNewLine
        Res = Res & "OriginalSheetPath=" & DwgFullFileName & vbNewLine
        Res = Res & "Has Plot Port=0" & vbNewLine
        Res = Res & "Has3DDWF = 0" & vbNewLine
        Return Res
    End Function

    ''' <summary>
    ''' Target section and fixed publishing options, appended after all sheet sections; only the DWF
    ''' and OUT keys take the given values.
    ''' </summary>
    Private Shared Function createPublishConfigFile_Str2(ByVal DestFilePath As String, ByVal DestFileName As String) As String
        Dim Res As String = "[Target]" & vbNewLine
        Res = Res & "Type = 6" & vbNewLine
        Res = Res & "DWF=" & DestFileName & vbNewLine
        Res = Res & "OUT=" & DestFilePath & vbNewLine
        Res = Res & "PWD=" & vbNewLine
        Res = Res & "[AutoCAD Block Data]" & vbNewLine
        Res = Res & "IncludeBlockInfo=0" & vbNewLine
        Res = Res & "BlockTmplFilePath = " & vbNewLine
        Res = Res & "[SheetSet Properties]" & vbNewLine
        Res = Res & "IsSheetSet=FALSE" & vbNewLine
        Res = Res & "IsHomogeneous=FALSE" & vbNewLine
        Res = Res & "SheetSet Name=" & vbNewLine
        Res = Res & "NoOfCopies=1" & vbNewLine
        Res = Res & "PlotStampOn=FALSE" & vbNewLine
        Res = Res & "ViewFile=FALSE" & vbNewLine
        Res = Res & "JobID=0" & vbNewLine
        Res = Res & "SelectionSetName=" & vbNewLine
        Res = Res & "AcadProfile=AN_DevNET" & vbNewLine
        Res = Res & "CategoryName=" & vbNewLine
        Res = Res & "LogFilePath=" & vbNewLine
        Res = Res & "IncludeLayer=TRUE" & vbNewLine
        Res = Res & "LineMerge=FALSE" & vbNewLine
        Res = Res & "CurrentPrecision=" & vbNewLine
        Res = Res & "PromptForDwfName=TRUE" & vbNewLine
        Res = Res & "PwdProtectPublishedDWF=FALSE" & vbNewLine
        Res = Res & "PromptForPwd=FALSE" & vbNewLine
        Res = Res & "RepublishingMarkups=FALSE" & vbNewLine
        Res = Res & "PublishSheetSetMetadata=FALSE" & vbNewLine
        Res = Res & "PublishSheetMetadata=FALSE" & vbNewLine
        Res = Res & "3DDWFOptions=0 1" & vbNewLine
        Return Res
    End Function

#End Region
#End Region

#End Region

#End Region

#Region "OMVspecific-Blocks"

    ''' <summary>
    ''' Command entry points reached by name through CallByName; each forwards to ELVONIAInternal.
    ''' </summary>
    Public Shared Sub AttributesSplitLayer()
        ELVONIAInternal.AttributesSplitLayer()
    End Sub

    Public Shared Sub AttSetWidth()
        ELVONIAInternal.AttSetWidth()
    End Sub

    Public Shared Sub AttAllMove()
        ELVONIAInternal.AttAllMove()
    End Sub

    Public Shared Sub AttAllRotate()
        ELVONIAInternal.AttAllRotate()
    End Sub

    Public Shared Sub Text2FirstAtt()
        ELVONIAInternal.Text2FirstAtt()
    End Sub

    Public Shared Sub delEmptyText()
        ELVONIAInternal.delEmptyText()
    End Sub

    Public Shared Sub AttAllMoveRotate_Reduktion()
        ELVONIAInternal.AttAllMoveRotate_Reduktion()
    End Sub

    Public Shared Sub Rotate90_BasePoint()
        ELVONIAInternal.Rotate90_BasePoint()
    End Sub

    Public Shared Sub Rotate90_GeomCenter()
        ELVONIAInternal.Rotate90_GeomCenter()
    End Sub

    Public Shared Sub LtgBlkSet()
        ELVONIAInternal.LtgBlkSet()
    End Sub

    Public Shared Sub LtgLayerSet()
        ELVONIAInternal.LtgLayerSet()
    End Sub

    Public Shared Sub NeighboursLayerSet()
        ELVONIAInternal.NeighboursLayerSet()
    End Sub

    Public Shared Sub LtgBlockSet2()
        ELVONIAInternal.LtgBlockSet2()
    End Sub

    Public Shared Sub ExtendLineToSymbol()
        ELVONIAInternal.ExtendLineToSymbol()
    End Sub

#End Region

#Region "pdsImport"

    ''' <summary>
    ''' Import options read by PDSImport. They are Friend so other code in the project can set them
    ''' before the call. PDSImport itself fills only the config and template paths, and
    ''' current-drawing-only mode is the default.
    ''' </summary>
    Friend Shared PDSImport_DirSource As String = ""
    Friend Shared PDSImport_DirDest As String = ""
    Friend Shared PDSImport_CurrentDwgOnly As Boolean = True
    Friend Shared PDSImport_Type As String = ""
    Friend Shared PDSImport_eraseDimension As Boolean = False
    Friend Shared PDSImport_DbConfigFile As String = ""
    Friend Shared PDSImport_DwgTemplateFile As String = ""

    ''' <summary>
    ''' Imports PDS drawings through PDSExchange.PDSImport.Import: either the current drawing or
    ''' every top-level .dwg in PDSImport_DirSource. It collects the names the import returns and
    ''' finally hands them to publishToPDF. Config, template and symbol paths come from settings,
    ''' with the apps path placeholder replaced and doubled backslashes collapsed. In folder mode a
    ''' failing file is reported and the rest continue. Events are off during the run, and new
    ''' messages are shown at the end.
    ''' </summary>
    Public Shared Sub PDSImport()
        Dim lastErr As Long = MessagesLastID()

        Dim lLoadModulEventsActive As Boolean = DocEvents.EventsActive
        DocEvents.EventsActive = False

        'Get Formvalues
        PDSImport_DbConfigFile = My.Settings.Symbolica_PdsImport_ConfigFile.Replace("<TORTERIOAcadAppsPath>", My.Settings.TORTERIOAcadAppsPath).Replace("\\", "\")
        ' For example, "<TORTERIOAcadAppsPath>\\cfg\\t.dwg" with apps path "D:\apps" becomes
        ' "D:\apps\cfg\t.dwg".
        PDSImport_DwgTemplateFile = My.Settings.Symbolica_PdsImport_Template.Replace("<TORTERIOAcadAppsPath>", My.Settings.TORTERIOAcadAppsPath).Replace("\\", "\")

        ' Set on the import class itself before any import call.
        TORTERIO.Symbolica.PDSExchange.PDSImport.SymbolDirectory = My.Settings.Symbolica_SymbolBaseDirectory.Replace("<TORTERIOAcadAppsPath>", My.Settings.TORTERIOAcadAppsPath).Replace("\\", "\")

        ' PDF names and layout names collected for publishToPDF, which uses the first layout name
        ' for every sheet.
        Dim CollectionOfPdfDwgs As New List(Of String)
        Dim CollectionOfPdfFormats As New List(Of String)

        ' An error on the way is reported and the event flag is still restored below.
        Try
            If PDSImport_CurrentDwgOnly Then
                'Import only current Dwg
                Dim LayoutName As String = ""
                Dim PdfName As String = PDSExchange.PDSImport.Import(PDSImport_DbConfigFile, PDSImport_DwgTemplateFile, AcadDocument_Current.Database, PDSImport_DirDest, PDSImport_Type, PDSImport_eraseDimension, LayoutName)
                ' Zooms the current document's view through its COM application after the import.
                Call AcadVersionSpecific.getAcadDocCOM(AcadDocument_Current, False).Application.ZoomExtents()
                ' In this mode the layout name is stored even when no PDF name came back, while
                ' folder mode stores both only together.
                CollectionOfPdfFormats.Add(LayoutName)
                If Not String.IsNullOrEmpty(PdfName) Then
                    CollectionOfPdfDwgs.Add(PdfName)
                End If
            Else
                'Import All Dwgs from Domain
                'Get All Dwgs from defined directory
                Try
                    ' Takes only files directly in PDSImport_DirSource; a missing folder throws
                    ' and is reported by the Catch around this block.
                    Dim pdsDwgList As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(PDSImport_DirSource, FileIO.SearchOption.SearchTopLevelOnly, New String() {"*.dwg"})
                    If pdsDwgList IsNot Nothing AndAlso pdsDwgList.Count > 0 Then
                        For Each pdsDwg As String In pdsDwgList


                            Dim tmpDwgDbRo As Database = Nothing
                            Try
                                ' Side database built without default objects and without a
                                ' document, so nothing appears in the editor.
                                tmpDwgDbRo = New Database(False, True)
                                ' Opened for reading while other processes may still read the
                                ' file.
                                tmpDwgDbRo.ReadDwgFile(pdsDwg, System.IO.FileShare.Read, True, "")
                                Dim LayoutName As String = ""
                                Dim PdfName As String = PDSExchange.PDSImport.Import(PDSImport_DbConfigFile, PDSImport_DwgTemplateFile, tmpDwgDbRo, PDSImport_DirDest, PDSImport_Type, PDSImport_eraseDimension, LayoutName)
                                If Not String.IsNullOrEmpty(PdfName) Then
                                    CollectionOfPdfDwgs.Add(PdfName)
                                    CollectionOfPdfFormats.Add(LayoutName)
                                End If
                            Catch ex As Exception
                                ' A failing file is logged, and the loop goes on with the next
                                ' one.
                                MessageAdd("Error opening '" & pdsDwg & "' for conversion", "TORTERIO.Symbolica.DocCommands.PDSImport")
                            Finally
                                'Release Database
                                If tmpDwgDbRo IsNot Nothing Then
                                    ' CloseInput(True) finishes reading the file into memory and
                                    ' releases it before Dispose.
                                    tmpDwgDbRo.CloseInput(True)
                                    tmpDwgDbRo.Dispose()
                                    tmpDwgDbRo = Nothing
                                End If
                            End Try


                        Next
                    Else
                        MessageAdd("No files found in '" & PDSImport_DirSource & "'", "TORTERIO.Symbolica.DocCommands.PDSImport")
                    End If
                Catch ex As Exception
                    MessageAdd("Error getting files for import", "TORTERIO.Symbolica.DocCommands.PDSImport", ex)
                End Try
            End If

            'If Export to PDF 
            Call publishToPDF(CollectionOfPdfDwgs, CollectionOfPdfFormats, PDSImport_DirDest)
        Catch ex As Exception
            MessageAdd("Error during PDS-Import, Function cancelled", "TORTERIO.Symbolica.DocCommands.PDSImport", ex)
        End Try

        'Command finished -set Focus and deactivate commandline
        Call AcSetFocus()
        Call AcSendCommandPrompt()

        ' Restored only after the publish step, so the flag also stays off during PDF creation.
        DocEvents.EventsActive = lLoadModulEventsActive

        ' Any new message, not only an error, opens the display.
        If lastErr < MessagesLastID() Then Call MessagesShow(lastErr)

    End Sub

    ''' <summary>
    ''' Publishes the given drawings' model spaces into one PDF through a DSD file and a -PUBLISH
    ''' run by COM RunCommand. The PDF is named after the first drawing, and any existing one is
    ''' deleted first. Every sheet uses the page setup named from FormatNames(0). BACKGROUNDPLOT and
    ''' FILEDIA are 0 during the run. An empty or Nothing list does nothing.
    ''' </summary>
    Private Shared Sub publishToPDF(ByVal ListOfDwgNames As List(Of String), ByVal FormatNames As List(Of String), ByVal DestFolder As String)
        If ListOfDwgNames IsNot Nothing AndAlso ListOfDwgNames.Count > 0 Then

            ' Named after the first drawing, with the last three characters replaced by "pdf". For
            ' example, "A12.dwg" in DestFolder gives DestFolder\A12.pdf.
            Dim DestFilename As String = My.Computer.FileSystem.CombinePath(DestFolder, ListOfDwgNames(0))
            DestFilename = Left(DestFilename, DestFilename.Length - 3) & "pdf"

            ' Used as the OUT folder in the target section.
            Dim DestFullPath As String = DestFolder

            'First delete existing file before copying new one
            If My.Computer.FileSystem.FileExists(DestFilename) Then My.Computer.FileSystem.DeleteFile(DestFilename)
            ' Checked again after the delete; if the file is still there, no DSD is written and a
            ' message is logged.
            If My.Computer.FileSystem.FileExists(DestFilename) = False Then
                'Create New PDF File
                Dim tmpDsdText As String = "[DWF6Version]" & vbCrLf

                tmpDsdText = tmpDsdText & "Ver=1" & vbCrLf
                tmpDsdText = tmpDsdText & "[DWF6MinorVersion]" & vbCrLf
                tmpDsdText = tmpDsdText & "MinorVer=1" & vbCrLf

                'Übergabe der Dateinamen für die PDF
                For Each strItem As String In ListOfDwgNames
                    ' The sheet name is the file name with extension plus "-Model", such as
                    ' "A12.dwg-Model".
                    Dim tmpFileName As String = My.Computer.FileSystem.GetFileInfo(strItem).Name & "-Model"

                    tmpDsdText = tmpDsdText & "[DWF6Sheet:" & tmpFileName & "]" & vbCrLf
                    tmpDsdText = tmpDsdText & "DWG=" & strItem & vbCrLf
                    tmpDsdText = tmpDsdText & "Layout=Model" & vbCrLf
                    Dim tmpSetupName As String = "Setup="
                    ' Every sheet takes FormatNames(0): "A3" is placed between the fixed prefix
                    ' and "_BC" to form the setup name.
                    tmpSetupName = tmpSetupName & "ELVONIA_Model_" & FormatNames(0) & "_BC"
                    ' The setup name and the page setup drawing are joined by "|". The drawing
                    ' sits in PlotPagesetup, one folder up from the application folder.
                    tmpSetupName = tmpSetupName & "|" & My.Computer.FileSystem.CombinePath(My.Application.Info.DirectoryPath, "..\PlotPagesetup\ELVONIA_PageSetup_01.dwg")
                    tmpDsdText = tmpDsdText & tmpSetupName & vbCrLf
                    tmpDsdText = tmpDsdText & "OriginalSheetPath=" & strItem & vbCrLf
                Next

                'Hier ist der Übergabeplfad an die PDF anzupassen
                tmpDsdText = tmpDsdText & "[Target]" & vbCrLf
                ' Type 6 with the DWF and OUT keys below names the single PDF target file and its
                ' folder.
                tmpDsdText = tmpDsdText & "Type=6" & vbCrLf
                tmpDsdText = tmpDsdText & "DWF=" & DestFilename & vbCrLf
                tmpDsdText = tmpDsdText & "OUT=" & DestFullPath & vbCrLf
                tmpDsdText = tmpDsdText & "LocationType=2" & vbCrLf
                tmpDsdText = tmpDsdText & "[SheetSet Properties]" & vbCrLf
                tmpDsdText = tmpDsdText & "NoOfCopies=1" & vbCrLf
                tmpDsdText = tmpDsdText & "PlotStampOn=FALSE" & vbCrLf
                tmpDsdText = tmpDsdText & "PromptForDwfName=FALSE" & vbCrLf
                tmpDsdText = tmpDsdText & "GenerateDwfName=TRUE" & vbCrLf
                tmpDsdText = tmpDsdText & "IncludeLayer=FALSE" & vbCrLf
                tmpDsdText = tmpDsdText & "[PdfOptions]" & vbCrLf
                tmpDsdText = tmpDsdText & "ConvertTextToGeometry=FALSE" & vbCrLf
                tmpDsdText = tmpDsdText & "LineMerge=FALSE" & vbCrLf
                tmpDsdText = tmpDsdText & "EmbedTtf=TRUE" & vbCrLf
                tmpDsdText = tmpDsdText & "ImageAntiAliasing=TRUE" & vbCrLf
                tmpDsdText = tmpDsdText & "JPEGImageCompression=TRUE" & vbCrLf
                tmpDsdText = tmpDsdText & "VectorResolution=2400" & vbCrLf
                tmpDsdText = tmpDsdText & "RasterResolution=300" & vbCrLf

                'Provide a temp filename to hold script file.
                Dim sTempFileName As String = My.Computer.FileSystem.CombinePath(My.Computer.FileSystem.SpecialDirectories.Temp, "PdfExport.DSD")
                ' Write script to a text file.
                My.Computer.FileSystem.WriteAllText(sTempFileName, tmpDsdText, False)

                ' BACKGROUNDPLOT and FILEDIA are stored, set to 0 for the publish run and restored
                ' after RunCommand, also when it throws.
                Dim iOldBackgroundPlot As Integer = CInt(Bricscad.ApplicationServices.Application.GetSystemVariable("BACKGROUNDPLOT").ToString())
                Dim iOldFileDia As Integer = CInt(Bricscad.ApplicationServices.Application.GetSystemVariable("FILEDIA").ToString())
                Bricscad.ApplicationServices.Application.SetSystemVariable("BACKGROUNDPLOT", 0)
                Bricscad.ApplicationServices.Application.SetSystemVariable("FILEDIA", 0)


                ' The command and the DSD path are each ended by CR LF, forming two command-line
                ' answers. Every backslash in this string becomes a slash before RunCommand, while
                ' the DSD contents keep theirs.
                Dim cmd As String = ""
                cmd = cmd & "_-PUBLISH" & vbCrLf
                cmd = cmd & sTempFileName & vbCrLf

                Try
                    TORTERIOAcConn.AcadAppCOM.RunCommand(cmd.Replace("\", "/"))
                Finally
                    Bricscad.ApplicationServices.Application.SetSystemVariable("BACKGROUNDPLOT", iOldBackgroundPlot)
                    Bricscad.ApplicationServices.Application.SetSystemVariable("FILEDIA", iOldFileDia)
                End Try

            Else
                MessageAdd2("Error overwriting PDF-File" & DestFilename)
            End If
        Else
            'None Dwg to publish
        End If
    End Sub

#End Region

End Class
