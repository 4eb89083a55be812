' Represents one drawing property defined by a small CSV file: the constructor reads the file and
' parses it either into a function name with parameters (text starting with '-') or into a
' selection list (text starting with '+'). The Prop* properties expose name, localized
' description, value and maximum length for the XML, with the name taken from the file name
' without ".csv". evalValue picks a branch by function name and fills the value from the current
' BricsCAD drawing: its file name, a title-block attribute, translated block and text data, or
' drawing limits. Manual and selection-list lines are skipped there and get their value through
' PropValue. Some branches write to the parent DwgProps (LastDwgExtents, LastCOOTextLayer), so
' later lines see what earlier ones stored.
Imports TORTERIO.TORTERIOTools
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Partial Public Class UC_SymbolicaELVONIAExport
    Inherits System.Windows.Forms.UserControl

    Partial Private Class CfgLine
        ''' <summary>
        ''' Full path as passed to the constructor; every file-name property is derived from it.
        ''' </summary>
        Private pCfgFullFileName As String = ""
        ''' <summary>
        ''' Whole text of the file; for '-' files getCfgVars cuts it down to the first line.
        ''' </summary>
        Private pCfgFileStr As String = ""

        ''' <summary>
        ''' Field 1 of a '-' line, compared case-insensitively by evalValue and PropDesc; empty when
        ''' the file starts with neither '-' nor '+', which evalValue reports as an unknown formula.
        ''' </summary>
        Private pCfgVar_FuncName As String = ""
        ''' <summary>
        ''' Trimmed fields from index 2 on; kept as an empty array with upper bound -1 when absent,
        ''' which every GetUpperBound check here relies on.
        ''' </summary>
        Private pCfgVar_FuncParams As String() = New String() {}
        ''' <summary>
        ''' One entry per non-blank line of a '+' file; a non-empty list makes ManualSet true.
        ''' </summary>
        Private pCfgVar_SelList As String() = New String() {}
        ''' <summary>
        ''' Current value, written by evalValue's branches or the PropValue setter; neither
        ''' resetCfgVars nor a failing evaluation clears it.
        ''' </summary>
        Private pCfgVar_ResultStr As String = ""

        ''' <summary>
        ''' Key "document name:ObjectId" of the last title block whose attributes were rewritten, so
        ''' that rewrite runs once per block and document for this instance.
        ''' </summary>
        Private pLastTitleBlock As String = ""

        ''' <summary>
        ''' Reads the file with the system's default ANSI code page and parses it at once; the path
        ''' must be stored before ReadAllText uses it, and a read error is not caught here, so it
        ''' leaves the constructor.
        ''' </summary>
        Friend Sub New(ByRef ParentDwgProps As DwgProps, ByVal CfgFullFileName As String)
            Me.pParentDwgProps = ParentDwgProps
            Me.pCfgFullFileName = CfgFullFileName
            Me.pCfgFileStr = My.Computer.FileSystem.ReadAllText(Me.pCfgFullFileName, System.Text.Encoding.Default)
            Me.getCfgVars()
        End Sub

