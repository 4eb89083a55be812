' Matches a CAD entity's tag attributes against a tag translation database held in DataSets, and
' also finds the drawing's single title block and its highest revision index. getDbTranslation is
' the centre. For the R2 connection types it loads pDS03 on first use. It then searches a table
' named "TranslationTable" by SAP GUID, then normalised tag, then call name, and stops at the
' first search that gives exactly one row. It then fills empty entity values from that row or
' reports any mismatch. In the pDS01/pDS02 mode, the row found in pDS02 must also have exactly one
' identical row in pDS01. The shared fields pDS01, pDS02, pDS03 and pDSConnectFailed keep their
' state between calls, so once a connection failure is flagged, pDS03 is not loaded again.
Imports System.Data.OleDb
Imports TORTERIO.TORTERIOAcadConn
Imports TORTERIO.TORTERIOTools.TORTERIOMessaging
Imports TORTERIO.TORTERIOTools
Imports System.Data.SQLite
Imports System.Data.SqlClient
Imports Teigha.DatabaseServices

Partial Public Class UC_SymbolicaELVONIAExport
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Returns the one block reference whose name is in the title block name setting, opened for
    ''' read in the caller's transaction, so it is only usable while TrAct is open. Exactly one
    ''' match is accepted. Zero or several matches log an error and return Nothing, and so does any
    ''' exception during the selection.
    ''' </summary>
    Friend Shared Function getTitleBlockRef(ByRef AcadDoc As Bricscad.ApplicationServices.Document,
                                      ByRef TrAct As Teigha.DatabaseServices.Transaction) As Teigha.DatabaseServices.BlockReference

        Dim ret As Teigha.DatabaseServices.BlockReference = Nothing

        Try
            Dim TitleBlockSelSet As Bricscad.EditorInput.SelectionSet
            TitleBlockSelSet = TORTERIOAcTools.getSelectionSet_ByBlockNames(AcadDoc.Editor, My.Settings.OMVspec_TitleBlockNames, "*", True, False, "")
            ' GetObjectIds.Length = 1 is the uniqueness rule. Two title blocks on the drawing
            ' count as a failure, just as none does.
            If Not TitleBlockSelSet Is Nothing AndAlso
                TitleBlockSelSet.GetObjectIds.Length = 1 Then
                ret = TORTERIOAcTools.getObjectByObjectID(TrAct, TitleBlockSelSet.GetObjectIds(0), Teigha.DatabaseServices.OpenMode.ForRead)
            Else
                TORTERIOMessaging.MessageAdd(SymbolicaAcad.Symbolica_UiMain.getResStr("Incorrect count of titleblocks (none or more than one)"),
                                        "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.getTitleBlockRef", Nothing,
                                        TORTERIOMessaging.MsgTypes.Error, False, Nothing)
                ret = Nothing
            End If
        Catch ex As Exception
            TORTERIOMessaging.MessageAdd(SymbolicaAcad.Symbolica_UiMain.getResStr("Unknown error getting titleblock"),
                                    "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.getTitleBlockRef", Nothing,
                                    TORTERIOMessaging.MsgTypes.Error, False, Nothing)
        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Scans every valid, non-erased reference of the revision block and returns the revision text
    ''' with the largest numeric value, or "00" when there is no block, no reference or no readable
    ''' attribute. Trace for revisions "01", "03", "02": Val 1 &gt; 0 gives "01", then Val 3 &gt; 1
    ''' gives "03", then Val 2 &lt; 3 keeps "03". The text is returned trimmed rather than as a
    ''' number, so leading zeros stay. Text with no leading digits gives Val 0, which never beats
    ''' "00". On a numeric tie, the first text found is kept.
    ''' </summary>
    Private Function getLastRevIndex(ByRef AcadDocDb As Teigha.DatabaseServices.Database,
                                     ByRef TrAct As Teigha.DatabaseServices.Transaction) As String

        Dim ret As String = "00"
        Dim BlkTable As Teigha.DatabaseServices.BlockTable
        BlkTable = TrAct.GetObject(AcadDocDb.BlockTableId, Teigha.DatabaseServices.OpenMode.ForRead)
        Dim RevBlockId As Teigha.DatabaseServices.ObjectId
        ' When the block name is absent, RevBlockId stays the default null ObjectId, so IsValid is
        ' False and the whole scan is skipped.
        If BlkTable.Has(My.Settings.OMVspec_RevisionBlockNames) Then RevBlockId = BlkTable.Item(My.Settings.OMVspec_RevisionBlockNames)
        If RevBlockId.IsValid AndAlso Not RevBlockId.IsErased Then
            Dim RevBlockDef As Teigha.DatabaseServices.BlockTableRecord
            RevBlockDef = TORTERIOAcTools.getObjectByObjectID(TrAct, RevBlockId, Teigha.DatabaseServices.OpenMode.ForRead)
            Dim RevBlockRefIds As Teigha.DatabaseServices.ObjectIdCollection
            RevBlockRefIds = RevBlockDef.GetBlockReferenceIds(True, False)
            If Not RevBlockRefIds Is Nothing AndAlso RevBlockRefIds.Count > 0 Then
                Dim RevBlockRefId As Teigha.DatabaseServices.ObjectId
                For Each RevBlockRefId In RevBlockRefIds
                    If RevBlockRefId.IsValid AndAlso
                        Not RevBlockRefId.IsErased Then
                        Dim RevBlockRef As Teigha.DatabaseServices.BlockReference
                        RevBlockRef = TORTERIOAcTools.getObjectByObjectID(TrAct, RevBlockRefId, Teigha.DatabaseServices.OpenMode.ForRead)
                        Dim RevAttRef As Teigha.DatabaseServices.AttributeReference
                        ' The attribute "G_AE" is read first; "AENR" below is only tried when
                        ' "G_AE" does not exist on that reference.
                        RevAttRef = TORTERIOAcTools.BlockRefGetAttRef(TrAct, RevBlockRef.AttributeCollection, "G_AE", Teigha.DatabaseServices.OpenMode.ForRead)
                        If RevAttRef Is Nothing Then
                            RevAttRef = TORTERIOAcTools.BlockRefGetAttRef(TrAct, RevBlockRef.AttributeCollection, "AENR", Teigha.DatabaseServices.OpenMode.ForRead)
                        End If
                        If Not RevAttRef Is Nothing Then
                            If Val(RevAttRef.TextString) > Val(ret) Then
                                ret = RevAttRef.TextString.Trim
                            End If
                        End If
                    End If
                Next
            End If
        End If

        Return ret

    End Function

    ''' <summary>
    ''' Returns True only when a unique row was found and no compared value conflicts with it. In
    ''' the pDS01/pDS02 mode, the pDS01 cross-check must also pass, or merely warn when
    ''' ReturnTrueOnWarning is set. Empty entity values for GUID and tag are written into TransItem
    ''' from the database row, so the call changes its argument even when it returns False. Every
    ''' failure is reported through TORTERIOMessaging with the item's parameters.
    ''' </summary>
    Friend Function getDbTranslation(ByRef TransItem As ELVONIAAttributeTranslate.TranslationItem, ByVal ReturnTrueOnWarning As Boolean) As Boolean

        Dim ret As Boolean = False

        ' The setting is compared upper-cased, so its casing does not matter. For R1_MDB and
        ' R1_SQLITE nothing is loaded in this method, and the search below uses whatever pDS01 and
        ' pDS02 hold.
        If My.Settings.OMVspec_TagDbConnectType.ToUpper = "R1_MDB" Then

        ElseIf My.Settings.OMVspec_TagDbConnectType.ToUpper = "R1_SQLITE" Then

        ElseIf My.Settings.OMVspec_TagDbConnectType.ToUpper = "R2_SQLITE" Then

            ' Lazy load: pDS03 is built only on the first call and then reused. Once
            ' pDSConnectFailed is set, no further attempt is made.
            If pDS03 Is Nothing AndAlso Not pDSConnectFailed Then
                pDS03 = getDbTranslationDataSetR2_SQLite(My.Settings.TORTERIOAcadAppsPath & "\SymbolicaNET\TagDatabase\TagDB03.SQLite")
            End If

        ElseIf My.Settings.OMVspec_TagDbConnectType.ToUpper = "R2_ORACLE" Then

            If pDS03 Is Nothing AndAlso Not pDSConnectFailed Then
                ' Same lazy-load rule as the SQLite branch, using the Oracle connection string
                ' from the settings.
                pDS03 = getDbTranslationDataSetR2_Oracle(My.Settings.OMVspec_TagDbConnect_R2ConnStr_Oracle)
            End If

        End If

        ' When pDS01 and pDS02 are both present, this branch is taken even if pDS03 is also
        ' loaded.
        If Not pDS01 Is Nothing AndAlso Not pDS02 Is Nothing Then

            'Suche im ersten Dataset
            Dim SearchRow01 As DataRow = Nothing
            ' The array starts as Nothing, so the GUID search below always runs when the entity
            ' has a GUID.
            Dim SearchRowArr01() As DataRow = Nothing

            Dim FilterString01 As String = ""
            Dim FilterString02 As String = ""
            Dim FilterString03 As String = ""

            'Suche nach SAP_GUID
            If SearchRowArr01 Is Nothing OrElse
                SearchRowArr01.GetUpperBound(0) <> 0 Then
                ' Each search in the cascade runs only while the result is not exactly one row:
                ' GetUpperBound(0) is -1 for no rows and 1 or more for several. A later search
                ' replaces the array, so an ambiguous GUID result can be replaced by an empty tag
                ' result. An empty attribute skips its search and leaves the previous result.
                If TransItem.pAtt_SAPGUID_ELVONIA.Length > 0 Then
                    Try
                        ' Single quotes are doubled for the DataTable.Select literal, so O'Neil
                        ' becomes 'O''Neil'. A Select exception is only logged as a warning, and
                        ' the array keeps its earlier value.
                        FilterString01 = "ORA_SAPID = '" & TransItem.pAtt_SAPGUID_ELVONIA.Replace("'", "''") & "'"
                        SearchRowArr01 = pDS02.Tables("TranslationTable").Select(FilterString01)
                    Catch ex As Exception
                        TORTERIOMessaging.MessageAdd("Error in FilterString '" & FilterString01 & "'",
                                                "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.getDbTranslation", ex,
                                                TORTERIOMessaging.MsgTypes.Warning, False, TransItem.getElvoniaParamArr)
                    End Try
                End If
            End If

            'Suche nach NORM_TAG_NUMMER
            If SearchRowArr01 Is Nothing OrElse
                SearchRowArr01.GetUpperBound(0) <> 0 Then
                If TransItem.pAtt_TAG_NUMMER_NORM.Length > 0 Then
                    Try
                        FilterString02 = "ORA_TAG = '" & TransItem.pAtt_TAG_NUMMER_NORM.Replace("'", "''") & "'"
                        SearchRowArr01 = pDS02.Tables("TranslationTable").Select(FilterString02)
                    Catch ex As Exception
                        TORTERIOMessaging.MessageAdd("Error in FilterString '" & FilterString02 & "'",
                                                "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.getDbTranslation", ex,
                                                TORTERIOMessaging.MsgTypes.Warning, False, TransItem.getElvoniaParamArr)
                    End Try
                End If
            End If

            'Suche nach RUFNAME
            If SearchRowArr01 Is Nothing OrElse
                SearchRowArr01.GetUpperBound(0) <> 0 Then
                If TransItem.pAtt_RUFNAME.Length > 0 Then
                    Try
                        FilterString03 = "ORA_NAME = '" & TransItem.pAtt_RUFNAME.Replace("'", "''") & "'"
                        SearchRowArr01 = pDS02.Tables("TranslationTable").Select(FilterString03)
                    Catch ex As Exception
                        TORTERIOMessaging.MessageAdd("Error in FilterString '" & FilterString03 & "'",
                                                "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.getDbTranslation", ex,
                                                TORTERIOMessaging.MsgTypes.Warning, False, TransItem.getElvoniaParamArr)
                    End Try
                End If
            End If

            'nicht eindeutig:
            If SearchRowArr01 Is Nothing OrElse
                SearchRowArr01.GetUpperBound(0) <> 0 Then

                'Filterkriterien zur Identifikation
                Dim AllFilterString As String = ""
                Dim F1_ValueString As String = ""
                Dim F2_ValueString As String = ""
                Dim F3_ValueString As String = ""

                ' Collects the filters that were actually tried, for the message. F1 to F3 collect
                ' the matching values alongside.
                If FilterString01.Length > 0 Then
                    AllFilterString = AllFilterString & "'" & FilterString01 & "' / "
                    F1_ValueString = TransItem.pAtt_SAPGUID_ELVONIA
                End If
                If FilterString02.Length > 0 Then
                    AllFilterString = AllFilterString & "'" & FilterString02 & "' / "
                    F2_ValueString = TransItem.pAtt_TAG_NUMMER_NORM
                End If
                If FilterString03.Length > 0 Then
                    AllFilterString = AllFilterString & "'" & FilterString03 & "' / "
                    F3_ValueString = TransItem.pAtt_RUFNAME
                End If

                ' Strips the trailing separator: "'A' / 'B' / " loses two characters and is
                ' trimmed to "'A' / 'B'".
                If AllFilterString.EndsWith("/ ") Then
                    AllFilterString = Microsoft.VisualBasic.Left(AllFilterString, AllFilterString.Length - 2).Trim
                End If

                'Fehlerfall-Behandlung (Fehlermeldung!)
                If SearchRowArr01 Is Nothing OrElse
                    SearchRowArr01.GetUpperBound(0) < 0 Then
                    ' The array is Nothing here when all three attributes were empty, so no search
                    ' ran. That case is reported as "not found", just like zero rows. ret stays
                    ' False in both warnings.
                    TORTERIOMessaging.MessageAdd("Error finding Records in TagDB for " & AllFilterString & " / Handle: " & TransItem.HandleHexStr,
                                        "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.getDbTranslation", Nothing,
                                        TORTERIOMessaging.MsgTypes.Warning, False, TransItem.getElvoniaParamArr)
                ElseIf Not SearchRowArr01 Is Nothing AndAlso
                    SearchRowArr01.GetUpperBound(0) > 0 Then
                    TORTERIOMessaging.MessageAdd("Error finding Records in TagDB#multiple Records found for " & AllFilterString & " / Handle: " & TransItem.HandleHexStr,
                                        "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.getDbTranslation", Nothing,
                                        TORTERIOMessaging.MsgTypes.Warning, False, TransItem.getElvoniaParamArr)
                End If

            Else

                'Prüfung
                ret = True
                ' Exactly one row was found. ret starts True and is cleared by any conflict found
                ' below; the checks continue after a conflict, so every mismatch is reported.
                SearchRow01 = SearchRowArr01(0)

                ' Null or empty database GUIDs are not checked. A non-empty entity GUID must equal
                ' the database value, ignoring case.
                If Not DBNull.Value.Equals(SearchRow01("ORA_SAPID")) AndAlso
                    SearchRow01("ORA_SAPID").ToString.Length > 0 Then
                    ' The database value is written through Att_SAPGUID_ELVONIA, while the TAG value
                    ' further down is written straight to pAtt_TAG_NUMMER_NORM.
                    If TransItem.pAtt_SAPGUID_ELVONIA.Length = 0 Then
                        'Wert aus DB übertragen
                        TransItem.Att_SAPGUID_ELVONIA = SearchRow01("ORA_SAPID").ToString
                    ElseIf TransItem.pAtt_SAPGUID_ELVONIA.ToUpper <> SearchRow01("ORA_SAPID").ToString.ToUpper Then
                        'Fehlerfall-Behandlung (Fehlermeldung!)
                        Dim AdditionalInfoStr As String = "Handle: " & TransItem.HandleHexStr & " / " &
                            "DatabaseValue for SAP_Guid: " & SearchRow01("ORA_SAPID").ToString & " / " &
                            "EntityValue for SAP_Guid: " & TransItem.pAtt_SAPGUID_ELVONIA
                        TORTERIOMessaging.MessageAdd("Error on indifferent values for SAP_GUID between Database and CAD-Entity: " & AdditionalInfoStr,
                                            "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.getDbTranslation", Nothing,
                                            TORTERIOMessaging.MsgTypes.Error, False, TransItem.getElvoniaParamArr)
                        ret = False
                    End If
                End If

                ' Same rule for the tag: fill it when empty, otherwise compare it
                ' case-insensitively with the database value.
                If Not DBNull.Value.Equals(SearchRow01("ORA_TAG")) AndAlso
                    SearchRow01("ORA_TAG").ToString.Length > 0 Then
                    If TransItem.pAtt_TAG_NUMMER_NORM.Length = 0 Then
                        'Wert aus DB übertragen
                        TransItem.pAtt_TAG_NUMMER_NORM = SearchRow01("ORA_TAG").ToString
                    ElseIf TransItem.pAtt_TAG_NUMMER_NORM.ToUpper <> SearchRow01("ORA_TAG").ToString.ToUpper Then
                        'Fehlerfall-Behandlung (Fehlermeldung!)
                        Dim AdditionalInfoStr As String = "Handle: " & TransItem.HandleHexStr & " / " &
                            "DatabaseValue for NORM_TAG_NUMMER: " & SearchRow01("ORA_TAG").ToString & " / " &
                            "EntityValue for NORM_TAG_NUMMER: " & TransItem.pAtt_TAG_NUMMER_NORM
                        TORTERIOMessaging.MessageAdd("Error on indifferent values for SAP_GUID between Database and CAD-Entity: " & AdditionalInfoStr,
                                            "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.getDbTranslation", Nothing,
                                            TORTERIOMessaging.MsgTypes.Error, False, TransItem.getElvoniaParamArr)
                        ret = False
                    End If
                End If

                ' The call name is only checked, never written back. An entity value containing
                ' "NOT EVALUATED" in any case counts as empty and skips the check.
                If Not DBNull.Value.Equals(SearchRow01("ORA_NAME")) AndAlso
                    SearchRow01("ORA_NAME").ToString.Length > 0 Then
                    Dim tmpStr As String = TransItem.pAtt_RUFNAME
                    If tmpStr.ToUpper Like "*NOT EVALUATED*" Then
                        tmpStr = ""
                    End If
                    If tmpStr.Length > 0 Then
                        ' Suffix match: entity "PLANT-K5" with database "K5" passes, while entity
                        ' "K5-PLANT" fails.
                        If Not tmpStr.ToUpper.EndsWith(SearchRow01("ORA_NAME").ToString.ToUpper) Then
                            'Fehlerfall-Behandlung (Fehlermeldung!)
                            Dim AdditionalInfoStr As String = "Handle: " & TransItem.HandleHexStr & " / " &
                                "DatabaseValue for RUFNAME: " & SearchRow01("ORA_NAME").ToString & " / " &
                                "EntityValue for RUFNAME: " & TransItem.pAtt_RUFNAME
                            TORTERIOMessaging.MessageAdd("Error on indifferent values for RUFNAME between Database and CAD-Entity: " & AdditionalInfoStr,
                                                "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.getDbTranslation", Nothing,
                                                TORTERIOMessaging.MsgTypes.Error, False, TransItem.getElvoniaParamArr)
                            ret = False
                        End If
                    End If
                End If

            End If

            'Jetzt Überprüfung, ob identischer Record auch im zweiten DS vorhanden ist

            If ret = True AndAlso Not SearchRow01 Is Nothing Then
                ' Builds one AND filter over the tag, name, description and GUID of the pDS02 row.
                ' Only a row in pDS01 that agrees on all four columns passes.
                Dim FilterString As String = ""

                If Not DBNull.Value.Equals(SearchRow01("ORA_TAG")) AndAlso
                    SearchRow01("ORA_TAG").ToString.Length > 0 Then
                    FilterString = FilterString & " AND (ORA_TAG = '" & SearchRow01("ORA_TAG").ToString.Replace("'", "''") & "') "
                Else
                    ' When the pDS02 value is null or empty, the clause instead compares the pDS01
                    ' column, concatenated onto an empty string, with ''.
                    FilterString = FilterString & " AND ('' + ORA_TAG = '') "
                End If

                If Not DBNull.Value.Equals(SearchRow01("ORA_NAME")) AndAlso
                    SearchRow01("ORA_NAME").ToString.Length > 0 Then
                    FilterString = FilterString & " AND (ORA_NAME = '" & SearchRow01("ORA_NAME").ToString.Replace("'", "''") & "') "
                Else
                    FilterString = FilterString & " AND ('' + ORA_NAME = '') "
                End If

                If Not DBNull.Value.Equals(SearchRow01("ORA_DESCRIPTION")) AndAlso
                    SearchRow01("ORA_DESCRIPTION").ToString.Length > 0 Then
                    FilterString = FilterString & " AND (ORA_DESCRIPTION = '" & SearchRow01("ORA_DESCRIPTION").ToString.Replace("'", "''") & "') "
                Else
                    FilterString = FilterString & " AND ('' + ORA_DESCRIPTION = '') "
                End If

                If Not DBNull.Value.Equals(SearchRow01("ORA_SAPID")) AndAlso
                    SearchRow01("ORA_SAPID").ToString.Length > 0 Then
                    FilterString = FilterString & " AND (ORA_SAPID = '" & SearchRow01("ORA_SAPID").ToString.Replace("'", "''") & "') "
                Else
                    FilterString = FilterString & " AND ('' + ORA_SAPID = '') "
                End If


                'Führendes ' AND ' eliminieren
                If FilterString.StartsWith(" AND ") Then
                    ' Mid is 1-based: in " AND (ORA_TAG...", the fifth character is the space
                    ' after AND, so Mid(...,5) gives " (ORA_TAG...". Trim then leaves
                    ' "(ORA_TAG...".
                    FilterString = Mid(FilterString, 5).Trim
                End If

                Try
                    ' Exactly one pDS01 row is required. No rows or several rows only give a
                    ' warning, and ret is cleared unless ReturnTrueOnWarning is set. An exception
                    ' during filtering always gives ret = False.
                    SearchRowArr01 = pDS01.Tables("TranslationTable").Select(FilterString)
                    If SearchRowArr01 Is Nothing Then
                        TORTERIOMessaging.MessageAdd("Error finding identically Record for second Database (no Record)" & "#" & "Filter: " & FilterString,
                                            "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.getDbTranslation", Nothing,
                                            TORTERIOMessaging.MsgTypes.Warning, False, TransItem.getElvoniaParamArr)
                        If Not ReturnTrueOnWarning Then
                            ret = False
                        End If
                    ElseIf SearchRowArr01.GetUpperBound(0) <> 0 Then
                        TORTERIOMessaging.MessageAdd("Error finding identically Record for second Database (no or multiple Records)" & "#" & "Filter: " & FilterString,
                                            "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.getDbTranslation", Nothing,
                                            TORTERIOMessaging.MsgTypes.Warning, False, TransItem.getElvoniaParamArr)
                        If Not ReturnTrueOnWarning Then
                            ret = False
                        End If
                    End If
                Catch ex As Exception
                    TORTERIOMessaging.MessageAdd("Error/Exception finding identically Record for second Database (error during filtering)" & "#" & "Filter: " & FilterString,
                                        "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.getDbTranslation", ex,
                                        TORTERIOMessaging.MsgTypes.Error, False, TransItem.getElvoniaParamArr)
                    ret = False
                End Try

            End If


        ElseIf Not pDS03 Is Nothing Then

            'Suche im Dataset

            Dim SearchRow03 As DataRow = Nothing
            ' The pDS03 mode runs the same cascade and conflict checks, but there is no second
            ' DataSet to cross-check against.
            Dim SearchRowArr03() As DataRow = Nothing

            Dim FilterString01 As String = ""
            Dim FilterString02 As String = ""
            Dim FilterString03 As String = ""

            'Suche nach SAP_GUID
            If SearchRowArr03 Is Nothing OrElse
                SearchRowArr03.GetUpperBound(0) <> 0 Then
                If TransItem.pAtt_SAPGUID_ELVONIA.Length > 0 Then
                    Try
                        ' The value is framed by semicolons inside the LIKE pattern, so it is
                        ' found as one entry of the column's ";"-separated list. Quotes are
                        ' doubled as in the other filters.
                        FilterString01 = "ORA_SAPID like '%;" & TransItem.pAtt_SAPGUID_ELVONIA.Replace("'", "''") & ";%'"
                        SearchRowArr03 = pDS03.Tables("TranslationTable").Select(FilterString01)
                    Catch ex As Exception
                        TORTERIOMessaging.MessageAdd("Error in FilterString '" & FilterString01 & "'",
                                                "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.getDbTranslation", ex,
                                                TORTERIOMessaging.MsgTypes.Warning, False, TransItem.getElvoniaParamArr)
                    End Try
                End If
            End If

            'Suche nach NORM_TAG_NUMMER
            If SearchRowArr03 Is Nothing OrElse
                SearchRowArr03.GetUpperBound(0) <> 0 Then
                If TransItem.pAtt_TAG_NUMMER_NORM.Length > 0 Then
                    Try
                        ' Tag entries use the same list match as the GUID: '%;K5;%' finds "K5" in
                        ' ";A1;K5;". A stored entry matches only when semicolons stand on both
                        ' sides of it in the stored text.
                        FilterString02 = "ORA_TAG like '%;" & TransItem.pAtt_TAG_NUMMER_NORM.Replace("'", "''") & ";%'"
                        SearchRowArr03 = pDS03.Tables("TranslationTable").Select(FilterString02)
                    Catch ex As Exception
                        TORTERIOMessaging.MessageAdd("Error in FilterString '" & FilterString02 & "'",
                                                "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.getDbTranslation", ex,
                                                TORTERIOMessaging.MsgTypes.Warning, False, TransItem.getElvoniaParamArr)
                    End Try
                End If
            End If

            'Suche nach RUFNAME
            If SearchRowArr03 Is Nothing OrElse
                SearchRowArr03.GetUpperBound(0) <> 0 Then
                If TransItem.pAtt_RUFNAME.Length > 0 Then
                    Try
                        ' The call name is still matched exactly here, not as a list entry.
                        FilterString03 = "ORA_NAME = '" & TransItem.pAtt_RUFNAME.Replace("'", "''") & "'"
                        SearchRowArr03 = pDS03.Tables("TranslationTable").Select(FilterString03)
                    Catch ex As Exception
                        TORTERIOMessaging.MessageAdd("Error in FilterString '" & FilterString03 & "'",
                                                "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.getDbTranslation", ex,
                                                TORTERIOMessaging.MsgTypes.Warning, False, TransItem.getElvoniaParamArr)
                    End Try
                End If
            End If

            'nicht eindeutig:
            If SearchRowArr03 Is Nothing OrElse
                SearchRowArr03.GetUpperBound(0) <> 0 Then

                'Filterkriterien zur Identifikation
                Dim AllFilterString As String = ""
                Dim F1_ValueString As String = ""
                Dim F2_ValueString As String = ""
                Dim F3_ValueString As String = ""
                If FilterString01.Length > 0 Then
                    AllFilterString = AllFilterString & "'" & FilterString01 & "' / "
                    F1_ValueString = TransItem.pAtt_SAPGUID_ELVONIA
                End If
                If FilterString02.Length > 0 Then
                    AllFilterString = AllFilterString & "'" & FilterString02 & "' / "
                    F2_ValueString = TransItem.pAtt_TAG_NUMMER_NORM
                End If
                If FilterString03.Length > 0 Then
                    AllFilterString = AllFilterString & "'" & FilterString03 & "' / "
                    F3_ValueString = TransItem.pAtt_RUFNAME
                End If

                If AllFilterString.EndsWith("/ ") Then
                    AllFilterString = Microsoft.VisualBasic.Left(AllFilterString, AllFilterString.Length - 2).Trim
                End If

                If SearchRowArr03 Is Nothing OrElse
                    SearchRowArr03.GetUpperBound(0) < 0 Then
                    TORTERIOMessaging.MessageAdd("Error finding Records in TagDB for " & AllFilterString & " / Handle: " & TransItem.HandleHexStr,
                                        "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.getDbTranslation", Nothing,
                                        TORTERIOMessaging.MsgTypes.Warning, False, TransItem.getElvoniaParamArr)
                ElseIf Not SearchRowArr03 Is Nothing AndAlso
                    SearchRowArr03.GetUpperBound(0) > 0 Then
                    TORTERIOMessaging.MessageAdd("Error finding Records in TagDB#multiple Records found for " & AllFilterString & " / Handle: " & TransItem.HandleHexStr,
                                        "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.getDbTranslation", Nothing,
                                        TORTERIOMessaging.MsgTypes.Warning, False, TransItem.getElvoniaParamArr)
                End If

            Else

                ' Exactly one row was found; ret is cleared below by any conflict.
                ret = True
                SearchRow03 = SearchRowArr03(0)


                If Not DBNull.Value.Equals(SearchRow03("ORA_SAPID")) AndAlso
                    SearchRow03("ORA_SAPID").ToString.Length > 0 Then
                    ' An entity GUID made only of semicolons counts as empty, and the whole
                    ' database list is copied into it.
                    If TransItem.pAtt_SAPGUID_ELVONIA.Replace(";", "").Length = 0 Then
                        TransItem.Att_SAPGUID_ELVONIA = SearchRow03("ORA_SAPID").ToString
                    ElseIf Not (";" & SearchRow03("ORA_SAPID").ToString.ToUpper & ";").Contains((";" & TransItem.pAtt_SAPGUID_ELVONIA.ToUpper & ";").Replace(";;", ";")) Then
                        Dim AdditionalInfoStr As String = "Handle: " & TransItem.HandleHexStr & " / " &
                            "DatabaseValue for SAP_Guid: " & SearchRow03("ORA_SAPID").ToString & " / " &
                            "EntityValue for SAP_Guid: " & TransItem.pAtt_SAPGUID_ELVONIA
                        TORTERIOMessaging.MessageAdd("Error (A1) on indifferent values for SAP_GUID between Database and CAD-Entity: " & AdditionalInfoStr,
                                            "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.getDbTranslation", Nothing,
                                            TORTERIOMessaging.MsgTypes.Error, False, TransItem.getElvoniaParamArr)
                        ret = False
                    End If
                End If

                If Not DBNull.Value.Equals(SearchRow03("ORA_TAG")) AndAlso
                    SearchRow03("ORA_TAG").ToString.Length > 0 Then
                    If TransItem.pAtt_TAG_NUMMER_NORM.Replace(";", "").Length = 0 Then
                        ' The full database tag list, not a single entry, is written into the
                        ' empty entity tag.
                        TransItem.pAtt_TAG_NUMMER_NORM = SearchRow03("ORA_TAG").ToString
                    ElseIf Not (";" & SearchRow03("ORA_TAG").ToString.ToUpper & ";").Contains((";" & TransItem.pAtt_TAG_NUMMER_NORM.ToUpper & ";").Replace(";;", ";")) Then
                        Dim AdditionalInfoStr As String = "Handle: " & TransItem.HandleHexStr & " / " &
                            "DatabaseValue for NORM_TAG_NUMMER: " & SearchRow03("ORA_TAG").ToString & " / " &
                            "EntityValue for NORM_TAG_NUMMER: " & TransItem.pAtt_TAG_NUMMER_NORM
                        TORTERIOMessaging.MessageAdd("Error (A2)  on indifferent values for SAP_GUID between Database and CAD-Entity: " & AdditionalInfoStr,
                                            "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.getDbTranslation", Nothing,
                                            TORTERIOMessaging.MsgTypes.Error, False, TransItem.getElvoniaParamArr)
                        ret = False
                    End If
                End If


                If Not DBNull.Value.Equals(SearchRow03("ORA_NAME")) AndAlso
                    SearchRow03("ORA_NAME").ToString.Length > 0 Then
                    Dim tmpStr As String = TransItem.pAtt_RUFNAME
                    If tmpStr.ToUpper Like "*NOT EVALUATED*" Then
                        tmpStr = ""
                    End If
                    If tmpStr.Length > 0 Then
                        ' Same suffix rule for the call name as in the pDS01/pDS02 mode, with "NOT
                        ' EVALUATED" again treated as empty.
                        If Not tmpStr.ToUpper.EndsWith(SearchRow03("ORA_NAME").ToString.ToUpper) Then
                            'Fehlerfall-Behandlung (Fehlermeldung!)
                            Dim AdditionalInfoStr As String = "Handle: " & TransItem.HandleHexStr & " / " &
                                "DatabaseValue for RUFNAME: " & SearchRow03("ORA_NAME").ToString & " / " &
                                "EntityValue for RUFNAME: " & TransItem.pAtt_RUFNAME
                            TORTERIOMessaging.MessageAdd("Error (A3)  on indifferent values for RUFNAME between Database and CAD-Entity: " & AdditionalInfoStr,
                                                "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.getDbTranslation", Nothing,
                                                TORTERIOMessaging.MsgTypes.Error, False, TransItem.getElvoniaParamArr)
                            ret = False
                        End If
                    End If
                End If

            End If

            'Kein Kontrollvergleich- und Ergänzung unnötig (Prüfung auf Grundlage der Inhalte)

        Else

            ' Reached when no usable DataSet exists, including R1 modes with pDS01 or pDS02
            ' missing. The flag stops later calls from loading pDS03 again, and this call returns
            ' False.
            pDSConnectFailed = True
            TORTERIOMessaging.MessageAdd("Failure to connect to TagDatabase",
                                    "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.getDbTranslation", Nothing,
                                    TORTERIOMessaging.MsgTypes.Error, False, TransItem.getElvoniaParamArr)

        End If

        Return ret

    End Function

    ''' <summary>
    ''' Opens the MDB file through an OLE DB connection, fills "TranslationTable" from SqlStr, and
    ''' returns the DataSet only if it has at least one row; otherwise it returns Nothing. The
    ''' connection is closed and disposed in Finally on every path. An empty table and a failure
    ''' report the same message.
    ''' </summary>
    Private Function getDbTranslationDataSetR1_MDB(ByVal MdbName As String, ByVal SqlStr As String) As DataSet

        Dim ret As DataSet = Nothing

        Dim ConnStr As String = ISHDBConnTools.MDBFileToOLEConnectionString(MdbName)

        Dim objConn As OleDbConnection = Nothing
        Dim DSet As DataSet = Nothing

        ' -1 means the fill never finished. The Finally test RecCount <= 0 therefore also covers
        ' an empty result.
        Dim RecCount As Integer = -1

        ' Marks that the Catch block already reported the failure, so Finally does not add the
        ' same message a second time.
        Dim TagDBexception As Boolean = False

        Try

            objConn = New OleDbConnection(ConnStr)
            objConn.Open()

            DSet = New DataSet("TagDB")
            ' The table name "TranslationTable" must match the name that getDbTranslation selects
            ' from.
            ISHDBConnTools.DSFillFromSqlStr(objConn, DSet, SqlStr, "TranslationTable", True)
            RecCount = DSet.Tables("TranslationTable").Rows.Count

            If RecCount > 0 Then
                ret = DSet
            End If

        Catch ex As Exception
            MessageAdd(SymbolicaAcad.Symbolica_UiMain.getResStr("Tag-Translation DB '" & MdbName & "' could not be opened/accessed"),
                       "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.getDbTranslationDataSet", ex,
                       TORTERIOMessaging.MsgTypes.Error, False, Nothing)
            ' On failure the partly filled DataSet is disposed before Nothing is returned.
            If Not DSet Is Nothing Then
                DSet.Dispose()
                DSet = Nothing
            End If
            TagDBexception = True
        Finally
            If Not objConn Is Nothing Then
                objConn.Close()
                objConn.Dispose()
                objConn = Nothing
            End If
            If TagDBexception = False AndAlso RecCount <= 0 Then
                MessageAdd(SymbolicaAcad.Symbolica_UiMain.getResStr("Tag-Translation DB '" & MdbName & "' could not be opened/accessed"),
                        "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.getDbTranslationDataSet", Nothing,
                        TORTERIOMessaging.MsgTypes.Error, False, Nothing)
            End If
        End Try

        Return ret

    End Function

End Class
