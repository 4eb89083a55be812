Imports TORTERIO.TORTERIOAcadConn.TORTERIOAcConn, TORTERIO.TORTERIOAcadConn.TORTERIOAcTools
Imports TORTERIO.TORTERIOTools.TORTERIOMessaging
Imports TORTERIO.TORTERIOTools.TORTERIOString
Imports TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Bricscad.EditorInput


Partial Public Class ELVONIAAttributeTranslate

    ' Filename for the translate-txt-file
    Private Const TransFileName As String = "translate_attributes.txt"
    Private Const TransCommentChar As String = "##"
    Private Const TransFieldSeparator As String = ";"
    Private Const TransAttNumberSeparator As String = "$$"
    Private Const ExportLayoutSeparator As String = "!"
    Private Const COOAttributeELVONIASubString As String = "ELVONIA" ' COO-Attributnamen ab 1
    Private Const COOFileFieldSeparator As String = ";"

    ' translate-List-object
    Private Shared pTransList As Collection


    ''' <summary>
    ''' gets the translate-lines from the special file
    ''' </summary>
    ''' <param name="DirName">directory where to look for the file</param>
    ''' <returns>false: any error; true: everything alright</returns>
    ''' <remarks></remarks>
    Friend Shared Function importTranslationFile(ByVal DirName As String) As Boolean
        Dim TransSuccess As Boolean = False ' Returnvalue

        ' The list is replaced on every call. A missing file leaves it empty, and a read error
        ' leaves it Nothing.
        pTransList = New Collection
        If My.Computer.FileSystem.FileExists(DirName & "\" & TransFileName) Then
            ' UTF-8-decoding of special German characters fails. System.Text.Encoding.UTF8 produces strange translate-effects
            Try
                ' Encoding.Default is the system ANSI code page.
                Dim TransTextString As String = My.Computer.FileSystem.ReadAllText(DirName & "\" & TransFileName, System.Text.Encoding.Default)
                If Not TransTextString Is Nothing AndAlso TransTextString.Length > 0 Then
                    ' Only CR LF ends a line, so a file with bare LF line ends is read as one
                    ' single line.
                    Dim TransTextLines() As String = Split(TransTextString, vbCrLf)
                    For Each DataLine As String In TransTextLines
                        ' Comment detection uses the trimmed line, so "##" may be indented. Lines
                        ' without ";" are ignored.
                        If DataLine.Trim.Length > 0 AndAlso Not DataLine.Trim.StartsWith(TransCommentChar) AndAlso Not DataLine.IndexOf(TransFieldSeparator) < 0 Then
                            ' DataLine is not empty, not a comment-line and contains at least 1 TransFieldSeparator
                            pTransList.Add(New TranslationListItem(DataLine))
                        End If
                    Next

                    ' True even if no line qualified. False for a missing or empty file or a read
                    ' error.
                    TransSuccess = True
                End If
            Catch ex As Exception
                MessageAdd(getResStr("Error reading translation-file") & " (" & DirName & "\" & TransFileName & ")", "TORTERIO.Symbolica.ELVONIAAttributeTranslate.importTranslationFile", Nothing, MsgTypes.Exception, False, Nothing)
                pTransList = Nothing
            End Try
        End If

        importTranslationFile = TransSuccess
    End Function

    ''' <summary>
    ''' gets all ELVONIA01-Blocks
    ''' </summary>
    ''' <returns>IDs of ELVONIA01-Blocks or nothing if no blocks are found</returns>
    ''' <remarks></remarks>
    Friend Shared Function getC00Blocks() As ObjectIdCollection
        getC00Blocks = New ObjectIdCollection()
        Dim CurrentDwg As Bricscad.ApplicationServices.Document = Nothing

        Try
            CurrentDwg = AcadDocument_Current
            ' getting the layer filter from the settings
            Dim LayerStr As String = My.Settings.Symbolica_ExportCOOLayer.Trim
            ' An empty layer setting means all layers.
            If LayerStr.Trim.Length = 0 Then LayerStr = "*" ' 2.3.0.0
            Dim ObjSelSet As SelectionSet = getSelectionSet_ByObjectType(CurrentDwg.Editor, "INSERT", LayerStr,
                                                                          True, False, "")
            If Not ObjSelSet Is Nothing AndAlso ObjSelSet.GetObjectIds().Length > 0 Then
                ' Checking the selection for valid blockrefs
                For Each SelObj As ObjectId In ObjSelSet.GetObjectIds
                    ' Invalid or erased IDs are left out. On error, the IDs gathered so far are
                    ' returned.
                    If SelObj.IsValid AndAlso Not SelObj.IsErased Then
                        getC00Blocks.Add(SelObj)
                    End If
                Next
            End If
        Catch ex As Exception
            MessageAdd(getResStr("Error getting C00-BlockRefs"), "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.getC00Blocks", ex, MsgTypes.Exception, False, Nothing)
        End Try

    End Function

    ''' <summary>
    ''' Gets all COO-text-objects (Texts with numeric text)
    ''' </summary>
    ''' <param name="LayerStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Function getC00TextObjs(ByVal LayerStr As String, ByVal KTP_PlanNummern As Boolean) As ObjectIdCollection
        getC00TextObjs = New ObjectIdCollection()
        Dim CurrentDwg As Bricscad.ApplicationServices.Document = Nothing
        Dim BlRefTrans As Transaction = Nothing
        Dim IsWithinExistingTransaction As Boolean = False
        Try
            CurrentDwg = AcadDocument_Current
            ' Reuses the caller's top transaction when one is active and disposes only one it
            ' started itself. Nothing is committed, since the texts are only read.
            If CurrentDwg.TransactionManager.NumberOfActiveTransactions > 0 Then
                BlRefTrans = CurrentDwg.TransactionManager.TopTransaction()
                IsWithinExistingTransaction = True
            Else
                BlRefTrans = CurrentDwg.TransactionManager.StartTransaction()
            End If

            ' Only TEXT entities are selected here, so MText is not collected.
            If LayerStr.Trim.Length = 0 Then LayerStr = "*" ' 2.3.0.0
            Dim SelSet As SelectionSet = getSelectionSet_ByObjectType(CurrentDwg.Editor, "TEXT", LayerStr,
                                                                          True, False, "")

            If Not SelSet Is Nothing AndAlso SelSet.GetObjectIds().Length > 0 Then
                Dim OKFlag As Boolean
                ' Checking the selection for valid texts
                For Each SelObj As ObjectId In SelSet.GetObjectIds
                    If SelObj.IsValid AndAlso Not SelObj.IsErased Then
                        ' With KTP_PlanNummern the text must have exactly this 15-character shape:
                        ' "59", four more digits, "_N", two digits, "-H", three digits. For
                        ' example, "591234_N12-H345".
                        If KTP_PlanNummern Then
                            Dim TextObj As DBText = getObjectByObjectID(BlRefTrans, SelObj, OpenMode.ForRead)
                            Dim TextStr As String = TextObj.TextString.Trim
                            OKFlag = True
                            ' The length check comes first so that each Mid below returns exactly
                            ' one character. An empty Mid result would pass the Contains test.
                            If OKFlag Then OKFlag = TextStr.Length = 15
                            If OKFlag Then OKFlag = TextStr.StartsWith("59")
                            If OKFlag Then OKFlag = "0123456789".Contains(Mid(TextStr, 1, 1))
                            If OKFlag Then OKFlag = "0123456789".Contains(Mid(TextStr, 2, 1))
                            If OKFlag Then OKFlag = "0123456789".Contains(Mid(TextStr, 3, 1))
                            If OKFlag Then OKFlag = "0123456789".Contains(Mid(TextStr, 4, 1))
                            If OKFlag Then OKFlag = "0123456789".Contains(Mid(TextStr, 5, 1))
                            If OKFlag Then OKFlag = "0123456789".Contains(Mid(TextStr, 6, 1))
                            If OKFlag Then OKFlag = Mid(TextStr, 7, 2) = "_N"
                            If OKFlag Then OKFlag = "0123456789".Contains(Mid(TextStr, 9, 1))
                            If OKFlag Then OKFlag = "0123456789".Contains(Mid(TextStr, 10, 1))
                            If OKFlag Then OKFlag = Mid(TextStr, 11, 2) = "-H"
                            If OKFlag Then OKFlag = "0123456789".Contains(Mid(TextStr, 13, 1))
                            If OKFlag Then OKFlag = "0123456789".Contains(Mid(TextStr, 14, 1))
                            If OKFlag Then OKFlag = "0123456789".Contains(Mid(TextStr, 15, 1))
                            If OKFlag Then getC00TextObjs.Add(SelObj)
                        Else
                            getC00TextObjs.Add(SelObj)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            MessageAdd(getResStr("Error getting C00-TextObjects"), "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.getC00TextObjs", ex, MsgTypes.Exception, False, Nothing)
        Finally
            If Not BlRefTrans Is Nothing AndAlso Not IsWithinExistingTransaction Then
                BlRefTrans.Dispose()
                BlRefTrans = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' gets all translated attribute-strings of the given ELVONIA01-Blocks (including "!" between the strings)
    ''' </summary>
    ''' <param name="BlRefIDs">ObjectIDs of ELVONIA01-Insert-objects</param>
    ''' <param name="TextIDs"></param>
    ''' <returns>string containing the Translated attributes or empty string if no attributes could be translated</returns>
    ''' <remarks></remarks>
    Friend Shared Function getTranslatedAttStrings(ByRef BlRefIDs As ObjectIdCollection, ByRef TextIDs As ObjectIdCollection) As String
        getTranslatedAttStrings = ExportLayoutSeparator
        Dim CurrentDwg As Bricscad.ApplicationServices.Document = Nothing
        Dim BlRefTrans As Transaction = Nothing

        Try
            CurrentDwg = AcadDocument_Current
            ' This read-only transaction is never committed; disposing it discards it.
            BlRefTrans = CurrentDwg.TransactionManager.StartTransaction()

            If Not BlRefIDs Is Nothing AndAlso BlRefIDs.Count > 0 Then
                For Each actBlRefID As ObjectId In BlRefIDs
                    Dim actBlRef As BlockReference = getObjectByObjectID(BlRefTrans, actBlRefID, OpenMode.ForRead)
                    If Not actBlRef.AttributeCollection Is Nothing AndAlso actBlRef.AttributeCollection.Count > 0 Then
                        Dim TransAttList() As String = TranslationAtt2Array(BlRefTrans, actBlRef.AttributeCollection)
                        If Not TransAttList Is Nothing AndAlso TransAttList.GetUpperBound(0) >= 0 Then
                            For Each actTransAtt As String In TransAttList
                                ' The result starts with "!", so the search for "!value!" also
                                ' finds the first entry. Duplicate block values are dropped; text
                                ' values below are added without this check.
                                If actTransAtt.Length > 0 AndAlso getTranslatedAttStrings.IndexOf(ExportLayoutSeparator & actTransAtt & ExportLayoutSeparator) < 0 Then
                                    getTranslatedAttStrings &= actTransAtt & ExportLayoutSeparator
                                End If
                            Next
                        End If
                    End If
                Next
            End If

            If Not TextIDs Is Nothing AndAlso TextIDs.Count > 0 Then
                For Each actTextID As ObjectId In TextIDs
                    If actTextID.IsValid AndAlso Not actTextID.IsErased Then
                        Dim CurrentText As DBObject = getObjectByObjectID(BlRefTrans, actTextID, OpenMode.ForRead)
                        ' Types are compared by exact name, so only plain DBText and MText objects
                        ' are taken.
                        Select Case CurrentText.GetType.ToString
                            Case GetType(DBText).ToString
                                Dim Att As String = DirectCast(CurrentText, DBText).TextString.Trim()
                                If Att.Length > 0 Then
                                    getTranslatedAttStrings &= Att & ExportLayoutSeparator
                                End If
                            Case GetType(MText).ToString
                                ' Contents is the raw MText string, including any formatting
                                ' codes.
                                Dim Att As String = DirectCast(CurrentText, MText).Contents.Trim()
                                If Att.Length > 0 Then
                                    getTranslatedAttStrings &= Att & ExportLayoutSeparator
                                End If
                        End Select
                    End If
                Next

            End If


            ' If nothing was added, the result is just "!" and becomes an empty string here.
            If getTranslatedAttStrings.StartsWith(ExportLayoutSeparator) Then
                getTranslatedAttStrings = Mid(getTranslatedAttStrings, 2)
            End If
            If getTranslatedAttStrings.EndsWith(ExportLayoutSeparator) Then
                getTranslatedAttStrings = Left(getTranslatedAttStrings, getTranslatedAttStrings.Length - 1)
            End If

        Catch ex As Exception
            MessageAdd(getResStr("Error getting ELVONIA01-Attributes"), "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.getC00Blocks", ex, MsgTypes.Exception, False, Nothing)
        Finally
            If Not BlRefTrans Is Nothing Then
                BlRefTrans.Dispose()
                BlRefTrans = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' gets all translated attribute-strings + coords of the given ELVONIA01-Blocks (including semicolon-separated strings)
    ''' </summary>
    ''' <param name="BlRefIDs">ObjectIDs of ELVONIA01-Insert-objects</param>
    ''' <param name="TextIDs"></param>
    ''' <returns>string containing the Translated attributes or empty string if no attributes could be translated</returns>
    ''' <remarks></remarks>
    Friend Shared Function getTranslatedAttStringsCOO(ByRef BlRefIDs As ObjectIdCollection, ByRef TextIDs As ObjectIdCollection,
                                                       ByVal PlotOrigin As Point3d, ByVal PlotSizePixel() As Double, ByVal ScaleToPixel As Double) As String
        getTranslatedAttStringsCOO = ExportLayoutSeparator
        Dim CurrentDwg As Bricscad.ApplicationServices.Document = Nothing
        Dim BlRefTrans As Transaction = Nothing

        Try
            CurrentDwg = AcadDocument_Current
            BlRefTrans = CurrentDwg.TransactionManager.StartTransaction()

            If Not BlRefIDs Is Nothing AndAlso BlRefIDs.Count > 0 Then
                For Each actBlRefID As ObjectId In BlRefIDs
                    Dim actBlRef As BlockReference = getObjectByObjectID(BlRefTrans, actBlRefID, OpenMode.ForRead)
                    If Not actBlRef.AttributeCollection Is Nothing AndAlso actBlRef.AttributeCollection.Count > 0 Then
                        Dim TransAttList() As String = TranslationAtt2Array(BlRefTrans, actBlRef.AttributeCollection)
                        If Not TransAttList Is Nothing AndAlso TransAttList.GetUpperBound(0) >= 0 Then
                            For Each actTransAtt As String In TransAttList
                                If actTransAtt.Length > 0 AndAlso getTranslatedAttStringsCOO.Replace(vbCrLf, ExportLayoutSeparator).IndexOf(ExportLayoutSeparator & actTransAtt & COOFileFieldSeparator) < 0 Then
                                    ' Each block record is "value;;X;Y" followed by CR LF: the
                                    ' value, an empty field, then the rounded pixel coordinates.
                                    getTranslatedAttStringsCOO &= actTransAtt & COOFileFieldSeparator
                                    ' add block-coords
                                    Dim TiffCoords As Point3d = getTiffCoords(actBlRef, PlotOrigin, PlotSizePixel, ScaleToPixel)

                                    ' CInt rounds to the nearest integer, with halves going to
                                    ' even: 2.5 gives 2 and 3.5 gives 4. A value outside the Int32
                                    ' range throws, and the Catch then leaves the records built so
                                    ' far as the result.
                                    getTranslatedAttStringsCOO &= COOFileFieldSeparator & CInt(TiffCoords.X).ToString()
                                    getTranslatedAttStringsCOO &= COOFileFieldSeparator & CInt(TiffCoords.Y).ToString()

                                    getTranslatedAttStringsCOO &= vbCrLf
                                End If
                            Next
                        End If
                    End If
                Next
            End If

            If Not TextIDs Is Nothing AndAlso TextIDs.Count > 0 Then
                For Each actTextID As ObjectId In TextIDs
                    If actTextID.IsValid AndAlso Not actTextID.IsErased Then
                        Dim CurrentText As DBObject = getObjectByObjectID(BlRefTrans, actTextID, OpenMode.ForRead)
                        Dim Att As String = ""
                        Select Case CurrentText.GetType.ToString
                            Case GetType(DBText).ToString
                                Att = DirectCast(CurrentText, DBText).TextString.Trim()
                            Case GetType(MText).ToString
                                Att = DirectCast(CurrentText, MText).Contents.Trim()
                        End Select
                        If Att.Length > 0 Then
                            getTranslatedAttStringsCOO &= Att & COOFileFieldSeparator
                            ' add text-coords
                            Dim TiffCoords As Point3d = getTiffCoords(CurrentText, PlotOrigin, PlotSizePixel, ScaleToPixel)

                            ' Text coordinates keep their decimals. ToString follows the current
                            ' culture, so a comma decimal separator is turned into a dot: "12,5"
                            ' becomes "12.5".
                            getTranslatedAttStringsCOO &= COOFileFieldSeparator & TiffCoords.X.ToString.Replace(",", ".")
                            getTranslatedAttStringsCOO &= COOFileFieldSeparator & TiffCoords.Y.ToString.Replace(",", ".")

                            getTranslatedAttStringsCOO &= vbCrLf
                        End If
                    End If
                Next

            End If


            ' This removes the "!" from the start value, so with no records the result becomes
            ' empty.
            If getTranslatedAttStringsCOO.StartsWith(ExportLayoutSeparator) Then
                getTranslatedAttStringsCOO = Mid(getTranslatedAttStringsCOO, 2)
            End If
            If getTranslatedAttStringsCOO.EndsWith(ExportLayoutSeparator) Then
                getTranslatedAttStringsCOO = Left(getTranslatedAttStringsCOO, getTranslatedAttStringsCOO.Length - 1)
            End If

        Catch ex As Exception
            MessageAdd(getResStr("Error getting ELVONIA01-Attributes"), "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.getC00Blocks", ex, MsgTypes.Exception, False, Nothing)
        Finally
            If Not BlRefTrans Is Nothing Then
                BlRefTrans.Dispose()
                BlRefTrans = Nothing
            End If
        End Try

    End Function


    ''' <summary>
    ''' translates the Attributes to the Database-Attributes and gets the attribute-string from the translate-object
    ''' The attribute-objectnames="ELVONIA" + Number of attribute - 01 to max. 03Numbers (COO-compatible)
    ''' </summary>
    ''' <param name="TrAct">opened transaction (must be commited by calling function</param>
    ''' <param name="Attributes">Attributescollection of the Blockrefererence (will be translated to BaseDB-Attributes</param>
    ''' <returns>string() of the translated attributes (string() from 1 to 99)
    ''' or empty array if no translate-object is found</returns>
    ''' <remarks></remarks>
    Private Shared Function TranslationAtt2Array(ByRef TrAct As Transaction, ByRef Attributes As AttributeCollection) As String()
        Dim LResult() As String = {}
        Dim ELVONIA01Att As AttributeReference = GetELVONIAAttRef(TrAct, Attributes, "ELVONIA01")
        Dim ELVONIA02Att As AttributeReference = GetELVONIAAttRef(TrAct, Attributes, "ELVONIA02")
        Dim SearchAtt As String = ""
        Dim ELVONIAStartNumber As Integer = -1

        If Not ELVONIA01Att Is Nothing Then
            SearchAtt = ELVONIA01Att.TextString.Trim
            ELVONIAStartNumber = 0
        ElseIf Not ELVONIA02Att Is Nothing Then
            ' The start number is 0 when ELVONIA01 exists and 1 when only ELVONIA02 exists. If neither
            ' exists it stays -1 and the empty array is returned.
            ELVONIAStartNumber = 1
            SearchAtt = ELVONIA02Att.TextString.Trim
        End If

        ' cleaning up the SearchString
        SearchAtt = SearchAtt.Replace("-", "/") ' Transforms something like TO02-Q-23-Q-ABC-ABC to TO02/Q/23/Q/ABC/ABC

        If ELVONIAStartNumber >= 0 Then
            Dim FoundTransEntry As TranslationListItem = Nothing
            ' importTranslationFile must have run first. After a read error pTransList is Nothing.
            For Each TransItem As TranslationListItem In pTransList
                ' The first entry that matches wins. Entries are tried in file order, so a
                ' wildcard line placed early hides later, more specific ones. Attribute1 is a Like
                ' pattern, so *, ?, # and [ ] in the first field act as wildcards.
                If SearchAtt = TransItem.Attribute1 OrElse SearchAtt Like TransItem.Attribute1 Then
                    FoundTransEntry = TransItem
                    Exit For
                End If
            Next
            ' An entry whose conversion part is empty counts as no match.
            If Not FoundTransEntry Is Nothing AndAlso FoundTransEntry.AttributeConversion.Length > 0 Then
                ' found a valid translation-item
                ' Now reading attribute-strings depending of the occurrences of the attribute-number-marks
                Dim OkFlag As Boolean = True
                If Not ELVONIA01Att Is Nothing AndAlso Not ELVONIA02Att Is Nothing Then
                    ' If both attributes are present with these exact tags and ELVONIA02 is empty, the
                    ' block yields an empty array.
                    If ELVONIA01Att.Tag.ToUpper = "MESSGROESSE_ELVONIA01" AndAlso ELVONIA02Att.Tag.ToUpper = "GERAETETYP_ELVONIA02" AndAlso ELVONIA02Att.TextString.Trim.Length = 0 Then
                        ' Hardcode-Exception for old-Heizkreis-Problem. Was corrected in part_export.xml for newer drawings
                        OkFlag = False
                    End If
                End If

                If OkFlag Then
                    ' Each ";"-separated part of the conversion becomes one result element, so one
                    ' block can yield several export strings.
                    Dim AttStrings() As String = Split(FoundTransEntry.AttributeConversion, TransFieldSeparator)

                    For FieldIdx As Integer = 0 To AttStrings.GetUpperBound(0)
                        If AttStrings(FieldIdx).Trim.Length > 0 Then
                            For AttIdx As Integer = 0 To 98
                                ' A mark is "$$", a two-digit number, then "$$". With
                                ' ELVONIAStartNumber 0 the loop covers $$00$$ to $$98$$; with 1 it
                                ' covers $$01$$ to $$99$$. For example, $$03$$ is replaced by the
                                ' value of the attribute whose tag ends in "ELVONIA03".
                                Dim NumberMark As String = TransAttNumberSeparator & Format(AttIdx + ELVONIAStartNumber, "00") & TransAttNumberSeparator
                                If AttStrings(FieldIdx).IndexOf(NumberMark) >= 0 Then
                                    ' Fieldcontains an AttNumber to be replaced
                                    Dim ReplaceAtt As AttributeReference = GetELVONIAAttRef(TrAct, Attributes, COOAttributeELVONIASubString & Format(AttIdx + ELVONIAStartNumber, "00") _
                                                                                         )
                                    If Not ReplaceAtt Is Nothing Then
                                        ' Replace swaps every occurrence of the mark in the field,
                                        ' not just the first.
                                        AttStrings(FieldIdx) = Replace(AttStrings(FieldIdx), TransAttNumberSeparator & Format(AttIdx + ELVONIAStartNumber, "00") & TransAttNumberSeparator, ReplaceAtt.TextString.Trim)
                                    Else
                                        ' A mark with no matching attribute is removed, and the
                                        ' rest of the field is kept.
                                        AttStrings(FieldIdx) = Replace(AttStrings(FieldIdx), TransAttNumberSeparator & Format(AttIdx + ELVONIAStartNumber, "00") & TransAttNumberSeparator, "")
                                    End If
                                End If
                            Next
                        End If
                        ' Spaces are removed from the whole field, including inside substituted
                        ' attribute values. Empty fields stay in the array as empty strings.
                        AttStrings(FieldIdx) = AttStrings(FieldIdx).Replace(" ", "").Trim() ' removing any white-space
                    Next

                    LResult = AttStrings
                End If
            End If
        End If

        TranslationAtt2Array = LResult
    End Function

    ''' <summary>
    ''' gets all translated attribute-strings of the given ELVONIA01-Blocks (including ";" between the strings)
    ''' </summary>
    ''' <param name="BlRefIDs">ObjectIDs of ELVONIA01-Insert-objects</param>
    ''' <param name="TextIDs"></param>
    ''' <returns>string containing the Translated attributes or empty string if no attributes could be translated</returns>
    ''' <remarks></remarks>
    Friend Shared Function getTranslatedAttStringsCOO_V01(ByRef BlRefIDs As ObjectIdCollection, ByRef TextIDs As ObjectIdCollection) As String
        getTranslatedAttStringsCOO_V01 = ExportLayoutSeparator
        Dim CurrentDwg As Bricscad.ApplicationServices.Document = Nothing
        Dim BlRefTrans As Transaction = Nothing

        Try
            CurrentDwg = AcadDocument_Current
            BlRefTrans = CurrentDwg.TransactionManager.StartTransaction()

            If Not BlRefIDs Is Nothing AndAlso BlRefIDs.Count > 0 Then
                For Each actBlRefID As ObjectId In BlRefIDs
                    Dim actBlRef As BlockReference = getObjectByObjectID(BlRefTrans, actBlRefID, OpenMode.ForRead)
                    If Not actBlRef.AttributeCollection Is Nothing AndAlso actBlRef.AttributeCollection.Count > 0 Then
                        Dim TransAttList() As String = TranslationAtt2Array_V01(BlRefTrans, actBlRef.AttributeCollection)
                        Dim AddString As String = ""
                        Dim OKFlag As Boolean = True

                        ' Only a translation with exactly one element is accepted. An empty array,
                        ' or one with several elements, drops the whole block.
                        If Not TransAttList Is Nothing AndAlso TransAttList.GetUpperBound(0) = 0 Then
                            For Each actTransAtt As String In TransAttList
                                ' An empty translated value, or one already in the result, also
                                ' drops the block.
                                If actTransAtt.Length > 0 AndAlso getTranslatedAttStringsCOO_V01.IndexOf("RUFNAME:" & actTransAtt & COOFileFieldSeparator) < 0 Then
                                    ' Each record is a series of "NAME:value;" pairs for RUFNAME,
                                    ' PROZESSGROESSENNUMMER, LEITUNGSNUMMER, TAG_NUMMER,
                                    ' TAG_NUMMER_NORM and SAPGUID_ELVONIA, ending with CR LF.
                                    AddString &= "RUFNAME:" & actTransAtt & COOFileFieldSeparator
                                Else
                                    Debug.Print("da ist ein problem, das sollte eigentlich nicht vorkommen (2)")
                                    OKFlag = False
                                End If

                            Next
                        ElseIf Not TransAttList Is Nothing AndAlso (TransAttList.GetUpperBound(0) > 0 OrElse TransAttList.GetUpperBound(0) < 0) Then
                            Debug.Print("da ist ein problem, das sollte nicht vorkommen")
                            OKFlag = False
                        End If

                        If OKFlag Then
                            AddString &= "PROZESSGROESSENNUMMER:" & BlockRefGetAttValueLike(BlRefTrans, actBlRef.AttributeCollection, "PROZESSGROESSENNUMMER*") & COOFileFieldSeparator
                            AddString &= "LEITUNGSNUMMER:" & BlockRefGetAttValueLike(BlRefTrans, actBlRef.AttributeCollection, "LEITUNGSNUMMER*") & COOFileFieldSeparator
                            AddString &= "TAG_NUMMER:" & BlockRefGetAttValueLike(BlRefTrans, actBlRef.AttributeCollection, "TAG_NUMMER_ELVONIA*") & COOFileFieldSeparator
                            AddString &= "TAG_NUMMER_NORM:" & BlockRefGetAttValueLike(BlRefTrans, actBlRef.AttributeCollection, "TAG_NUMMER_NORM") & COOFileFieldSeparator
                            AddString &= "SAPGUID_ELVONIA:" & BlockRefGetAttValueLike(BlRefTrans, actBlRef.AttributeCollection, "SAPGUID_ELVONIA") & COOFileFieldSeparator

                            getTranslatedAttStringsCOO_V01 &= AddString & vbCrLf
                        End If
                    End If
                Next
            End If

            If Not TextIDs Is Nothing AndAlso TextIDs.Count > 0 Then
                For Each actTextID As ObjectId In TextIDs
                    If actTextID.IsValid AndAlso Not actTextID.IsErased Then
                        Dim CurrentText As DBObject = getObjectByObjectID(BlRefTrans, actTextID, OpenMode.ForRead)
                        Dim Att As String = ""
                        Select Case CurrentText.GetType.ToString
                            Case GetType(DBText).ToString
                                Att = DirectCast(CurrentText, DBText).TextString.Trim()
                            Case GetType(MText).ToString
                                Att = DirectCast(CurrentText, MText).Contents.Trim()
                        End Select
                        If Att.Length > 0 Then
                            ' Text records carry only the RUFNAME pair.
                            getTranslatedAttStringsCOO_V01 &= "RUFNAME:" & Att & COOFileFieldSeparator
                            getTranslatedAttStringsCOO_V01 &= vbCrLf
                        End If
                    End If
                Next

            End If


            If getTranslatedAttStringsCOO_V01.StartsWith(ExportLayoutSeparator) Then
                getTranslatedAttStringsCOO_V01 = Mid(getTranslatedAttStringsCOO_V01, 2)
            End If
            If getTranslatedAttStringsCOO_V01.EndsWith(ExportLayoutSeparator) Then
                getTranslatedAttStringsCOO_V01 = Left(getTranslatedAttStringsCOO_V01, getTranslatedAttStringsCOO_V01.Length - 1)
            End If

        Catch ex As Exception
            MessageAdd(getResStr("Error getting ELVONIA01-Attributes"), "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.getC00Blocks", ex, MsgTypes.Exception, False, Nothing)
        Finally
            If Not BlRefTrans Is Nothing Then
                BlRefTrans.Dispose()
                BlRefTrans = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' gets all translated coo-Objects of the given ELVONIA01-Blocks and Heizkreistext-Bezeichnungen
    ''' </summary>
    ''' <param name="BlRefIDs">ObjectIDs of ELVONIA01-Insert-objects</param>
    ''' <param name="TextIDs">ObjectIDs of text-objects</param>
    ''' <returns>Itemlist of translations or empty collection if none</returns>
    ''' <remarks></remarks>
    Friend Shared Function getTranslatedObjectsCOO_V02(ByRef BlRefIDs As ObjectIdCollection, ByRef TextIDs As ObjectIdCollection) As Collection
        getTranslatedObjectsCOO_V02 = New Collection
        Dim CurrentDwg As Bricscad.ApplicationServices.Document = Nothing
        Dim BlRefTrans As Transaction = Nothing

        Try
            CurrentDwg = AcadDocument_Current
            BlRefTrans = CurrentDwg.TransactionManager.StartTransaction()

            If Not BlRefIDs Is Nothing AndAlso BlRefIDs.Count > 0 Then
                For Each actBlRefID As ObjectId In BlRefIDs
                    Dim actBlRef As BlockReference = getObjectByObjectID(BlRefTrans, actBlRefID, OpenMode.ForRead)
                    ' Blocks without attributes are skipped before a TranslationItem is built.
                    If Not actBlRef.AttributeCollection Is Nothing AndAlso actBlRef.AttributeCollection.Count > 0 Then
                        Dim translItem As New TranslationItem(BlRefTrans, actBlRef)
                        ' Keys are the upper-cased RUFNAME. The first item with a given key is
                        ' kept and later ones are skipped, since adding an existing key to a
                        ' Collection throws.
                        If translItem.isValid AndAlso Not getTranslatedObjectsCOO_V02.Contains(translItem.Key) Then
                            getTranslatedObjectsCOO_V02.Add(translItem, translItem.Key)
                        End If
                    End If
                Next
            End If

            If Not TextIDs Is Nothing AndAlso TextIDs.Count > 0 Then
                For Each actTextID As ObjectId In TextIDs
                    If actTextID.IsValid AndAlso Not actTextID.IsErased Then
                        Dim CurrentText As DBObject = getObjectByObjectID(BlRefTrans, actTextID, OpenMode.ForRead)
                        Dim translItem As TranslationItem = Nothing
                        Select Case CurrentText.GetType.ToString
                            Case GetType(DBText).ToString
                                translItem = New TranslationItem(BlRefTrans, DirectCast(CurrentText, DBText))
                            Case GetType(MText).ToString
                                translItem = New TranslationItem(BlRefTrans, DirectCast(CurrentText, MText))
                        End Select
                        If Not translItem Is Nothing AndAlso translItem.isValid AndAlso Not getTranslatedObjectsCOO_V02.Contains(translItem.Key) Then
                            getTranslatedObjectsCOO_V02.Add(translItem, translItem.Key)
                        End If
                    End If
                Next

            End If


        Catch ex As Exception
            MessageAdd(getResStr("Error getting ELVONIA-Attributes"), "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.getTranslatedObjectsCOO_V02", ex, MsgTypes.Exception, False, Nothing)
        Finally
            If Not BlRefTrans Is Nothing Then
                BlRefTrans.Dispose()
                BlRefTrans = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' translates the Attributes to the Database-Attributes and gets the attribute-string from the translate-object
    ''' The attribute-objectnames="ELVONIA" + Number of attribute - 01 to max. 03Numbers (COO-compatible)
    ''' </summary>
    ''' <param name="TrAct">opened transaction (must be commited by calling function</param>
    ''' <param name="Attributes">Attributescollection of the Blockrefererence (will be translated to BaseDB-Attributes</param>
    ''' <returns>string() of the translated attributes (string() from 1 to 99)
    ''' or empty array if no translate-object is found</returns>
    ''' <remarks></remarks>
    Private Shared Function TranslationAtt2Array_V01(ByRef TrAct As Transaction, ByRef Attributes As AttributeCollection) As String()
        ' Same lookup and substitution rules as TranslationAtt2Array. Its callers accept the
        ' result only when it has exactly one element.
        Dim LResult() As String = {}
        Dim ELVONIA01Att As AttributeReference = GetELVONIAAttRef(TrAct, Attributes, "ELVONIA01")
        Dim ELVONIA02Att As AttributeReference = GetELVONIAAttRef(TrAct, Attributes, "ELVONIA02")
        Dim SearchAtt As String = ""
        Dim ELVONIAStartNumber As Integer = -1

        If Not ELVONIA01Att Is Nothing Then
            SearchAtt = ELVONIA01Att.TextString.Trim
            ELVONIAStartNumber = 0
        ElseIf Not ELVONIA02Att Is Nothing Then
            ELVONIAStartNumber = 1
            SearchAtt = ELVONIA02Att.TextString.Trim
        End If

        ' cleaning up the SearchString
        SearchAtt = SearchAtt.Replace("-", "/") ' Transforms something like TO02-Q-23-Q-ABC-ABC to TO02/Q/23/Q/ABC/ABC

        If ELVONIAStartNumber >= 0 Then
            Dim FoundTransEntry As TranslationListItem = Nothing
            For Each TransItem As TranslationListItem In pTransList
                If SearchAtt = TransItem.Attribute1 OrElse SearchAtt Like TransItem.Attribute1 Then
                    FoundTransEntry = TransItem
                    Exit For
                End If
            Next
            If Not FoundTransEntry Is Nothing AndAlso FoundTransEntry.AttributeConversion.Length > 0 Then
                ' found a valid translation-item
                ' Now reading attribute-strings depending of the occurrences of the attribute-number-marks
                Dim OkFlag As Boolean = True
                If Not ELVONIA01Att Is Nothing AndAlso Not ELVONIA02Att Is Nothing Then
                    If ELVONIA01Att.Tag.ToUpper = "MESSGROESSE_ELVONIA01" AndAlso ELVONIA02Att.Tag.ToUpper = "GERAETETYP_ELVONIA02" AndAlso ELVONIA02Att.TextString.Trim.Length = 0 Then
                        ' Hardcode-Exception for old-Heizkreis-Problem. Was corrected in part_export.xml for newer drawings
                        OkFlag = False
                    End If
                End If

                If OkFlag Then
                    Dim AttStrings() As String = Split(FoundTransEntry.AttributeConversion, TransFieldSeparator)

                    For FieldIdx As Integer = 0 To AttStrings.GetUpperBound(0)
                        If AttStrings(FieldIdx).Trim.Length > 0 Then
                            For AttIdx As Integer = 0 To 98
                                Dim NumberMark As String = TransAttNumberSeparator & Format(AttIdx + ELVONIAStartNumber, "00") & TransAttNumberSeparator
                                If AttStrings(FieldIdx).IndexOf(NumberMark) >= 0 Then
                                    ' Fieldcontains an AttNumber to be replaced
                                    Dim ReplaceAtt As AttributeReference = GetELVONIAAttRef(TrAct, Attributes, COOAttributeELVONIASubString & Format(AttIdx + ELVONIAStartNumber, "00") _
                                                                                         )
                                    If Not ReplaceAtt Is Nothing Then
                                        AttStrings(FieldIdx) = Replace(AttStrings(FieldIdx), TransAttNumberSeparator & Format(AttIdx + ELVONIAStartNumber, "00") & TransAttNumberSeparator, ReplaceAtt.TextString.Trim)
                                    Else
                                        AttStrings(FieldIdx) = Replace(AttStrings(FieldIdx), TransAttNumberSeparator & Format(AttIdx + ELVONIAStartNumber, "00") & TransAttNumberSeparator, "")
                                    End If
                                End If
                            Next
                        End If
                        AttStrings(FieldIdx) = AttStrings(FieldIdx).Replace(" ", "").Trim() ' removing any white-space
                    Next

                    LResult = AttStrings
                End If
            End If
        End If

        TranslationAtt2Array_V01 = LResult
    End Function

    ''' <summary>
    ''' position of a block or text in the pixels of the TIFF plot
    ''' </summary>
    ''' <param name="Obj">BlockReference, DBText or MText</param>
    ''' <param name="PlotOrigin">lower-left corner of the plotted window</param>
    ''' <param name="PlotSizePixel">width and height of the plot in pixels</param>
    ''' <param name="ScaleToPixel">pixels per drawing unit</param>
    ''' <returns>X from the left edge, Y from the top edge of the image</returns>
    ''' <remarks></remarks>
    Private Shared Function getTiffCoords(ByVal Obj As DBObject, ByVal PlotOrigin As Point3d, ByVal PlotSizePixel() As Double, ByVal ScaleToPixel As Double) As Point3d
        Dim Pos As Point3d
        If TypeOf Obj Is BlockReference Then
            Pos = DirectCast(Obj, BlockReference).Position
        ElseIf TypeOf Obj Is DBText Then
            Pos = DirectCast(Obj, DBText).Position
        Else
            Pos = DirectCast(Obj, MText).Location
        End If
        Return New Point3d((Pos.X - PlotOrigin.X) * ScaleToPixel, PlotSizePixel(1) - (Pos.Y - PlotOrigin.Y) * ScaleToPixel, 0)
    End Function

    ''' <summary>
    ''' find the first Block-attribute with the given EndOfAttributeTag
    ''' </summary>
    ''' <param name="TrAct"></param>
    ''' <param name="Attributes"></param>
    ''' <param name="EndOfAttributeTag"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetELVONIAAttRef(ByRef TrAct As Transaction, ByRef Attributes As AttributeCollection, ByVal EndOfAttributeTag As String) As AttributeReference
        GetELVONIAAttRef = Nothing
        ' Errors are swallowed. The function then returns whatever it had found so far, or
        ' Nothing.
        Try
            For Each actAttID As ObjectId In Attributes
                If actAttID.IsValid AndAlso Not actAttID.IsErased Then
                    Dim CurrentAtt As AttributeReference = getObjectByObjectID(TrAct, actAttID, OpenMode.ForRead)
                    ' Tags are matched by suffix and case-insensitively, so "ELVONIA01" also finds
                    ' "MESSGROESSE_ELVONIA01". The first match ends the search unless its tag contains
                    ' "HAUPTGRUPPE". In that case the search goes on and a later match replaces
                    ' it. If only such tags match, the last one is returned.
                    If CurrentAtt.Tag.ToUpper.EndsWith(EndOfAttributeTag.ToUpper) Then
                        GetELVONIAAttRef = CurrentAtt
                        If Not GetELVONIAAttRef.Tag.ToUpper.Contains("HAUPTGRUPPE") Then
                            Exit For ' immediately exit the loop for found Attribute
                        End If
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' One instance per block or text. The constructors read values in the caller's transaction and
    ''' commit nothing.
    ''' </summary>
    Friend Class TranslationItem
        ' The TranslationItem-class represents one Textitem (ELVONIA01...) or one Paragraph-Item (Im Paragraph Text_1), etc to be translated
        Private pBlRefID As ObjectId
        Private pTextID As ObjectId
        Private pMTextID As ObjectId
        Friend pIsTitleBlock As Boolean = False
        Friend pAtt_RUFNAME As String = ""
        Friend pAtt_PROZESSGROESSENNUMMER As String = ""
        Friend pAtt_LEITUNGSNUMMER As String = ""
        Friend pAtt_TAG_NUMMER As String = ""
        Friend pAtt_TAG_NUMMER_NORM As String = ""
        Friend pAtt_SAPGUID_ELVONIA As String = ""
        Private pAttRefID_SAPGUID_ELVONIA As ObjectId

        ''' <summary>
        ''' constructor for Blockrefs
        ''' </summary>
        ''' <param name="TrAct">Opened transaction. will not be commited in this routine!</param>
        ''' <param name="BlRef"></param>
        ''' <remarks></remarks>
        Friend Sub New(ByRef TrAct As Transaction, ByRef BlRef As BlockReference)

            ' Reading text
            Dim AttArr() As String = TranslationAtt2Array_V01(TrAct, BlRef.AttributeCollection) ' Nicht schön, aber sonst muss ich 2 unterschiedliche Arrayfunktionen schreiben (FDS-defined Names bei Filterfunktion)
            Dim Att2Transl As String = ""
            Dim OKFlag As Boolean = True
            ' A single translated element becomes RUFNAME. TranslationAtt2Array_V01 never returns
            ' Nothing, so the ElseIf covers the empty and multi-element cases.
            If Not AttArr Is Nothing AndAlso AttArr.GetUpperBound(0) = 0 Then
                ' The %%190 control code is turned into character 190 of the current ANSI code
                ' page. The same replacement is done for every field below.
                If AttArr(0).Length > 0 Then pAtt_RUFNAME = AttArr(0).Replace("%%190", Chr(190))
            ElseIf Not AttArr Is Nothing AndAlso (AttArr.GetUpperBound(0) > 0 OrElse AttArr.GetUpperBound(0) < 0) Then
                ' keine eindeutige Transposition, deshalb leerstring

                ' Wenn hier Anlagenkreis-Bezeichnungen kommen, sind das Titleblock-Inserts
                If Not BlockRefGetAttRef(TrAct, BlRef.AttributeCollection, "SP_ObjectID", OpenMode.ForRead) Is Nothing Then
                    ' SP_ObjectID found. Assuming it is a Titleblock
                    pIsTitleBlock = True
                Else
                    Debug.Print("da ist ein problem, das sollte nicht vorkommen")
                    ' pBlRefID then stays unset, so isValid returns False for this item.
                    OKFlag = False
                End If
            End If

            If OKFlag Then

                pBlRefID = BlRef.ObjectId

                pAtt_PROZESSGROESSENNUMMER = BlockRefGetAttValueLike(TrAct, BlRef.AttributeCollection, "PROZESSGROESSENNUMMER*").Replace("%%190", Chr(190))
                pAtt_LEITUNGSNUMMER = BlockRefGetAttValueLike(TrAct, BlRef.AttributeCollection, "LEITUNGSNUMMER*").Replace("%%190", Chr(190))
                pAtt_TAG_NUMMER = BlockRefGetAttValueLike(TrAct, BlRef.AttributeCollection, "TAG_NUMMER_ELVONIA*").Replace("%%190", Chr(190))
                ' Title blocks take the norm tag from ELVONIA_NORMTAG and the SAP GUID from
                ' SP_ObjectID. Other blocks use TAG_NUMMER_NORM and a SAPGUID_ELVONIA match.
                If pIsTitleBlock Then
                    ' Titleblock found
                    pAtt_TAG_NUMMER_NORM = BlockRefGetAttValueLike(TrAct, BlRef.AttributeCollection, "ELVONIA_NORMTAG").Replace("%%190", Chr(190))
                    Dim SAPRef As AttributeReference = BlockRefGetAttRef(TrAct, BlRef.AttributeCollection, "SP_ObjectID", OpenMode.ForRead)
                    If Not SAPRef Is Nothing Then
                        pAtt_SAPGUID_ELVONIA = SAPRef.TextString.Replace("%%190", Chr(190))
                        ' The attribute ID is kept so Att_SAPGUID_ELVONIA can write a new value back
                        ' later.
                        pAttRefID_SAPGUID_ELVONIA = SAPRef.ObjectId
                    End If
                Else
                    ' normal
                    pAtt_TAG_NUMMER_NORM = BlockRefGetAttValueLike(TrAct, BlRef.AttributeCollection, "TAG_NUMMER_NORM").Replace("%%190", Chr(190))
                    Dim SAPRef As AttributeReference = BlockRefGetAttRefLike(TrAct, BlRef.AttributeCollection, "SAPGUID_ELVONIA", OpenMode.ForRead)
                    If Not SAPRef Is Nothing Then
                        pAtt_SAPGUID_ELVONIA = SAPRef.TextString.Replace("%%190", Chr(190))
                        pAttRefID_SAPGUID_ELVONIA = SAPRef.ObjectId
                    End If
                End If

            End If

        End Sub

        ''' <summary>
        ''' constructor for DBText
        ''' </summary>
        ''' <param name="TrAct">Opened transaction. will not be commited in this routine!</param>
        ''' <param name="TextObj"></param>
        ''' <remarks></remarks>
        Friend Sub New(ByRef TrAct As Transaction, ByRef TextObj As DBText)

            Dim Att As String = TextObj.TextString.Trim.Replace("%%190", Chr(190))
            If Att.Length > 0 Then
                ' The ID is set only for non-empty text, so an empty text gives an item that
                ' isValid rejects.
                pTextID = TextObj.ObjectId
                pAtt_RUFNAME = Att
            End If

        End Sub

        ''' <summary>
        ''' constructor for MText
        ''' </summary>
        ''' <param name="TrAct">Opened transaction. will not be commited in this routine!</param>
        ''' <param name="MTextObj"></param>
        ''' <remarks></remarks>
        Friend Sub New(ByRef TrAct As Transaction, ByRef MTextObj As MText)

            ' Text is the MText string without formatting codes, unlike the Contents value used by
            ' the string exports.
            Dim Att As String = MTextObj.Text.Trim.Replace("%%190", Chr(190))
            If Att.Length > 0 Then
                pTextID = MTextObj.ObjectId
                pAtt_RUFNAME = Att
            End If

        End Sub

        ''' <summary>
        ''' constructor for text-string of the Titleblock - Vellbez
        ''' </summary>
        ''' <param name="TrAct">Opened transaction. will not be commited in this routine!</param>
        ''' <param name="Rohrleitungsbez">Text to be set as pAtt_RUFNAME</param>
        ''' <remarks></remarks>
        Friend Sub New(ByRef TrAct As Transaction, ByVal Rohrleitungsbez As String)

            Dim Att As String = Rohrleitungsbez.Trim.Replace("%%190", Chr(190))
            If Att.Length > 0 Then
                pAtt_RUFNAME = Att
            End If
            pIsTitleBlock = True ' am ehesten noch so hinkriegen, dass die Output-Datei "TitleBlock-Bedingungen" erfüllt

        End Sub

        ''' <summary>
        ''' constructor for text-string of the Titleblock - Vellbez
        ''' </summary>
        ''' <param name="TrAct">Opened transaction. will not be commited in this routine!</param>
        ''' <param name="Heizkreisnummer">Text to be set as pAtt_RUFNAME</param>
        ''' <param name="IsHeizkreis">just needed to identify the Instance. Always=true</param>
        ''' <remarks></remarks>
        Friend Sub New(ByRef TrAct As Transaction, ByVal Heizkreisnummer As String, ByVal IsHeizkreis As Boolean)

            Dim Att As String = Heizkreisnummer.Trim.Replace("%%190", Chr(190))
            If Att.Length > 0 Then
                pAtt_RUFNAME = Att
            End If
            pIsTitleBlock = True ' am ehesten noch so hinkriegen, dass die Output-Datei "TitleBlock-Bedingungen" erfüllt

        End Sub


        Friend Function getCSVData(Optional RohrBez As String = "") As String
            getCSVData = ""
            ' Leading and trailing ";" are stripped from the fields themselves, so the item keeps
            ' the trimmed values after this call.
            While pAtt_TAG_NUMMER_NORM.StartsWith(";")
                pAtt_TAG_NUMMER_NORM = Mid(pAtt_TAG_NUMMER_NORM, 2)
            End While
            While pAtt_PROZESSGROESSENNUMMER.StartsWith(";")
                pAtt_PROZESSGROESSENNUMMER = Mid(pAtt_PROZESSGROESSENNUMMER, 2)
            End While
            While pAtt_LEITUNGSNUMMER.StartsWith(";")
                pAtt_LEITUNGSNUMMER = Mid(pAtt_LEITUNGSNUMMER, 2)
            End While
            While pAtt_TAG_NUMMER.StartsWith(";")
                pAtt_TAG_NUMMER = Mid(pAtt_TAG_NUMMER, 2)
            End While
            While pAtt_RUFNAME.StartsWith(";")
                pAtt_RUFNAME = Mid(pAtt_RUFNAME, 2)
            End While
            While pAtt_SAPGUID_ELVONIA.StartsWith(";")
                pAtt_SAPGUID_ELVONIA = Mid(pAtt_SAPGUID_ELVONIA, 2)
            End While
            While pAtt_TAG_NUMMER_NORM.EndsWith(";")
                pAtt_TAG_NUMMER_NORM = Mid(pAtt_TAG_NUMMER_NORM, 1, pAtt_TAG_NUMMER_NORM.Length - 1)
            End While
            While pAtt_PROZESSGROESSENNUMMER.EndsWith(";")
                pAtt_PROZESSGROESSENNUMMER = Mid(pAtt_PROZESSGROESSENNUMMER, 1, pAtt_PROZESSGROESSENNUMMER.Length - 1)
            End While
            While pAtt_LEITUNGSNUMMER.EndsWith(";")
                pAtt_LEITUNGSNUMMER = Mid(pAtt_LEITUNGSNUMMER, 1, pAtt_LEITUNGSNUMMER.Length - 1)
            End While
            While pAtt_TAG_NUMMER.EndsWith(";")
                pAtt_TAG_NUMMER = Mid(pAtt_TAG_NUMMER, 1, pAtt_TAG_NUMMER.Length - 1)
            End While
            While pAtt_RUFNAME.EndsWith(";")
                pAtt_RUFNAME = Mid(pAtt_RUFNAME, 1, pAtt_RUFNAME.Length - 1)
            End While
            While pAtt_SAPGUID_ELVONIA.EndsWith(";")
                pAtt_SAPGUID_ELVONIA = Mid(pAtt_SAPGUID_ELVONIA, 1, pAtt_SAPGUID_ELVONIA.Length - 1)
            End While

            Dim CSVData() As String = {}
            ' One record is built per index from 0 to the ";" count of TAG_NUMMER_NORM. SAP GUID
            ' parts are paired with norm parts by the same index.
            For CSVIdx As Integer = 0 To TORTERIO_CharCount(pAtt_TAG_NUMMER_NORM, ";")
                ReDim Preserve CSVData(CSVIdx)
                ' After ReDim Preserve the new element is Nothing, and &= treats it as an empty
                ' string.
                CSVData(CSVIdx) &= TORTERIO_StringPart(pAtt_TAG_NUMMER_NORM.Trim, CSVIdx, ";")
                CSVData(CSVIdx) &= ":" ' Trennzeichen
                ' A non-empty RohrBez replaces both the name field and the last field.
                If RohrBez.Trim.Length > 0 Then CSVData(CSVIdx) &= RohrBez.Trim Else CSVData(CSVIdx) &= pAtt_RUFNAME.Trim
                CSVData(CSVIdx) &= ":" ' Trennzeichen
                CSVData(CSVIdx) &= TORTERIO_StringPart(pAtt_SAPGUID_ELVONIA.Trim, CSVIdx, ";")
                CSVData(CSVIdx) &= ":" ' Trennzeichen
                ' The last field falls back in this order: RohrBez, PROZESSGROESSENNUMMER,
                ' LEITUNGSNUMMER, TAG_NUMMER, RUFNAME. If all are empty it stays empty.
                If RohrBez.Trim.Length > 0 Then
                    CSVData(CSVIdx) &= RohrBez.Trim
                ElseIf pAtt_PROZESSGROESSENNUMMER.Trim.Length > 0 Then
                    CSVData(CSVIdx) &= pAtt_PROZESSGROESSENNUMMER.Trim
                ElseIf pAtt_LEITUNGSNUMMER.Trim.Length > 0 Then
                    CSVData(CSVIdx) &= pAtt_LEITUNGSNUMMER.Trim
                ElseIf pAtt_TAG_NUMMER.Trim.Length > 0 Then
                    CSVData(CSVIdx) &= pAtt_TAG_NUMMER.Trim
                ElseIf pAtt_RUFNAME.Trim.Length > 0 Then
                    CSVData(CSVIdx) &= pAtt_RUFNAME.Trim
                End If
            Next

            ' Records are joined with "!", and "!:" becomes "!", so a later record with an empty
            ' norm part loses its leading colon. For example, "A:R:g:P" and ":R:h:P" give
            ' "A:R:g:P!R:h:P", while a first record keeps its leading colon.
            getCSVData = Join(CSVData, "!").Replace("!:", "!")
        End Function

        Friend ReadOnly Property HandleHexStr As String
            Get
                ' The "&h" prefix gives the VB hex literal form: handle 255 yields "&hFF". The
                ' block ID is preferred over the text ID.
                HandleHexStr = "&h"
                If pBlRefID.IsValid Then
                    HandleHexStr &= Hex(pBlRefID.Handle.Value)
                ElseIf pTextID.IsValid Then
                    HandleHexStr &= Hex(pTextID.Handle.Value)
                ElseIf pMTextID.IsValid Then
                    HandleHexStr &= Hex(pMTextID.Handle.Value)
                End If
            End Get
        End Property

        Friend WriteOnly Property Att_SAPGUID_ELVONIA() As String
            Set(ByVal Value As String)
                ' The drawing is written only for non-title blocks whose SAP GUID attribute was
                ' found, and only when the value changes.
                If pAttRefID_SAPGUID_ELVONIA.IsValid AndAlso pAtt_SAPGUID_ELVONIA <> Value AndAlso Not pIsTitleBlock Then
                    Dim ELVONIABlRefTrans As Transaction = Nothing

                    Try

                        ELVONIABlRefTrans = pAttRefID_SAPGUID_ELVONIA.Database().TransactionManager.StartTransaction()
                        Dim AttRef As AttributeReference = getObjectByObjectID(ELVONIABlRefTrans, pAttRefID_SAPGUID_ELVONIA, OpenMode.ForWrite)

                        AttRef.TextString = Value
                        ' This transaction is the setter's own and is committed here, apart from
                        ' any transaction the caller holds.
                        ELVONIABlRefTrans.Commit()
                    Catch ex As Exception
                        MessageAdd("Error saving Attribute-Value 'SAPGUID_ELVONIA' to Block: " & Me.HandleHexStr, "ELVONIAAttributeTranslate.TranslationItem.Att_SAPGUID_ELVONIA", Nothing, MsgTypes.Exception, False, Nothing)
                    Finally
                        If Not ELVONIABlRefTrans Is Nothing Then
                            ELVONIABlRefTrans.Dispose()
                            ELVONIABlRefTrans = Nothing
                        End If
                    End Try
                End If
                ' The cached value is updated even when the write is skipped or fails.
                pAtt_SAPGUID_ELVONIA = Value
            End Set
        End Property

        ''' <summary>
        ''' spez zum Generieren der OMVs
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Friend Function Key() As String
            Key = pAtt_RUFNAME.ToUpper
        End Function

        Friend Function isValid() As Boolean
            ' Returns True when there is a RUFNAME or SAP GUID and at least one valid block or
            ' text ID. Items from the two string constructors set no ID, so they are never valid.
            isValid = (pAtt_RUFNAME.Length > 0 OrElse pAtt_SAPGUID_ELVONIA.Length > 0) AndAlso (Not (Not pBlRefID.IsValid AndAlso Not pTextID.IsValid) OrElse pMTextID.IsValid)
        End Function

        Friend Function getElvoniaParamArr() As String()
            If pBlRefID.IsValid AndAlso Not pBlRefID.Database Is Nothing Then
                ' The drawing's file name is passed only for items built from a block.
                getElvoniaParamArr = Global.TORTERIO.TORTERIOTools.TORTERIOMessaging.getElvoniaParamArr(pAtt_TAG_NUMMER_NORM, pAtt_SAPGUID_ELVONIA, pAtt_RUFNAME, Me.HandleHexStr, pBlRefID.Database.Filename)
            Else
                getElvoniaParamArr = Global.TORTERIO.TORTERIOTools.TORTERIOMessaging.getElvoniaParamArr(pAtt_TAG_NUMMER_NORM, pAtt_SAPGUID_ELVONIA, pAtt_RUFNAME, Me.HandleHexStr, "")
            End If
        End Function

    End Class

    Private Class TranslationListItem
        ' The TranslationListItem-class represents one BaseDB-Attribute (Att.1) and one semicolon-separated list of COO-Attributes (Att.2...) in the translate-file
        ' e.g. "MAHO01-Q-23-Q-ABC;ELVONIA01;ELVONIA02%ELVONIA03"
        ' or   "WAHR01-Q-23-Q-ABC;KTP*"
        Friend Attribute1 As String
        Friend AttributeConversion As String

        Friend Sub New(ByVal LineStr As String)
            Attribute1 = TORTERIO_StringPart(LineStr, 0, TransFieldSeparator).Replace("-", "/")
            ' The offset uses Attribute1's length after the "-" to "/" swap. This works only
            ' because the swap replaces one character with one. For "AB-1;ELVONIA01;ELVONIA02" the first
            ' field is 4 characters long, so Mid starts at position 6 and keeps "ELVONIA01;ELVONIA02".
            AttributeConversion = Mid(LineStr, Attribute1.Length + TransFieldSeparator.Length + 1)
        End Sub
    End Class

End Class