#Region "Properties, Get"
        Friend ReadOnly Property CfgFullFileName As String
            Get
                Return Me.pCfgFullFileName
            End Get
        End Property

        Friend ReadOnly Property CfgFileName As String
            Get
                If Me.pCfgFullFileName IsNot Nothing AndAlso Me.pCfgFullFileName.Length > 0 Then
                    Dim LastSlash As Integer = Me.pCfgFullFileName.LastIndexOfAny("\/".ToCharArray)
                    If LastSlash >= 0 Then
                        ' Mid is 1-based, so LastSlash + 2 starts just after the separator: for
                        ' "C:\cfg\Scale.csv" LastSlash is 6 and Mid starts at character 8, giving
                        ' "Scale.csv".
                        Return Mid(Me.pCfgFullFileName, LastSlash + 2)
                    Else
                        ' A path without a slash or backslash yields "", which also empties PropName.
                        Return ""
                    End If
                Else
                    Return ""
                End If
            End Get
        End Property

        Friend ReadOnly Property CfgFileNameNoExt As String
            Get
                ' Only names longer than four characters ending in ".csv" in any case qualify:
                ' "Scale.CSV" gives "Scale", while "Scale.txt" or ".csv" give "", and PropName is
                ' then empty too.
                If Me.CfgFileName.Length > 4 AndAlso Me.CfgFileName.ToUpper.EndsWith(".CSV") Then
                    Return Strings.Left(Me.CfgFileName, Me.CfgFileName.Length - 4)
                Else
                    Return ""
                End If
            End Get
        End Property

        ''' <summary>
        ''' Name als Element im xml
        ''' </summary>
        Friend ReadOnly Property PropName As String
            Get
                Return Me.CfgFileNameNoExt
            End Get
        End Property

        ''' <summary>
        ''' Description als Element im xml
        ''' </summary>
        Friend ReadOnly Property PropDesc As String
            Get
                Dim Desc As String = ""
                ' Manual and selection-list lines always read as manual input, whatever function
                ' name the file holds.
                If Not Me.ManualSet Then
                    Select Case Me.pCfgVar_FuncName.ToUpper
                        Case "NoInput".ToUpper
                            Desc = "no input"
                        Case "GetDrawingFileNameShort".ToUpper
                            Desc = "DrawingFileName (automatic)"
                        Case "AttributeValue".ToUpper
                            Desc = "AttributeValue (automatic)"
                        Case "GetCOOBlockObjects".ToUpper
                            Desc = "COO-BlockObjectInfo (automatic)"
                        Case "GetLayoutExtents".ToUpper
                            Desc = "Show Drawing-Limits"
                        Case Else
                            Desc = "unknown"
                    End Select
                Else
                    Desc = "manual input"
                End If
                ' Every branch above sets a non-empty English key, which getResStr turns into the
                ' displayed text.
                If Desc.Length > 0 Then Desc = SymbolicaAcad.Symbolica_UiMain.getResStr(Desc)
                Return Desc
            End Get
        End Property

        ''' <summary>
        ''' Value als Element im xml
        ''' </summary>
        Friend Property PropValue As String
            Get
                Return Me.pCfgVar_ResultStr
            End Get
            Set(value As String)
                Me.pCfgVar_ResultStr = value
            End Set
        End Property

        ''' <summary>
        ''' MaxLen als Element im xml
        ''' </summary>
        Friend ReadOnly Property PropMaxLen As Integer
            Get
                ' Only ManualInput lines with at least one parameter give a length; Val reads the
                ' leading number, so "40" gives 40 and a non-numeric parameter gives 0. All other
                ' lines give -1.
                If Me.pCfgVar_FuncName.ToUpper = "ManualInput".ToUpper AndAlso Not pCfgVar_FuncParams.GetUpperBound(0) < 0 Then
                    Return CInt(Val(pCfgVar_FuncParams(0)))
                Else
                    Return -1
                End If
            End Get
        End Property

        Friend ReadOnly Property ManualSet As Boolean
            Get
                ' True for ManualInput, and for any '+' file, since only those fill the selection
                ' list.
                Return (Me.pCfgVar_FuncName.ToUpper = "MANUALINPUT") OrElse
                    Not Me.pCfgVar_SelList.GetUpperBound(0) < 0
            End Get
        End Property

        Friend ReadOnly Property SelList As String()
            Get
                ' Returns Nothing instead of an empty array, so callers can test the list with
                ' IsNot Nothing.
                If Me.pCfgVar_SelList IsNot Nothing AndAlso Not Me.pCfgVar_SelList.GetUpperBound(0) < 0 Then
                    Return Me.pCfgVar_SelList
                Else
                    Return Nothing
                End If
            End Get
        End Property
#End Region

