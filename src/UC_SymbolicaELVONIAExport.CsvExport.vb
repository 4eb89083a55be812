' Builds a one-line CSV record that describes the current drawing and writes it under a fixed
' header to a file next to the drawing. ExportCSV2 reads a semicolon-separated syntax file from
' the configuration folder. Each element of that file is a placeholder in angle brackets or
' literal text. A placeholder is filled from title-block attributes, property-grid entries, the
' drawing file name or attribute translations; literal text is copied as is. One title block found
' by getTitleBlockRef and one document transaction serve every placeholder, and the transaction is
' committed only at the end, which also makes permanent the erasure of block references returned
' by explodeBlockRefs for <TagsV02>. The function returns True only when the output file exists
' afterwards.
Imports System.Data.SQLite
Imports System.IO

Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Colors
Imports Teigha.Windows

Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput

Imports TORTERIOTools = TORTERIO.TORTERIOTools

Imports System.ComponentModel
Imports System.Drawing.Design

Partial Public Class UC_SymbolicaELVONIAExport
    Inherits System.Windows.Forms.UserControl

#Region "general"

    ''' <summary>
    ''' Returns False on each path that writes no file: a missing or rejected syntax file, no title
    ''' block, an empty record, or an exception caught by the outer Catch. An unknown document type
    ''' logs a message but still lets the file be written.
    ''' </summary>
    Private Function ExportCSV2() As Boolean
        ExportCSV2 = False

        ' Declared outside the Try so that the Finally can dispose it whether or not an exception
        ' occurred before or after it was started.
        Dim DocTransaction As Teigha.DatabaseServices.Transaction = Nothing

        Try

            Dim ThisDrawing As Bricscad.ApplicationServices.Document
            ' The active drawing supplies the transaction, the file name used by the PDF
            ' placeholders and the path of the output file.
            ThisDrawing = TORTERIOAcadConn.TORTERIOAcConn.AcadDocument_Current

            'Start TA
            DocTransaction = ThisDrawing.TransactionManager.StartTransaction

            ' The syntax file is looked up by a fixed name in the folder held in pCfgFullDirName;
            ' its content decides which fields appear and in which order.
            Dim ExpSyntaxFileName As String = pCfgFullDirName & "\" & "ExportSyntaxCSV.txt"

            ' The transaction is already open here, so even when the syntax file is missing or
            ' rejected the code still reaches the Commit below, with nothing changed.
            If My.Computer.FileSystem.FileExists(ExpSyntaxFileName) Then

                'Einlesen der Syntaxdatei
                Dim SyntaxCSV As String = My.Computer.FileSystem.ReadAllText(ExpSyntaxFileName)

                'Muss ein ";" enthalten
                If Not SyntaxCSV Is Nothing AndAlso SyntaxCSV.Trim.Length > 0 AndAlso SyntaxCSV.IndexOf(";") >= 0 Then

                    ' Split keeps empty elements, so "A;;<DocName>" yields three elements and the
                    ' empty middle one later becomes an empty column. A syntax file without any
                    ' ";" is rejected above, even if it holds a single valid placeholder.
                    Dim SyntaxLineElems() As String = Split(SyntaxCSV, ";")

                    'Aufnahme des Titleblocks und der Attribute
                    Dim TitleBlockRef As BlockReference = getTitleBlockRef(ThisDrawing, DocTransaction)

                    'Jetzt Werte zusammensetzen
                    If Not TitleBlockRef Is Nothing Then

                        ' ExpLine collects the record; each matched placeholder, literal or empty
                        ' element appends exactly one trailing Delimiter, so element order in the
                        ' syntax file equals column order in the output.
                        Dim ExpLine As String = ""
                        Dim Delimiter As String = ";"
                        ' StrDelim wraps only placeholder values, never literal elements; being
                        ' empty, it leaves every value unquoted.
                        Dim StrDelim As String = ""
                        ' Computed once before the loop from the trimmed BEZEICHNUNG attribute and
                        ' used to choose the <Beschreibung> branch; e.g. " ktp 12 Nord" trims to
                        ' "ktp 12 Nord" and gives "KTP".
                        Dim DocTypeF As String = Microsoft.VisualBasic.Left(TORTERIOAcadConn.TORTERIOAcTools.BlockRefGetAttValue(DocTransaction, TitleBlockRef.AttributeCollection, "BEZEICHNUNG").Trim, 3).ToUpper

                        ' Each element is trimmed first, so "  <DocName> " matches the same
                        ' placeholder as "<DocName>".
                        For Each SyntaxLineElem As String In SyntaxLineElems

                            'führende und folgende Leerzeichen weg
                            Dim SpLE As String = SyntaxLineElem.Trim

                            ' An element that is empty after trimming falls to the outer Else and
                            ' adds only a delimiter, giving an empty column.
                            If SpLE.Length > 0 Then

                                'Sonderformatierungen
                                If SpLE.StartsWith("<") = True Then

                                    'Was haben wir?
                                    Select Case SpLE.ToUpper

                                        ' Both sides of each Case are upper-cased, so placeholder
                                        ' matching ignores case. An element that starts with "<"
                                        ' but matches no Case adds nothing, not even a delimiter,
                                        ' so its column is absent from the record.
                                        Case "<DocName>".ToUpper
                                            ExpLine = ExpLine + StrDelim + TORTERIOAcadConn.TORTERIOAcTools.BlockRefGetAttValue(DocTransaction, TitleBlockRef.AttributeCollection, "BEZEICHNUNG") + StrDelim + Delimiter

                                        ' Produces the same BEZEICHNUNG value as <DocName>.
                                        Case "<Description>".ToUpper
                                            'Also einen Zusatzeintrag hinzufügen, der STRDelim umfasst
                                            ExpLine = ExpLine + StrDelim + TORTERIOAcadConn.TORTERIOAcTools.BlockRefGetAttValue(DocTransaction, TitleBlockRef.AttributeCollection, "BEZEICHNUNG") + StrDelim + Delimiter

                                        ' The property-grid entry "201_Dokumentenart" wins; only
                                        ' when getGridItem returns Nothing or blank text is the
                                        ' type derived from the first three characters of the
                                        ' drawing name in the title block.
                                        Case "<DocType>".ToUpper

                                            'Aufnahme der Dokumentationsart aus Pulldown Dokumentationsart
                                            Dim ListelementDocType As String = getGridItem("201_Dokumentenart")

                                            'Hat scheinbar nicht funktioniert, dann aus Dokumentenname ermitteln und mit Struktur abgleichen
                                            If ListelementDocType Is Nothing OrElse ListelementDocType.Trim.Length = 0 Then

                                                Dim DocNameF As String = TORTERIOAcadConn.TORTERIOAcTools.BlockRefGetAttValue(DocTransaction, TitleBlockRef.AttributeCollection, "BEZEICHNUNG").Trim()
                                                ' The name is trimmed before taking three characters
                                                ' and upper-cased, so "EX-Zone 3" gives "EX-" and
                                                ' "Ex 12" gives "EX "; four different prefixes map
                                                ' to the same Ex-Zonenplan value.
                                                Dim DocName3 As String = Microsoft.VisualBasic.Left(DocNameF.ToUpper, 3)
                                                ' ZNR is read here only for the RUI case below;
                                                ' upper-casing makes its "H" test ignore case.
                                                Dim ZNR_F As String = TORTERIOAcadConn.TORTERIOAcTools.BlockRefGetAttValue(DocTransaction, TitleBlockRef.AttributeCollection, "ZNR").ToUpper
                                                Dim DocTypeSheet As String = ""

                                                Select Case DocName3

                                                    Case "AUP"
                                                        DocTypeSheet = "Aufstellungsplan"
                                                    Case "BFP"
                                                        DocTypeSheet = "Blockfließbild"
                                                    Case "BLP"
                                                        DocTypeSheet = "Beleuchtungsplan"
                                                    Case "BSP"
                                                        DocTypeSheet = "Brandschutzplan"
                                                    Case "BUP"
                                                        DocTypeSheet = "Bauübersichtsplan"
                                                    Case "EBS"
                                                        DocTypeSheet = "Erdungsplan"
                                                    Case "EXP" 'Sonderfall
                                                        DocTypeSheet = "Ex-Zonenplan"
                                                    Case "EXZ"
                                                        DocTypeSheet = "Ex-Zonenplan"
                                                    Case "EX-"
                                                        DocTypeSheet = "Ex-Zonenplan"
                                                    Case "EX "
                                                        DocTypeSheet = "Ex-Zonenplan"
                                                    Case "FLP"
                                                        DocTypeSheet = "Fundamentplan"
                                                    Case "FWP"
                                                        DocTypeSheet = "Fluchtwegeplan"
                                                    Case "HKI"
                                                        DocTypeSheet = "Isometrie"
                                                    Case "ISO"
                                                        DocTypeSheet = "Isometrie"
                                                    Case "KAP"
                                                        DocTypeSheet = "Kanalplan"
                                                    Case "KTP"
                                                        DocTypeSheet = "Kabeltrassenplan"
                                                    Case "LAP"
                                                        DocTypeSheet = "Lageplan"
                                                    Case "MLP"
                                                        DocTypeSheet = "Messstellenlageplan"
                                                    Case "RTB"
                                                        DocTypeSheet = "Rohrtrassenbelegungsplan"
                                                    Case "RUI"
                                                        DocTypeSheet = "RuI Fließbild"
                                                        ' Example: ZNR "H4711" keeps "RuI Fließbild", while
                                                        ' "A4711" or an empty ZNR gives "RuI Fließbild
                                                        ' (intern)".
                                                        If Not ZNR_F.StartsWith("H") Then DocTypeSheet = DocTypeSheet & " (intern)"
                                                    Case "SAP"
                                                        DocTypeSheet = "Sicherheitsanalysenplan"
                                                    Case "USP"
                                                        DocTypeSheet = "Untergrundsummenplan"
                                                    Case "VFB"
                                                        DocTypeSheet = "Verfahrensfließbild"
                                                    Case "HPE"
                                                        DocTypeSheet = "Pruefeinheit"

                                                    Case "KAS"
                                                        DocTypeSheet = "Kabelschnitt"

                                                    Case "KTS"
                                                        DocTypeSheet = "Kabeltrassenschnitt"

                                                    Case "DEP"
                                                        DocTypeSheet = "Detailplan"

                                                    Case Else
                                                        ' An unknown prefix only logs a message;
                                                        ' DocTypeSheet stays empty, an empty field is still
                                                        ' appended and the export continues, so the return
                                                        ' value depends only on whether the file gets
                                                        ' written.
                                                        TORTERIOTools.TORTERIOMessaging.MessageAdd("Invalid DocType (TitleBlock DwgName: '" & DocNameF & "'", "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.ExportCSV2", Nothing, 255, False, Nothing)
                                                        ExportCSV2 = False
                                                End Select
                                                ExpLine = ExpLine & StrDelim & DocTypeSheet & StrDelim & Delimiter
                                            Else
                                                ' The grid value is trimmed but not checked against
                                                ' the prefix table above.
                                                ExpLine = ExpLine & StrDelim & ListelementDocType.Trim & StrDelim & Delimiter
                                            End If

                                        Case "<Gueltig>".ToUpper

                                            ' Without a grid value for "202_Dokumentenstatus" the
                                            ' status defaults to the fixed text "gültig".
                                            Dim ListelementGueltig As String = getGridItem("202_Dokumentenstatus")
                                            If ListelementGueltig Is Nothing OrElse ListelementGueltig.Trim.Length = 0 Then
                                                ExpLine = ExpLine & StrDelim & "gültig" & StrDelim & Delimiter
                                            Else
                                                ExpLine = ExpLine & StrDelim & ListelementGueltig.Trim & StrDelim & Delimiter
                                            End If

                                        Case "<Geprueft>".ToUpper

                                            'Aufnahme aus Listeneintrag 203_Prozessstatus
                                            Dim ListelementProzessstatus As String = getGridItem("203_Prozessstatus")

                                            ' The grid entry "203_Prozessstatus" wins; only when
                                            ' it is Nothing or blank is the state inferred from
                                            ' the MRP-NR attribute.
                                            If ListelementProzessstatus Is Nothing OrElse ListelementProzessstatus.Trim.Length = 0 Then
                                                'Zweiter Versuch Feld MRP-NR (Bsp.: ABD080.16 geprüft; 9ABD102.14 intern geprüft; 5ABD120.14 extern geprüft; 0ABD002.07 RuI geprüft)
                                                Dim MRPNR As String = TORTERIOAcadConn.TORTERIOAcTools.BlockRefGetAttValue(DocTransaction, TitleBlockRef.AttributeCollection, "MRP-NR")
                                                ' Mid is 1-based, so this tests the second
                                                ' character; e.g. "98ABC" gives "8" and yields
                                                ' "geprüft", while any other second character, or a
                                                ' value shorter than two characters, yields
                                                ' "ungeprüft".
                                                If Not MRPNR Is Nothing AndAlso MRPNR.Length > 1 AndAlso Microsoft.VisualBasic.Mid(MRPNR, 2, 1) = "8" Then
                                                    ExpLine = ExpLine & StrDelim & "geprüft" & StrDelim & Delimiter
                                                Else
                                                    ExpLine = ExpLine & StrDelim & "ungeprüft" & StrDelim & Delimiter
                                                End If

                                            Else
                                                ExpLine = ExpLine & StrDelim & ListelementProzessstatus.Trim & StrDelim & Delimiter
                                            End If

                                        Case "<ProjNr>".ToUpper
                                            ' The MRP-NR value is written untrimmed.
                                            ExpLine = ExpLine & StrDelim & TORTERIOAcadConn.TORTERIOAcTools.BlockRefGetAttValue(DocTransaction, TitleBlockRef.AttributeCollection, "MRP-NR") & StrDelim & Delimiter

                                        Case "<DrawingNr>".ToUpper
                                            ExpLine = ExpLine & StrDelim & TORTERIOAcadConn.TORTERIOAcTools.BlockRefGetAttValue(DocTransaction, TitleBlockRef.AttributeCollection, "ZNR") & StrDelim & Delimiter

                                        Case "<RevNr>".ToUpper

                                            ' The AE attribute is used unless it is empty or "X"
                                            ' in either case; then getLastRevIndex derives the
                                            ' index from the title block's database within the
                                            ' same transaction.
                                            Dim LastRevIndex As String = TORTERIOAcadConn.TORTERIOAcTools.BlockRefGetAttValue(DocTransaction, TitleBlockRef.AttributeCollection, "AE")
                                            If LastRevIndex = "" OrElse LastRevIndex.ToUpper = "X" Then
                                                LastRevIndex = getLastRevIndex(TitleBlockRef.Database, DocTransaction)
                                            End If
                                            ExpLine = ExpLine & StrDelim & LastRevIndex & StrDelim & Delimiter

                                        Case "<BHG>".ToUpper
                                            'Neue Regel
                                            Dim ZNR As String = TORTERIOAcadConn.TORTERIOAcTools.BlockRefGetAttValue(DocTransaction, TitleBlockRef.AttributeCollection, "ZNR")
                                            ' Only the first character of ZNR is written, e.g.
                                            ' "H4711" gives "H"; an empty ZNR gives an empty
                                            ' field.
                                            ExpLine = ExpLine & StrDelim & Microsoft.VisualBasic.Left(ZNR, 1) & StrDelim & Delimiter

                                        ' The three Replace calls remove ".DWG", ".Dwg" and ".dwg"
                                        ' anywhere in the file name, not only at its end, while
                                        ' other casings stay; e.g. "C:\Proj\AUP-001.dwg" becomes
                                        ' "\AUP-001.PDF".
                                        Case "<FileNamePDF_Short_Ext_LeadingBackslash>".ToUpper
                                            'Neu 05.02.2020
                                            ExpLine = ExpLine & StrDelim & "\" & IO.Path.GetFileName(ThisDrawing.Name).Replace(".DWG", "").Replace(".Dwg", "").Replace(".dwg", "") & ".PDF" & StrDelim & Delimiter

                                        ' Same derivation without a leading separator, e.g.
                                        ' "AUP-001.PDF".
                                        Case "<FileNamePDF_Short_Ext>".ToUpper
                                            'Neu 05.02.2020
                                            ExpLine = ExpLine & StrDelim & IO.Path.GetFileName(ThisDrawing.Name).Replace(".DWG", "").Replace(".Dwg", "").Replace(".dwg", "") & ".PDF" & StrDelim & Delimiter

                                        ' Same derivation with a forward slash in front, e.g.
                                        ' "/AUP-001.PDF".
                                        Case "<FileNamePDF_Short_Ext_LeadingSlash>".ToUpper
                                            'Neu 05.02.2020
                                            ExpLine = ExpLine & StrDelim & "/" & IO.Path.GetFileName(ThisDrawing.Name).Replace(".DWG", "").Replace(".Dwg", "").Replace(".dwg", "") & ".PDF" & StrDelim & Delimiter


                                        Case "<PlantCode>".ToUpper
                                            ExpLine = ExpLine & StrDelim & TORTERIOAcadConn.TORTERIOAcTools.BlockRefGetAttValue(DocTransaction, TitleBlockRef.AttributeCollection, "ANLCODE") & StrDelim & Delimiter

                                        Case "<Beschreibung>".ToUpper

                                            ' The branch follows DocTypeF from the drawing name,
                                            ' not the <DocType> result, so a type chosen in the
                                            ' property grid does not change the description.
                                            If DocTypeF = "KTP" Then

                                                Dim Trennzeichen As String = "/"
                                                Dim BeschreibungKTP As String = ""

                                                ' Texts are gathered by getC00TextObjs with the same
                                                ' wildcard pattern the tag placeholders use, but
                                                ' with True instead of False as second argument.
                                                Dim AllCascadingTexts As Teigha.DatabaseServices.ObjectIdCollection = ELVONIAAttributeTranslate.getC00TextObjs("*X_EDM_TXT_____*", True)

                                                If Not AllCascadingTexts Is Nothing Then
                                                    If AllCascadingTexts.Count > 0 Then

                                                        For Each TextObjID As ObjectId In AllCascadingTexts

                                                            Dim CascadeTextObj As Teigha.DatabaseServices.DBText = TORTERIOAcadConn.TORTERIOAcTools.getObjectByObjectID(DocTransaction, TextObjID, OpenMode.ForRead)

                                                            ' Mid from position 8 drops the first seven
                                                            ' characters of each trimmed text; e.g.
                                                            ' "1234567Nord" and "1234567Süd" end up as
                                                            ' "Nord/Süd" once the last separator is cut off.
                                                            Dim BezStr As String = Mid(CascadeTextObj.TextString.Trim, 8)
                                                            BeschreibungKTP = BeschreibungKTP & BezStr & Trennzeichen
                                                        Next
                                                        'Nach letztem Trennzeichen abschneiden
                                                        BeschreibungKTP = Microsoft.VisualBasic.Left(BeschreibungKTP, BeschreibungKTP.Length - Trennzeichen.Length)
                                                    End If
                                                End If
                                                'Max. 190 Zeichen
                                                If BeschreibungKTP.Length > 190 Then
                                                    ' The limit applies to the joined text; a
                                                    ' 200-character join is logged and cut to its first
                                                    ' 190 characters, which can split one part in the
                                                    ' middle.
                                                    TORTERIOTools.TORTERIOMessaging.MessageAdd(SymbolicaAcad.Symbolica_UiMain.getResStr("Feld Beschreibung überschreitet die erlaubte Länge von 190 Zeichen, wurde abgeschnitten"), "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.ExportCSV2", Nothing, 0 + 32 + 128, False, Nothing)
                                                    BeschreibungKTP = Microsoft.VisualBasic.Left(BeschreibungKTP, 190)
                                                End If
                                                ExpLine = ExpLine & StrDelim & BeschreibungKTP & StrDelim & Delimiter
                                            ElseIf DocTypeF = "KAS" OrElse DocTypeF = "KTS" Then
                                                'Bei KAS und KTS Tagnummer als Dokumentname verwenden
                                                Dim ZNR As String = TORTERIOAcadConn.TORTERIOAcTools.BlockRefGetAttValue(DocTransaction, TitleBlockRef.AttributeCollection, "ZNR").ToUpper
                                                ' A blank ZNR still produces an empty field, so
                                                ' later columns keep their positions.
                                                If ZNR.Trim.Length > 0 Then
                                                    ExpLine = ExpLine & StrDelim & ZNR.Trim & StrDelim & Delimiter
                                                Else
                                                    ExpLine = ExpLine & StrDelim & StrDelim & Delimiter
                                                End If
                                            Else
                                                ' All other document types read the attribute named
                                                ' "AUSFUEHRUNGSQUALITAET", because the tag name is
                                                ' upper-cased before the lookup.
                                                ExpLine = ExpLine & StrDelim & TORTERIOAcadConn.TORTERIOAcTools.BlockRefGetAttValue(DocTransaction, TitleBlockRef.AttributeCollection, "AusfuehrungsQualitaet".ToUpper) & StrDelim & Delimiter
                                            End If


                                        ' Builds a "!"-separated list of the names found after
                                        ' "RUFNAME:" in the translated attribute strings, prefixed
                                        ' by the ISO tag when the drawing name starts with "ISO".
                                        Case "<TagsV01>".ToUpper

                                            Dim Beschr As String = ""
                                            If TORTERIOAcadConn.TORTERIOAcTools.BlockRefGetAttValue(DocTransaction, TitleBlockRef.AttributeCollection, "BEZEICHNUNG").Trim.StartsWith("ISO") Then
                                                ' Example: BEZEICHNUNG "ISO 4711 Leitung" gives
                                                ' "4711 Leitung" from position 4 after trimming,
                                                ' which is cut at the first space to "4711", so
                                                ' Beschr starts as ":4711::".
                                                Dim Beabs As String = Mid(TORTERIOAcadConn.TORTERIOAcTools.BlockRefGetAttValue(DocTransaction, TitleBlockRef.AttributeCollection, "BEZEICHNUNG"), 4).Trim
                                                If Beabs.IndexOf(" ") > 0 Then
                                                    Beabs = Microsoft.VisualBasic.Left(Beabs, Beabs.IndexOf(" ")).Trim
                                                End If
                                                'Ausnahme ISO = <ISOTag>::
                                                Beschr = ":" & Beabs & "::"
                                            End If

                                            Dim TranslationBlocks As Teigha.DatabaseServices.ObjectIdCollection = ELVONIAAttributeTranslate.getC00Blocks()
                                            Dim TranslationTextObjs As Teigha.DatabaseServices.ObjectIdCollection = ELVONIAAttributeTranslate.getC00TextObjs("*X_EDM_TXT_____*", False)

                                            Dim Position As Point3d = New Point3d((CType(PG_DwgProps.SelectedObject, DwgProps).LastExtentsLL(ThisDrawing.Database)(0)), (CType(PG_DwgProps.SelectedObject, DwgProps).LastExtentsLL(ThisDrawing.Database)(1)), 0)

                                            ' getTranslatedAttStringsCOO_V01 turns both
                                            ' collections into one text block, which is read line
                                            ' by line below.
                                            Dim StringResults As String = ELVONIAAttributeTranslate.getTranslatedAttStringsCOO_V01(TranslationBlocks, TranslationTextObjs)

                                            Dim VarStrings() As String = Split(StringResults, vbNewLine)

                                            For Each s As String In VarStrings

                                                If s.Contains("RUFNAME:") Then
                                                    ' IndexOf is 0-based and Mid is 1-based, so adding 9
                                                    ' skips exactly the eight characters of "RUFNAME:";
                                                    ' e.g. "X RUFNAME:P-101;A" gives "P-101;A", which is
                                                    ' then cut at ";" to "P-101".
                                                    Dim RuFN As String = Mid(s, s.IndexOf("RUFNAME:") + 9)
                                                    If RuFN.Contains(";") Then
                                                        RuFN = Microsoft.VisualBasic.Left(RuFN, RuFN.IndexOf(";"))
                                                    End If

                                                    ' Blank names are skipped so that no empty entries
                                                    ' appear between "!" separators.
                                                    If RuFN.Trim.Length > 0 Then
                                                        Beschr = Beschr & RuFN.Trim & "!"
                                                    End If
                                                    Debug.Print("")
                                                End If
                                            Next

                                            ' A loop rather than a single cut, so every trailing
                                            ' "!" is removed; for an ISO drawing without names the
                                            ' field stays ":4711::".
                                            While Beschr.EndsWith("!")
                                                'Abschneiden des letzten "!"
                                                Beschr = Microsoft.VisualBasic.Left(Beschr, Beschr.Length - 1)
                                            End While

                                            ExpLine = ExpLine & StrDelim & Beschr & StrDelim & Delimiter

                                            Debug.Print("")

                                        Case "<TagsV02>".ToUpper

                                            'Logik: die Attribute sollen nicht bei der Übersetzung, sondern beim Einzelformatierung
                                            'formatiert werden. Um zu verhindern, das die Attribute über Tooltip geprüft werden, wandeln wir 
                                            'daher hier alle BLOCKREFS in COO_AttributeTranslateBlock um.
                                            Dim BlockrefIDs As Teigha.DatabaseServices.ObjectIdCollection = explodeBlockRefs(ThisDrawing, False)
                                            ' The block references returned by explodeBlockRefs
                                            ' are erased after this Try whether or not it threw,
                                            ' because the inner Catch reports every exception.
                                            ' Their erasure is made permanent by the Commit at the
                                            ' end of the function.
                                            Try

                                                Dim TranslationBlocks As Teigha.DatabaseServices.ObjectIdCollection = ELVONIAAttributeTranslate.getC00Blocks()
                                                Dim TranslationTextObjs As Teigha.DatabaseServices.ObjectIdCollection = ELVONIAAttributeTranslate.getC00TextObjs("*X_EDM_TXT_____*", False)
                                                Dim Position As Point3d = New Point3d((CType(PG_DwgProps.SelectedObject, DwgProps).LastExtentsLL(ThisDrawing.Database)(0)), (CType(PG_DwgProps.SelectedObject, DwgProps).LastExtentsLL(ThisDrawing.Database)(1)), 0)
                                                ' Returns a Collection of TranslationItem objects
                                                ' for the loop below; Nothing or an empty collection
                                                ' sends control to the fallback that uses only
                                                ' title-block values.
                                                Dim TranslationResults As Collection = ELVONIAAttributeTranslate.getTranslatedObjectsCOO_V02(TranslationBlocks, TranslationTextObjs)

                                                ' TaggingString is the "!"-separated result. TagRef
                                                ' holds the title-block TAGNR for ISO and HKI
                                                ' drawings. TagRefStamm is the stem passed to
                                                ' getCSVData, which for HPE drawings comes from the
                                                ' drawing name instead.
                                                Dim TaggingString As String = ""
                                                Dim TagRefStamm As String = ""
                                                Dim TagRef As String = ""
                                                Dim IsHKIorISO As Boolean = False
                                                Dim HKNUMCol As New Collection
                                                'Für ISO und HKI relevanten TagRef abweichend vom normalen Verfahren aufnehmen 
                                                Dim BezeichnungBRKey As String = TORTERIOAcadConn.TORTERIOAcTools.BlockRefGetAttValue(DocTransaction, TitleBlockRef.AttributeCollection, "BEZEICHNUNG")
                                                ' ISO and HKI drawings use TAGNR for both TagRef and
                                                ' TagRefStamm.
                                                If BezeichnungBRKey.Trim.StartsWith("ISO") Then
                                                    IsHKIorISO = True
                                                    'TagRef aufnehmen
                                                    Dim StrProp As String = TORTERIOAcadConn.TORTERIOAcTools.BlockRefGetAttValue(DocTransaction, TitleBlockRef.AttributeCollection, "TAGNR")
                                                    TagRef = StrProp.Trim
                                                    TagRefStamm = StrProp.Trim
                                                End If

                                                If BezeichnungBRKey.Trim.StartsWith("HKI") Then
                                                    IsHKIorISO = True
                                                    'TagRef aufnehmen
                                                    Dim StrProp As String = TORTERIOAcadConn.TORTERIOAcTools.BlockRefGetAttValue(DocTransaction, TitleBlockRef.AttributeCollection, "TAGNR")
                                                    TagRef = StrProp.Trim
                                                    TagRefStamm = StrProp.Trim

                                                    ' Reads HKNUM01 to HKNUM05 in order and stops at the
                                                    ' first blank one, so values after a gap are
                                                    ' ignored; e.g. HKNUM01 "A", HKNUM02 "", HKNUM03 "C"
                                                    ' collects only "A".
                                                    Dim zn As Integer = 1
                                                    Do
                                                        Dim HKNUM_KEY As String = "HKNUM0" & zn.ToString

                                                        Dim HKNUMItem As String = TORTERIOAcadConn.TORTERIOAcTools.BlockRefGetAttValue(DocTransaction, TitleBlockRef.AttributeCollection, HKNUM_KEY).Trim
                                                        If Not String.IsNullOrEmpty(HKNUMItem) Then
                                                            HKNUMCol.Add(HKNUMItem)
                                                        Else
                                                            Exit Do
                                                        End If
                                                        zn = zn + 1
                                                    Loop While zn <= 5
                                                End If

                                                ' For HPE the stem is the drawing name after its
                                                ' first three characters, up to the first space,
                                                ' e.g. "HPE 4711 Pumpe" gives "4711"; TagRef stays
                                                ' empty.
                                                If BezeichnungBRKey.Trim.StartsWith("HPE") Then
                                                    'Abgleich des TagNrStammes
                                                    Dim Beabs As String = Mid(TORTERIOAcadConn.TORTERIOAcTools.BlockRefGetAttValue(DocTransaction, TitleBlockRef.AttributeCollection, "BEZEICHNUNG"), 4).Trim
                                                    If Beabs.IndexOf(" ") > 0 Then
                                                        Beabs = Microsoft.VisualBasic.Left(Beabs, Beabs.IndexOf(" ")).Trim
                                                    End If
                                                    TagRefStamm = Beabs.Trim
                                                End If

                                                If Not TranslationResults Is Nothing AndAlso TranslationResults.Count > 0 Then
                                                    For Each TranslatetItem As ELVONIAAttributeTranslate.TranslationItem In TranslationResults
                                                        'Fallunterscheidung: HKI und ISO - da kann es mehrere Einträge geben, für die nur identische SAPGUID übernommen werden soll --> kein Abgleich statt dessen aus grd. Attrtag setzen
                                                        Dim TranslationDone As Boolean = False
                                                        ' When an ISO or HKI TAGNR is known, title-block
                                                        ' items with a non-blank GUID attribute skip the
                                                        ' database lookup. TaggingString is assigned here,
                                                        ' not appended to, so entries collected earlier in
                                                        ' the loop are replaced.
                                                        If TranslatetItem.pIsTitleBlock AndAlso TranslatetItem.pAtt_SAPGUID_ELVONIA.Trim.Length > 0 AndAlso TagRef.Trim.Length > 0 Then
                                                            'Nur für Titelblöcke
                                                            Dim BezeichnungBR As String = TORTERIOAcadConn.TORTERIOAcTools.BlockRefGetAttValue(DocTransaction, TitleBlockRef.AttributeCollection, "BEZEICHNUNG")
                                                            If BezeichnungBR.ToUpper.StartsWith("ISO") Then
                                                                TaggingString = TagRef & ":::" & "!"
                                                                TranslationDone = True
                                                            ElseIf BezeichnungBR.ToUpper.StartsWith("HKI") Then
                                                                'ISO und HKI NUR die SAP-GUID aufnehmen
                                                                TaggingString = TagRef & ":::" & "!"
                                                                ' Example: TAGNR "T1" with HKNUM values "A" and "B"
                                                                ' yields "T1:::!A:::!B:::!".
                                                                If Not HKNUMCol Is Nothing AndAlso HKNUMCol.Count > 0 Then
                                                                    For Each HKNUM As String In HKNUMCol
                                                                        TaggingString = TaggingString & HKNUM & ":::" & "!"
                                                                    Next

                                                                End If
                                                                TranslationDone = True
                                                            End If
                                                        End If

                                                        If Not TranslationDone Then

                                                            ' getCSVData is used only after getDbTranslation
                                                            ' returns True; items without a database match add
                                                            ' nothing.
                                                            If getDbTranslation(TranslatetItem, True) = True Then

                                                                'Bedingung: Kein Tagging bei 015_Ortskoordinate
                                                                Dim Tagging As String = ""

                                                                ' Only title-block items receive the stem; every
                                                                ' other item is formatted with an empty stem.
                                                                If TagRefStamm.Length > 0 AndAlso TranslatetItem.pIsTitleBlock Then
                                                                    Tagging = TranslatetItem.getCSVData(TagRefStamm)
                                                                Else
                                                                    Tagging = TranslatetItem.getCSVData("")
                                                                End If

                                                                ' An entry made only of ":", "!" and spaces carries
                                                                ' no data and is skipped. The separator check keeps
                                                                ' exactly one "!" between entries.
                                                                If Tagging.Replace(":", "").Replace("!", "").Trim.Length > 0 Then
                                                                    If TaggingString.Length > 0 Then
                                                                        If Not TaggingString.EndsWith("!") Then
                                                                            TaggingString = TaggingString & "!"
                                                                        End If
                                                                    End If
                                                                    TaggingString = TaggingString & Tagging & "!"
                                                                End If
                                                            End If

                                                        End If

                                                    Next

                                                ElseIf Not TagRefStamm.Trim.Length = 0 Then
                                                    ' Without translation results, ISO and HKI drawings
                                                    ' fall back to TAGNR alone; HKNUM values are not
                                                    ' added in this branch.
                                                    If IsHKIorISO Then
                                                        TaggingString = TaggingString & TagRef & ":::" & "!"
                                                    Else
                                                        Dim TranslationItem As New ELVONIAAttributeTranslate.TranslationItem(DocTransaction, TagRefStamm)
                                                        Dim TranslationTagRefTR As New ELVONIAAttributeTranslate.TranslationItem(DocTransaction, TagRef)

                                                        ' The stem is tried first and TagRef second; in the
                                                        ' second case the TagRef text in the result is
                                                        ' replaced by the stem, so the output carries the
                                                        ' stem either way.
                                                        If getDbTranslation(TranslationItem, True) = True Then

                                                            Dim Tagging As String = TranslationItem.getCSVData(TagRefStamm)

                                                            ' Unlike the test in the loop above, this one
                                                            ' removes only ":", so an entry made only of "!"
                                                            ' characters counts as data.
                                                            If Tagging.Replace(":", "").Trim.Length > 0 Then
                                                                If TaggingString.Length > 0 Then
                                                                    If Not TaggingString.EndsWith("!") Then
                                                                        TaggingString = TaggingString & "!"
                                                                    End If
                                                                End If
                                                                TaggingString = TaggingString & Tagging & "!"
                                                            End If
                                                        ElseIf getDbTranslation(TranslationTagRefTR, True) = True Then
                                                            Dim Tagging As String = TranslationTagRefTR.getCSVData(TagRef)
                                                            ' Only the first matching branch runs. A failure
                                                            ' anywhere in this Try is reported by the Catch,
                                                            ' which writes <TagsV02> as an empty field, so
                                                            ' every later field keeps its column.
                                                            Tagging = Tagging.Replace(TagRef, TagRefStamm)

                                                            If Tagging.Replace(":", "").Trim.Length > 0 Then
                                                                If TaggingString.Length > 0 Then
                                                                    If Not TaggingString.EndsWith("!") Then
                                                                        TaggingString = TaggingString & "!"
                                                                    End If
                                                                End If
                                                                TaggingString = TaggingString & Tagging & "!"
                                                            End If
                                                        End If
                                                    End If
                                                End If

                                                ' Example: "T1:::!A:::!" becomes "T1:::!A:::".
                                                While TaggingString.EndsWith("!")
                                                    'Abschneiden des letzten "!"
                                                    TaggingString = Microsoft.VisualBasic.Left(TaggingString, TaggingString.Length - 1)
                                                End While

                                                ExpLine = ExpLine & StrDelim & TaggingString & StrDelim & Delimiter

                                            Catch ex As System.Exception
                                                TORTERIOTools.TORTERIOMessaging.MessageAdd(SymbolicaAcad.Symbolica_UiMain.getResStr("Error creating CSV-File"), "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.ExportCSV2", ex, 255, False, Nothing)
                                                ExpLine = ExpLine & StrDelim & StrDelim & Delimiter

                                            End Try

                                            'Kill all BlockRefs
                                            If Not BlockrefIDs Is Nothing Then
                                                If BlockrefIDs.Count > 0 Then

                                                    For Each CurrID As ObjectId In BlockrefIDs
                                                        ' Each returned ID is opened for write in the
                                                        ' document transaction and erased. If an exception
                                                        ' later reaches the outer Catch, the Commit is
                                                        ' skipped and disposing the transaction discards
                                                        ' these erasures.
                                                        Dim CurrObj As Teigha.DatabaseServices.DBObject = TORTERIOAcadConn.TORTERIOAcTools.getObjectByObjectID(DocTransaction, CurrID, OpenMode.ForWrite)
                                                        CurrObj.Erase()
                                                    Next
                                                End If
                                            End If

                                    End Select
                                Else
                                    ' Literal elements are copied trimmed and without StrDelim,
                                    ' e.g. the element " Symbolica " adds "Symbolica;".
                                    ExpLine = ExpLine & SpLE & Delimiter
                                End If

                            Else
                                'Leere Felder ;;
                                ExpLine = ExpLine & Delimiter
                            End If

                        Next

                        'Letzter Feldtrenner abschneiden
                        While ExpLine.EndsWith(Delimiter)
                            'Abschneiden des letzten ";"
                            ExpLine = Microsoft.VisualBasic.Left(ExpLine, ExpLine.Length - 1)
                        End While

                        ' The loop above removes every trailing ";", including those of empty
                        ' trailing elements, so "A;B;;" becomes "A;B"; a record made only of empty
                        ' fields ends up empty and no file is written.
                        If ExpLine.Length > 0 Then
                            ' The last four characters of the drawing path are replaced, e.g.
                            ' "C:\Proj\AUP-001.dwg" gives "C:\Proj\AUP-001Symbolica.csv".
                            Dim FullExportFilename As String = Microsoft.VisualBasic.Left(ThisDrawing.Name, ThisDrawing.Name.Length - 4) & "Symbolica.csv"
                            ' Deleting first, together with append False below, leaves exactly one
                            ' header and one record after each run.
                            If My.Computer.FileSystem.FileExists(FullExportFilename) Then
                                My.Computer.FileSystem.DeleteFile(FullExportFilename)
                            End If

                            ' The header always has these sixteen column names and does not follow
                            ' the syntax file, so values sit under the right names only when the
                            ' syntax file lists its elements in this order.
                            Dim Header As String = "Filename" & Delimiter & "Dokumentenname" & Delimiter & "Dokumentenart" & Delimiter & "Anlagencode" & Delimiter & "Projektnummer" & Delimiter & "Zeichnungsnummer" & Delimiter & "Änderungsnummer" & Delimiter & "Bauhauptgruppe" & Delimiter &
                                           "Beschreibung" & Delimiter & "Enthaltene Tags" & Delimiter & "Dokumentstatus" & Delimiter & "Prozessstatus" & Delimiter & "Geheimhaltungsstatus" & Delimiter & "Fremdsystem" & Delimiter & "Schlüssel in Fremdsystem" & Delimiter & "Instanz"

                            ' CSVEncoding decides the byte encoding; header and record are
                            ' separated by vbNewLine, and no line break follows the record.
                            My.Computer.FileSystem.WriteAllText(FullExportFilename, Header & vbNewLine & ExpLine, False, CSVEncoding)

                            ' The result comes from checking the file on disk, because
                            ' WriteAllText returns no value.
                            ExportCSV2 = My.Computer.FileSystem.FileExists(FullExportFilename)
                        End If
                    End If

                Else
                    ' Reached when the syntax file is blank, holds only whitespace or contains no
                    ' ";".
                    TORTERIOTools.TORTERIOMessaging.MessageAdd(SymbolicaAcad.Symbolica_UiMain.getResStr("ExportSyntaxFile seems to be empty"), "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.ExportCSV2", Nothing, 255, False, Nothing)
                End If
            Else
                TORTERIOTools.TORTERIOMessaging.MessageAdd(SymbolicaAcad.Symbolica_UiMain.getResStr("ExportSyntaxFile does not exist"), "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.ExportCSV2", Nothing, 255, False, Nothing)
            End If

            ' Commit runs on every path that gets here, including those that wrote no file, so
            ' erasures made for <TagsV02> persist even when the record ends up empty.
            If Not DocTransaction Is Nothing Then DocTransaction.Commit()

        Catch ex As System.Exception
            ' The Commit above is skipped on this path, so any changes made in the transaction are
            ' discarded when the Finally disposes it.
            TORTERIOTools.TORTERIOMessaging.MessageAdd(SymbolicaAcad.Symbolica_UiMain.getResStr("Error creating CSV-File"), "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.ExportCSV2", ex, 255, False, Nothing)
        Finally

            If Not DocTransaction Is Nothing Then
                ' Disposing a transaction that was not committed aborts it, which rolls back its
                ' changes.
                DocTransaction.Dispose()
                DocTransaction = Nothing
            End If

        End Try

    End Function
#End Region

End Class