#Region "Functions, Get"
        ''' <summary>
        ''' Returns True only when an automatic branch succeeds. Manual lines skip evaluation,
        ''' return False and keep their value; an unknown function name is reported and also returns
        ''' False. Exceptions from any branch are caught and reported with PropName. StartedManually
        ''' is only passed on to GetLayoutExtents.
        ''' </summary>
        Friend Function evalValue(ByVal StartedManually As Boolean) As Boolean
            Dim RetValue As Boolean = False
            Try
                If Not Me.ManualSet Then
                    Select Case Me.pCfgVar_FuncName.ToUpper
                        Case "NoInput".ToUpper
                            Me.pCfgVar_ResultStr = ""
                            RetValue = True
                        Case "GetDrawingFileNameShort".ToUpper
                            Dim acDoc As Document = TORTERIOAcadConn.TORTERIOAcConn.AcadDocument_Current
                            ' The short file name is the Name of the document's COM object.
                            Me.pCfgVar_ResultStr = CType(TORTERIOAcadConn.AcadVersionSpecific.getAcadDocCOM(acDoc, False), BricscadApp.IAcadDocument).Name
                            RetValue = True
                        Case "AttributeValue".ToUpper
                            RetValue = Me.evalValue_AttributeValue
                        Case "GetCOOBlockObjects".ToUpper
                            RetValue = Me.evalValue_GetC00BlockObjects
                        Case "GetLayoutExtents".ToUpper
                            RetValue = Me.evalValue_GetLayoutExtents(StartedManually)
                        Case Else
                            Call TORTERIOMessaging.MessageAdd(SymbolicaAcad.Symbolica_UiMain.getResStr("unknown EvalFormula") & " (" & Me.pCfgVar_FuncName & ")",
                                                         "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.CfgLine.evalValue",
                                                         Nothing, TORTERIOMessaging.MsgTypes.Undefined, False, Nothing)
                    End Select
                End If
            Catch ex As Exception
                Call TORTERIOMessaging.MessageAdd(SymbolicaAcad.Symbolica_UiMain.getResStr("DrawingProperty not available") & " (" & Me.PropName & ")",
                                             "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.CfgLine.evalValue",
                                             ex, TORTERIOMessaging.MsgTypes.Undefined, False, Nothing)
            End Try
            Return RetValue
        End Function


        ''' <summary>
        ''' Needs at least three parameters: 0 is "MODEL" to search model space (any other value
        ''' passes False), 1 the block names, 2 the attribute name; 4 and 5, when present, are
        ''' prefix and suffix. Exactly one matching block must be found.
        ''' </summary>
        Private Function evalValue_AttributeValue() As Boolean
            Dim RetValue As Boolean = False
            Dim acad As Document = Nothing
            Dim acTrans As Transaction = Nothing
            Try
                If Not Me.pCfgVar_FuncParams.GetUpperBound(0) < 2 Then
                    acad = TORTERIOAcadConn.TORTERIOAcConn.AcadDocument_Current
                    acTrans = acad.TransactionManager.StartTransaction()
                    If Not Me.pCfgVar_FuncParams(1).ToUpper.IndexOf("<TITLEBLOCK>") < 0 Then
                        ' The expansion is stored back into the array, upper-cased as a whole, so
                        ' later calls see the expanded names and skip this step.
                        Me.pCfgVar_FuncParams(1) = Me.pCfgVar_FuncParams(1).ToUpper.Replace("<TITLEBLOCK>", My.Settings.OMVspec_TitleBlockNames)
                    End If
                    Dim acEditor As Editor = acad.Editor
                    Dim selSet As SelectionSet = TORTERIOAcadConn.TORTERIOAcTools.getSelectionSet_ByBlockNames(acEditor, Me.pCfgVar_FuncParams(1), "*", (Me.pCfgVar_FuncParams(0).ToUpper = "MODEL"), False, "")
                    If selSet IsNot Nothing AndAlso selSet.GetObjectIds.Length = 1 Then
                        ' On the first visit to this block in this document, each attribute is
                        ' opened for write, its text cleared and set back to the old value, and
                        ' redrawn; an error on one attribute is swallowed so the loop goes on to
                        ' the rest.
                        If Me.pLastTitleBlock <> acad.Name & ":" & selSet.GetObjectIds(0).ToString Then
                            Dim OrgBlockRef As BlockReference = CType(TORTERIOAcadConn.TORTERIOAcTools.getObjectByObjectID(acTrans, selSet.GetObjectIds(0), OpenMode.ForRead), BlockReference)
                            For Each oID As ObjectId In OrgBlockRef.AttributeCollection
                                Try
                                    Dim AttObj As AttributeReference = CType(TORTERIOAcadConn.TORTERIOAcTools.getObjectByObjectID(acTrans, oID, OpenMode.ForWrite), AttributeReference)
                                    If AttObj IsNot Nothing Then
                                        Dim LastVal As String = AttObj.TextString
                                        AttObj.TextString = ""
                                        AttObj.TextString = LastVal
                                        AttObj.Draw()
                                    End If
                                Catch ex As Exception
                                    'irgendein Attribut schreibschützen bzw. im Block-Manager verstecken
                                End Try
                            Next
                            ' Set only after the loop, so an exception before this point repeats
                            ' the rewrite on the next call.
                            Me.pLastTitleBlock = acad.Name & ":" & selSet.GetObjectIds(0).ToString
                        End If
                        Dim Attr As AttributeReference = TORTERIOAcadConn.TORTERIOAcTools.BlockRefGetAttRef(acTrans, selSet.GetObjectIds(0), Me.pCfgVar_FuncParams(2), OpenMode.ForRead)
                        ' A missing attribute is still accepted when the document name contains
                        ' "ISO" in any case and the attribute asked for is exactly "M"; the value
                        ' then defaults to "1:1".
                        If Attr IsNot Nothing OrElse (acad.Name.ToUpper Like "*ISO*" AndAlso Me.pCfgVar_FuncParams(2) = "M") Then
                            If Attr IsNot Nothing Then
                                Me.pCfgVar_ResultStr = Attr.TextString.Trim
                            Else
                                Me.pCfgVar_ResultStr = "1:1"
                            End If
                            ' Example: prefix "M " and attribute text " 1:50 " give "M 1:50",
                            ' since the text is trimmed before the prefix is added.
                            If Not Me.pCfgVar_FuncParams.GetUpperBound(0) < 4 Then Me.pCfgVar_ResultStr = Me.pCfgVar_FuncParams(4) & Me.pCfgVar_ResultStr 'Prefix
                            If Not Me.pCfgVar_FuncParams.GetUpperBound(0) < 5 Then Me.pCfgVar_ResultStr = Me.pCfgVar_ResultStr & Me.pCfgVar_FuncParams(5) 'Suffix
                            RetValue = True
                        Else
                            Call TORTERIOMessaging.MessageAdd(SymbolicaAcad.Symbolica_UiMain.getResStr("unknown AttributeName in Cfg-File") & " (" & Me.pCfgVar_FuncParams(2) & ")",
                                                         "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.CfgLine.evalValue_AttributeValue",
                                                         Nothing, TORTERIOMessaging.MsgTypes.Undefined, False, Nothing)
                        End If
                    Else
                        Call TORTERIOMessaging.MessageAdd(SymbolicaAcad.Symbolica_UiMain.getResStr("incorrect count of titleblocks (none or more than one)"),
                                                     "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.CfgLine.evalValue_AttributeValue",
                                                     Nothing, TORTERIOMessaging.MsgTypes.Undefined, False, Nothing)
                    End If
                Else
                    Call TORTERIOMessaging.MessageAdd(SymbolicaAcad.Symbolica_UiMain.getResStr("Error in Cfg-File") & " (File: " & Me.PropName & ")",
                                                 "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.CfgLine.evalValue_AttributeValue",
                                                 Nothing, TORTERIOMessaging.MsgTypes.Undefined, False, Nothing)
                End If
                ' Commit runs on every path that ends without an exception, keeping the attribute
                ' rewrites; after an exception Finally only disposes the transaction, which rolls
                ' them back.
                If acTrans IsNot Nothing Then acTrans.Commit()
            Catch ex As Exception
                Call TORTERIOMessaging.MessageAdd(SymbolicaAcad.Symbolica_UiMain.getResStr("Error in Cfg-File") & " (File: " & Me.PropName & ")",
                                             "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.CfgLine.evalValue_AttributeValue",
                                             ex, TORTERIOMessaging.MsgTypes.Undefined, False, Nothing)
            Finally
                If acTrans IsNot Nothing Then
                    acTrans.Dispose()
                    acTrans = Nothing
                End If
            End Try
            Return RetValue
        End Function

        ''' <summary>
        ''' Sets the value to "x1!y1!x2!y2" and stores the same four numbers in the parent's
        ''' LastDwgExtents. With StartedManually the user picks two corners; otherwise getExtents of
        ''' the database supplies them. The main UI is disabled meanwhile, re-enabled in Finally,
        ''' and the command prompt is restored on every path.
        ''' </summary>
        Friend Function evalValue_GetLayoutExtents(ByVal StartedManually As Boolean) As Boolean
            Dim RetValue As Boolean = False
            Dim acad As Document = Nothing
            Dim acTrans As Transaction = Nothing

            Try
                SymbolicaAcad.Symbolica_UiMain.MainUI.Enabled = False
                ' Cleared first, so a cancelled pick or an error leaves no extents from an earlier
                ' run.
                Me.pParentDwgProps.LastDwgExtents = {}
                acad = TORTERIOAcadConn.TORTERIOAcConn.AcadDocument_Current
                Dim WinBoarderPoints As New Point3dCollection
                If StartedManually Then
                    TORTERIOAcadConn.TORTERIOAcConn.AcSetFocus()
                    'Fenster aufziehen lassen, markieren aber evtl ausserhalb eines Titelblocks.....
                    Dim acEditor As Editor = acad.Editor
                    ' Cancelling the pick returns False without a message.
                    If TORTERIOAcadConn.TORTERIOAcTools.getWindow(acEditor, SymbolicaAcad.Symbolica_UiMain.getResStr("Show lower-left point of drawing-limits:") & " ", SymbolicaAcad.Symbolica_UiMain.getResStr("Show upper-right point of drawing-limits:") & " ", WinBoarderPoints) Then
                        ' Corners closer than 0.1 drawing units apart are rejected.
                        If WinBoarderPoints(0).DistanceTo(WinBoarderPoints(1)) > 0.1 Then
                            ' Commas become dots so the text does not depend on the culture's
                            ' decimal separator: in a German culture the corners (10.5, 20) and
                            ' (420, 297) give "10.5!20!420!297".
                            Me.pCfgVar_ResultStr = WinBoarderPoints(0).X.ToString.Replace(",", ".") & "!" & WinBoarderPoints(0).Y.ToString.Replace(",", ".") & "!" & WinBoarderPoints(1).X.ToString.Replace(",", ".") & "!" & WinBoarderPoints(1).Y.ToString.Replace(",", ".")
                            Me.pParentDwgProps.LastDwgExtents = {WinBoarderPoints(0).X, WinBoarderPoints(0).Y, WinBoarderPoints(1).X, WinBoarderPoints(1).Y}
                            RetValue = True
                        Else
                            Call TORTERIOMessaging.MessageAdd(SymbolicaAcad.Symbolica_UiMain.getResStr("Distance between lower-left and upper-right points is to small"),
                                                         "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.CfgLine.evalValue_GetLayoutExtents",
                                                         Nothing, TORTERIOMessaging.MsgTypes.Undefined, False, Nothing)
                        End If
                    End If
                Else
                    Dim LayoutExtends As Double()
                    Dim acDb As Database = acad.Database
                    ' Only entries 0 to 3 of the returned array are used, in the same order as the
                    ' manual branch.
                    LayoutExtends = TORTERIOAcadConn.TORTERIOAcTools.getExtents(acDb, False)
                    Me.pParentDwgProps.LastDwgExtents = LayoutExtends
                    Me.pCfgVar_ResultStr = LayoutExtends(0).ToString.Replace(",", ".") & "!" & LayoutExtends(1).ToString.Replace(",", ".") & "!" & LayoutExtends(2).ToString.Replace(",", ".") & "!" & LayoutExtends(3).ToString.Replace(",", ".")
                    RetValue = True
                End If
            Catch ex As Exception
                Call TORTERIOMessaging.MessageAdd(SymbolicaAcad.Symbolica_UiMain.getResStr("Error getting drawing-limits"),
                                             "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.CfgLine.evalValue_GetLayoutExtents",
                                             ex, TORTERIOMessaging.MsgTypes.Undefined, False, Nothing)
            Finally
                SymbolicaAcad.Symbolica_UiMain.MainUI.Enabled = True
            End Try
            TORTERIOAcadConn.TORTERIOAcConn.AcSendCommandPrompt()
            Return RetValue
        End Function

        ''' <summary>
        ''' An optional first parameter sets the parent's LastCOOTextLayer, which later lines
        ''' without one keep using. The blocks and the text objects on that layer then go to
        ''' getTranslatedAttStrings. An empty result still returns True; only an exception gives
        ''' False.
        ''' </summary>
        Private Function evalValue_GetC00BlockObjects() As Boolean
            Dim RetValue As Boolean = True
            Try
                If Not Me.pCfgVar_FuncParams.GetUpperBound(0) < 0 Then Me.pParentDwgProps.LastCOOTextLayer = Me.pCfgVar_FuncParams(0).Trim
                Dim ColC00Blocks As ObjectIdCollection = ELVONIAAttributeTranslate.getC00Blocks()
                Dim ColC00Texts As ObjectIdCollection = ELVONIAAttributeTranslate.getC00TextObjs(Me.pParentDwgProps.LastCOOTextLayer, False)
                Dim TranlatedAttStrings As String = ELVONIAAttributeTranslate.getTranslatedAttStrings(ColC00Blocks, ColC00Texts)
                If TranlatedAttStrings.Length > 0 Then Me.pCfgVar_ResultStr = TranlatedAttStrings Else Me.pCfgVar_ResultStr = ""
            Catch ex As Exception
                Call TORTERIOMessaging.MessageAdd(SymbolicaAcad.Symbolica_UiMain.getResStr("DrawingProperty not available") & " (" & PropName & ")",
                                             "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.CfgLine.evalValue_GetC00BlockObjects",
                                             ex, TORTERIOMessaging.MsgTypes.Undefined, False, Nothing)
                RetValue = False
            End Try
            Return RetValue
        End Function
#End Region

#Region "Read from Cfg-File"
        ''' <summary>
        ''' A '-' file holds one line "-;Function;Param;...", whose field 0 is ignored:
        ''' "-;AttributeValue;PAPER;&lt;TITLEBLOCK&gt;;M" gives function "AttributeValue" and
        ''' parameters {"PAPER", "&lt;TITLEBLOCK&gt;", "M"}. A '+' file is a selection list; any
        ''' other text leaves all fields empty.
        ''' </summary>
        Private Sub getCfgVars()
            Call Me.resetCfgVars()
            If Me.pCfgFileStr.Length > 0 Then
                If Me.pCfgFileStr.StartsWith("-") Then
                    ' Only CR LF ends the first line; everything after it is dropped before
                    ' splitting.
                    If Not Me.pCfgFileStr.IndexOf(vbCrLf) < 0 Then Me.pCfgFileStr = Strings.Left(Me.pCfgFileStr, Me.pCfgFileStr.IndexOf(vbCrLf))
                    Dim CfgParam() As String = Me.pCfgFileStr.Split(";"c)
                    If Not CfgParam.GetUpperBound(0) < 1 Then Me.pCfgVar_FuncName = CfgParam(1).Trim
                    If CfgParam.GetUpperBound(0) > 1 Then
                        ' Upper bound minus 2 gives one slot for each field from index 2 on.
                        ReDim pCfgVar_FuncParams(CfgParam.GetUpperBound(0) - 2)
                        For i As Integer = 2 To CfgParam.GetUpperBound(0)
                            Me.pCfgVar_FuncParams(i - 2) = CfgParam(i).Trim
                        Next
                    End If
                ElseIf Me.pCfgFileStr.StartsWith("+") Then
                    Dim SelListLines() As String = Split(Me.pCfgFileStr, vbCrLf)
                    For Each SelListLine As String In SelListLines
                        If SelListLine.Trim.Length > 0 Then
                            ReDim Preserve Me.pCfgVar_SelList(Me.pCfgVar_SelList.GetUpperBound(0) + 1)
                            ' Each '+' in the field at index 0 becomes three spaces and the first
                            ' character is then dropped, so "++" turns into five spaces before the
                            ' field at index -1 is appended.
                            Dim valCellPreChar As String = Mid(TORTERIOString.TORTERIO_StringPart(SelListLine, 0, ";").Replace("+", "   "), 2) 'steht im CSV mit 2 Chars
                            Dim valCellPostChar As String = TORTERIOString.TORTERIO_StringPart(SelListLine, -1, ";")
                            Me.pCfgVar_SelList(Me.pCfgVar_SelList.GetUpperBound(0)) = valCellPreChar & valCellPostChar
                        End If
                    Next
                End If
            Else
                Call Me.resetCfgVars()
            End If
        End Sub

        ''' <summary>
        ''' Empty arrays instead of Nothing keep GetUpperBound(0) at -1 for every emptiness check;
        ''' the current value is left unchanged.
        ''' </summary>
        Private Sub resetCfgVars()
            Me.pCfgVar_FuncName = ""
            Me.pCfgVar_FuncParams = {}
            Me.pCfgVar_SelList = {}
        End Sub
#End Region
    End Class

End Class
