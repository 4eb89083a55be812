' Prepares a drawing and its data for export. DwgProps builds a property grid from the CSV config
' files of one folder and caches the last extents, paper format and scale of an export. Three
' loaders fill a "TranslationTable" DataSet from SQLite or OLE DB and return it only when it has
' rows. The drawing edits map SHX text styles to TrueType faces, fold text width factors into
' heights, and explode attribute-less blocks that contain text into model space. Each drawing edit
' runs in its own transaction, commits only when no exception escapes, and reports errors through
' TORTERIOMessaging instead of throwing.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Imports TORTERIO.TORTERIOTools.TORTERIOTypeDescriptor
Imports TORTERIO.TORTERIOTools.TORTERIOStringLib

Imports TORTERIO.Interfaces.BatchJobControl

Imports TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain

Imports Teigha.Runtime
Imports Teigha.Colors
Imports Teigha.Geometry
Imports Teigha.DatabaseServices
Imports Teigha.GraphicsInterface
Imports TORTERIO.TORTERIOAcadConn
Imports TORTERIO.TORTERIOAcadConn.TORTERIOAcTools

Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput

Partial Public Class UC_SymbolicaELVONIAExport
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Property bag for the grid: its dynamic properties come from config lines, and its public
    ''' Last* fields carry values of the previous export between calls.
    ''' </summary>
    Private Class DwgProps
        Inherits TORTERIOTypeDesc
        ''' <summary>
        ''' Config lines keyed by CfgLine.PropName, or Nothing after a failed read; SelListConverter
        ''' looks rows up by this key.
        ''' </summary>
        Private pCfgLineColl As Microsoft.VisualBasic.Collection
        ''' <summary>
        ''' One grid row per config file of the folder, named after the file; rows with a pick list
        ''' offer it as a drop-down. A folder that cannot be read leaves isInitialized False.
        ''' </summary>
        Friend Sub New(ByVal CfgFullDirName As String)
            ' Properties added before an exception stay on the descriptor even though the
            ' collection is dropped, so the grid may show rows while isInitialized is False.
            Try
                pCfgLineColl = getConfigFiles(CfgFullDirName)
                For Each Line As CfgLine In pCfgLineColl
                    ' Property name and display name are both PropName, which SelListConverter
                    ' relies on to find the line again; rows without a SelList get no converter
                    ' and accept free text.
                    Me.AddProperty(Line.PropName, Line.PropName, GetType(String), Line.PropDesc, Line.PropValue, "", Nothing,
                                   If(Line.SelList Is Nothing, Nothing, GetType(SelListConverter)), False)
                Next
            Catch exp As System.Exception
                pCfgLineColl = Nothing
            End Try
        End Sub
        ''' <summary>
        ''' Offers the pick list of the row's config line in the grid.
        ''' </summary>
        Private Class SelListConverter
            Inherits System.ComponentModel.StringConverter
            ''' <summary>
            ''' Returning True makes the grid show the list as a drop-down;
            ''' GetStandardValuesExclusive is not overridden, so the StringConverter default still
            ''' lets the user type a value outside the list.
            ''' </summary>
            Public Overrides Function GetStandardValuesSupported(context As System.ComponentModel.ITypeDescriptorContext) As Boolean
                Return True
            End Function
            Public Overrides Function GetStandardValues(context As System.ComponentModel.ITypeDescriptorContext) As StandardValuesCollection
                ' Uses the grid's property name as the Collection key; context.Instance must be
                ' the DwgProps that owns the row, otherwise the cast throws.
                Return New StandardValuesCollection(CType(CType(context.Instance, DwgProps).CfgLineColl(context.PropertyDescriptor.Name), CfgLine).SelList)
            End Function
        End Class
        Friend ReadOnly Property CfgLineColl() As Microsoft.VisualBasic.Collection
            Get
                Return pCfgLineColl
            End Get
        End Property
        Friend ReadOnly Property isInitialized As Boolean
            Get
                ' An empty folder (no CSV files) also counts as not initialized, not only a failed
                ' read.
                Return Me.CfgLineColl IsNot Nothing AndAlso Me.CfgLineColl.Count > 0
            End Get
        End Property
        ''' <summary>
        ''' Builds one CfgLine per file; exceptions are not caught here and reach the constructor's
        ''' handler.
        ''' </summary>
        Private Function getConfigFiles(ByVal CfgFullDirName As String) As Microsoft.VisualBasic.Collection
            Dim CollResult As New Microsoft.VisualBasic.Collection

            ' Only *.csv files directly in the folder are read; subfolders are ignored.
            For Each fileName As String In My.Computer.FileSystem.GetFiles(CfgFullDirName, FileIO.SearchOption.SearchTopLevelOnly, "*.csv")
                ' The DwgProps passes itself so the line can refer back to its owner.
                Dim NextCfgLine As New CfgLine(Me, fileName)
                ' Collection keys compare without regard to case; a second line with the same
                ' PropName makes Add throw, and the constructor then discards the whole set.
                CollResult.Add(NextCfgLine, NextCfgLine.PropName)
            Next
            Return CollResult
        End Function
        ''' <summary>
        ''' Cached extents as lower-left x, y then upper-right x, y (indices 0..3, as read by
        ''' LastExtentsLL/UR); Nothing or empty means not yet fetched.
        ''' </summary>
        Public LastDwgExtents As Double()
        Public LastPaperFormatName As String
        Public LastMassstabStr As String
        Public LastCOOTextLayer As String
        Public LastScaleToPixel As Double
        Public LastPlotSizePixel As Double()
        ''' <summary>
        ''' Parses a scale string "a:b" into |b / a|, or -1 when it is missing or invalid. For
        ''' example, "1:50" gives 50 / 1 = 50, and "2:1" gives 0.5.
        ''' </summary>
        Friend ReadOnly Property LastMassStab As Double
            Get
                Dim Result As Double = -1
                ' Val reads only the leading number, so "0:5" or ":50" fail here with -1 before
                ' splitting; the colon must also not be the first character.
                If Me.LastMassstabStr IsNot Nothing _
                       AndAlso Me.LastMassstabStr.Length > 0 _
                       AndAlso (Val(Me.LastMassstabStr) > 0 _
                                AndAlso Me.LastMassstabStr.IndexOf(":") > 0) Then
                    Dim SplitValues As String() = Me.LastMassstabStr.Split(":"c)
                    Try
                        ' Parts after a second colon are ignored. A non-numeric or empty part, as
                        ' in "1:", makes CDbl throw and is reported. A zero numerator such as
                        ' "1:0" gives 0 and leaves -1. A zero divisor gives infinity or NaN rather
                        ' than an exception; infinity passes the > 0 test, while NaN leaves -1.
                        Dim TmpResult As Double = Math.Abs(CDbl(SplitValues(1)) / CDbl(SplitValues(0)))
                        If TmpResult > 0 Then
                            Result = TmpResult
                        End If
                    Catch exp As System.Exception
                        TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Error in calculating drawing-scale to plot-scale, value '" & Me.LastMassstabStr & "' seems to be invalid",
                                           "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.DwgProps.LastMassStab",
                                           exp, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.ExceptionError,
                                           False, Nothing)
                    End Try
                End If
                Return Result
            End Get
        End Property
        ''' <summary>
        ''' Fetches the extents only on first use and reuses the cache afterwards, even if the
        ''' drawing changed, until LastDwgExtents is cleared; returns a new two-element array of the
        ''' lower-left corner.
        ''' </summary>
        Friend Function LastExtentsLL(ByRef AcadDocDB As Database) As Double()
            If Me.LastDwgExtents Is Nothing OrElse Me.LastDwgExtents.GetLength(0) = 0 Then
                Me.LastDwgExtents = TORTERIOAcTools.getExtents(AcadDocDB, False)
            End If
            Return New Double() {Me.LastDwgExtents(0), Me.LastDwgExtents(1)}
        End Function
        ''' <summary>
        ''' Same lazy cache as LastExtentsLL, returning the upper-right corner from indices 2 and 3.
        ''' </summary>
        Friend Function LastExtentsUR(ByRef AcadDocDB As Database) As Double()
            If Me.LastDwgExtents Is Nothing OrElse Me.LastDwgExtents.GetLength(0) = 0 Then
                Me.LastDwgExtents = TORTERIOAcTools.getExtents(AcadDocDB, False)
            End If
            Return New Double() {Me.LastDwgExtents(2), Me.LastDwgExtents(3)}
        End Function


    End Class
    Partial Private Class CfgLine
        ''' <summary>
        ''' Back-reference to the DwgProps that created this line.
        ''' </summary>
        Private pParentDwgProps As DwgProps

    End Class

    ''' <summary>
    ''' Opens the SQLite file, fills table "TranslationTable" with the given SQL and returns the
    ''' DataSet only when that table has rows. It returns Nothing both on an exception and on zero
    ''' rows, and each case is reported once. SQLiteDbName is passed ByRef but is not changed.
    ''' </summary>
    Public Function getDbTranslationDataSetR1_SQLite(ByRef SQLiteDbName As String, ByVal SqlStr As String) As DataSet
        Dim Result As DataSet = Nothing
        Dim AcFileName As String = SQLiteDbName
        Dim ConnStr As String = TORTERIO.TORTERIOTools.ISHDBConnTools.SQLiteFileToOLEConnectionString(AcFileName)
        Dim DbConn As System.Data.SQLite.SQLiteConnection = Nothing
        Dim DbDataSet As DataSet = Nothing
        ' -1 means the row count was never read; together with IsFailed it tells the Finally block
        ' which outcome happened.
        Dim DsRowCount As Integer = -1
        Dim IsFailed As Boolean = False
        Try
            DbConn = New System.Data.SQLite.SQLiteConnection(ConnStr)
            DbConn.Open()
            DbDataSet = New DataSet("TagDB")
            '' do fill from SQLString
            TORTERIOTools.ISHDBConnTools.DSFillFromSqlStr(DbConn, DbDataSet, SqlStr, "TranslationTable", True)
            ' If the fill created no table of that name, the indexer yields Nothing and this line
            ' throws into the Catch path.
            DsRowCount = DbDataSet.Tables("TranslationTable").Rows.Count
            If DsRowCount > 0 Then
                Result = DbDataSet
            End If
        Catch exp As System.Exception
            TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd(getResStr("Tag-Translation DB '" & AcFileName & "' could not be opened/accessed"),
                                                 "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.getDbTranslationDataSet_SQLite",
                                                 exp,
                                                 TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.ExceptionError,
                                                 False, Nothing)
            ' Drops a partly filled DataSet so no half-loaded result is returned.
            If DbDataSet IsNot Nothing Then
                DbDataSet.Dispose()
                DbDataSet = Nothing
            End If

            IsFailed = True
        Finally
            If DbConn IsNot Nothing Then
                ' The connection is closed on every path, including success, because the returned
                ' DataSet is a disconnected copy.
                DbConn.Close()
                DbConn.Dispose()
                DbConn = Nothing
            End If
            ' Reports the empty-result case only when no exception occurred, so a failure produces
            ' one message, not two.
            If Not IsFailed _
                AndAlso (DsRowCount <= 0) Then
                TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd(getResStr("Tag-Translation DB '" & AcFileName & "' could not be opened/accessed"),
                                                     "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.getDbTranslationDataSet_SQLite",
                                                     Nothing,
                                                     TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.ExceptionError,
                                                     False, Nothing)

            End If
        End Try
        Return Result
    End Function
    ''' <summary>
    ''' Same flow as getDbTranslationDataSetR1_SQLite, but the query comes from the My.Settings R2
    ''' SQLite query string instead of a parameter.
    ''' </summary>
    Private Function getDbTranslationDataSetR2_SQLite(ByRef SQLiteDbName As String) As DataSet
        Dim Result As DataSet = Nothing
        Dim AcFileName As String = SQLiteDbName
        Dim ConnStr As String = TORTERIO.TORTERIOTools.ISHDBConnTools.SQLiteFileToOLEConnectionString(AcFileName)
        Dim DbConn As System.Data.SQLite.SQLiteConnection = Nothing
        Dim DbDataSet As DataSet = Nothing
        Dim DsRowCount As Integer = -1
        Dim IsFailed As Boolean = False
        Try
            DbConn = New System.Data.SQLite.SQLiteConnection(ConnStr)
            DbConn.Open()
            DbDataSet = New DataSet("TagDB")
            '' do fill from SQLString
            TORTERIOTools.ISHDBConnTools.DSFillFromSqlStr(DbConn, DbDataSet, My.Settings.OMVspec_TagDbConnect_R2QueryStr_SQLite, "TranslationTable", True)
            DsRowCount = DbDataSet.Tables("TranslationTable").Rows.Count
            If DsRowCount > 0 Then
                Result = DbDataSet
            End If
        Catch exp As System.Exception
            TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd(getResStr("Tag-Translation DB '" & AcFileName & "' could not be opened/accessed"),
                                                 "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.getDbTranslationDataSet_SQLite",
                                                 exp,
                                                 TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.ExceptionError,
                                                 False, Nothing)
            If DbDataSet IsNot Nothing Then
                DbDataSet.Dispose()
                DbDataSet = Nothing
            End If
            IsFailed = True
        Finally
            If DbConn IsNot Nothing Then
                DbConn.Close()
                DbConn.Dispose()
                DbConn = Nothing
            End If
            If Not IsFailed _
                AndAlso (DsRowCount <= 0) Then
                TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd(getResStr("Tag-Translation DB '" & AcFileName & "' could not be opened/accessed"),
                                                     "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.getDbTranslationDataSet_SQLite",
                                                     Nothing,
                                                     TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.ExceptionError,
                                                     False, Nothing)

            End If
        End Try
        Return Result
    End Function
    ''' <summary>
    ''' Same flow over an OLE DB connection string, using the R2 Oracle query from My.Settings;
    ''' messages show the masked connection string instead of a file name.
    ''' </summary>
    Private Function getDbTranslationDataSetR2_Oracle(ByRef OleDbConnStr As String) As DataSet
        Dim Result As DataSet = Nothing
        Dim ConnStr As String = OleDbConnStr
        ' never show the password of the connection string in messages
        Dim ConnStrDisplay As String = Regex.Replace(If(ConnStr, ""), "(?i)\b(password|pwd)\s*=[^;]*", "$1=***")
        Dim DbConn As System.Data.OleDb.OleDbConnection = Nothing
        Dim DbDataSet As DataSet = Nothing
        Dim DsRowCount As Integer = -1
        Dim IsFailed As Boolean = False
        Try
            DbConn = New System.Data.OleDb.OleDbConnection(ConnStr)
            DbConn.Open()
            DbDataSet = New DataSet("TagDB")
            '' do fill from SQLString
            TORTERIOTools.ISHDBConnTools.DSFillFromSqlStr(DbConn, DbDataSet, My.Settings.OMVspec_TagDbConnect_R2QueryStr_Oracle, "TranslationTable", True)
            DsRowCount = DbDataSet.Tables("TranslationTable").Rows.Count
            If DsRowCount > 0 Then
                Result = DbDataSet
            End If
        Catch exp As System.Exception
            TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd(getResStr("Tag-Translation DB '" & ConnStrDisplay & "' could not be opened/accessed"),
                                                 "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.getDbTranslationDataSet_SQLite",
                                                 exp,
                                                 TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.ExceptionError,
                                                 False, Nothing)
            If DbDataSet IsNot Nothing Then
                DbDataSet.Dispose()
                DbDataSet = Nothing
            End If
            IsFailed = True
        Finally
            If DbConn IsNot Nothing Then
                DbConn.Close()
                DbConn.Dispose()
                DbConn = Nothing
            End If
            If Not IsFailed _
                AndAlso (DsRowCount <= 0) Then
                TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd(getResStr("Tag-Translation DB '" & ConnStrDisplay & "' could not be opened/accessed"),
                                                     "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.getDbTranslationDataSet_SQLite",
                                                     Nothing,
                                                     TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.ExceptionError,
                                                     False, Nothing)

            End If
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Gives each text style that has no TrueType face a replacement face chosen from its SHX file
    ''' name, keeping its italic flag; styles with other file names stay as they are. Returns False
    ''' only on an exception, and then nothing is committed, so no style changes.
    ''' </summary>
    Private Function changeTextStylesToTTF(ByRef AcadDoc As Document) As Boolean
        Dim Result As Boolean = True
        Dim TrAct As Transaction = Nothing
        Try
            TrAct = AcadDoc.TransactionManager.StartTransaction()
            Dim TextStyleTable As TextStyleTable = getObjectByObjectID(TrAct, AcadDoc.Database.TextStyleTableId, OpenMode.ForRead)
            For Each itemId As ObjectId In TextStyleTable
                If itemId.IsValid AndAlso Not itemId.IsErased Then
                    ' Every valid style is opened for write, even those that end up unchanged.
                    Dim tmpTStyle As TextStyleTableRecord = getObjectByObjectID(TrAct, itemId, OpenMode.ForWrite)
                    ' A non-empty TypeFace means the style already uses a TrueType font and is
                    ' skipped.
                    If tmpTStyle.Font.TypeFace.Trim.Length = 0 Then
                        ' Matches the bare name with or without ".SHX" after upper-casing; a file
                        ' name that includes a folder path matches no case.
                        Select Case tmpTStyle.FileName.ToUpper
                            Case "TXT", "TXT.SHX"
                                ' Arguments: face name, bold off, the existing italic flag,
                                ' character set 1 and pitch-and-family 0.
                                tmpTStyle.Font = New FontDescriptor("Verdana", False, tmpTStyle.Font.Italic, 1, 0)
                            Case "MONOTXT", "MONOTXT.SHX"
                                tmpTStyle.Font = New FontDescriptor("Verdana", False, tmpTStyle.Font.Italic, 1, 0)
                            Case "COMPLEX", "COMPLEX.SHX"
                                tmpTStyle.Font = New FontDescriptor("Lucida Bright", False, tmpTStyle.Font.Italic, 1, 0)
                            Case "SIMPLEX", "SIMPLEX.SHX"
                                tmpTStyle.Font = New FontDescriptor("SansSerif", False, tmpTStyle.Font.Italic, 1, 0)
                            Case "ISOCT", "ISOCT.SHX"
                                tmpTStyle.Font = New FontDescriptor("ISOCTEUR", False, tmpTStyle.Font.Italic, 1, 0)
                            Case "ISOCP", "ISOCP.SHX"
                                tmpTStyle.Font = New FontDescriptor("ISOCPEUR", False, tmpTStyle.Font.Italic, 1, 0)
                        End Select
                    End If
                End If
            Next
            TrAct.Commit()
        Catch exp As System.Exception
            TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd(getResStr("Error changing TextStyles to TTF"),
                                                 "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.changeTextStylesToTTF",
                                                 Nothing,
                                                 TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.ExceptionError,
                                                 False, Nothing)
            Result = False
        Finally
            If (Not TrAct Is Nothing) Then
                TrAct.Dispose()
                TrAct = Nothing
            End If
        End Try
        Return Result
    End Function
    ''' <summary>
    ''' Walks model space only and normalizes width factors of block references (through their
    ''' attributes) and single-line texts. A False from one entity sets the result to False but does
    ''' not stop the loop, and the other changes are still committed.
    ''' </summary>
    Private Function changeTextWidthFactors(ByRef AcadDoc As Document) As Boolean
        Dim Result As Boolean = True
        Dim TrAct As Transaction = Nothing
        Try
            TrAct = AcadDoc.TransactionManager.StartTransaction()
            For Each itemId As ObjectId In getModelSpace(TrAct, AcadDoc.Database, OpenMode.ForRead)
                If itemId.IsValid AndAlso Not itemId.IsErased Then
                    Dim tmpEntSrc As Entity = getObjectByObjectID(TrAct, itemId, OpenMode.ForRead)
                    Dim tmpEntDest As Entity
                    ' Comparing exact type names means derived types are not handled; an
                    ' AttributeDefinition, which derives from DBText, is skipped.
                    Select Case tmpEntSrc.GetType.Name
                        Case GetType(Teigha.DatabaseServices.BlockReference).Name
                            ' The entity is reopened for write only for the two handled types, so
                            ' the others are never upgraded.
                            tmpEntDest = getObjectByObjectID(TrAct, itemId, OpenMode.ForWrite)
                            If Not changeTextWidthFactor(tmpEntDest, TrAct) Then
                                Result = False
                            End If
                        Case GetType(Teigha.DatabaseServices.DBText).Name
                            tmpEntDest = getObjectByObjectID(TrAct, itemId, OpenMode.ForWrite)
                            If Not changeTextWidthFactor(tmpEntDest, TrAct) Then
                                Result = False
                            End If
                    End Select
                End If
            Next
            TrAct.Commit()
        Catch exp As System.Exception
            TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd(getResStr("Error changing TextWidthFactors"),
                                                 "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.changeTextWidthFactors",
                                                 Nothing,
                                                 TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.ExceptionError,
                                                 False, Nothing)
            Result = False
        Finally
            If (Not TrAct Is Nothing) Then
                TrAct.Dispose()
                TrAct = Nothing
            End If
        End Try
        Return Result
    End Function
    ''' <summary>
    ''' Folds a width factor between 0.7 and 1.2 into the text height and sets the factor to 1.0.
    ''' For example, height 2.5 with factor 0.8 becomes height 2.0, while factor 0.71 becomes 2.5 *
    ''' 0.72 = 1.8. Factors below 0.7 or above 1.2 stay as they are. The caller must pass the entity
    ''' open for write.
    ''' </summary>
    Private Function changeTextWidthFactor(ByRef Ent As Entity, ByRef TrAct As Transaction) As Boolean
        Dim Result As Boolean = True
        Try
            Select Case Ent.GetType.Name
                Case GetType(Teigha.DatabaseServices.DBText).Name
                    Dim tmpEntDest As Teigha.DatabaseServices.DBText = Ent
                    If tmpEntDest.WidthFactor <> 1.0 Then
                        ' Inclusive range 0.72..1.2 scales by the factor itself; the band 0.7 up
                        ' to 0.72 scales by a fixed 0.72, so the height never shrinks below 72
                        ' percent.
                        If tmpEntDest.WidthFactor >= 0.72 AndAlso tmpEntDest.WidthFactor <= 1.2 Then
                            tmpEntDest.Height = tmpEntDest.Height * tmpEntDest.WidthFactor
                            tmpEntDest.WidthFactor = 1.0
                        ElseIf tmpEntDest.WidthFactor >= 0.7 AndAlso tmpEntDest.WidthFactor < 0.72 Then
                            ' smaller than 0.72, SFR can handle that
                            tmpEntDest.Height = tmpEntDest.Height * 0.72
                            tmpEntDest.WidthFactor = 1.0
                        End If
                    End If
                Case GetType(Teigha.DatabaseServices.AttributeReference).Name
                    Dim tmpEntDest As Teigha.DatabaseServices.AttributeReference = Ent
                    ' do not execute something with invisible attributes
                    If Not tmpEntDest.Invisible AndAlso tmpEntDest.WidthFactor <> 1.0 Then
                        If tmpEntDest.WidthFactor >= 0.72 AndAlso tmpEntDest.WidthFactor <= 1.2 Then
                            tmpEntDest.Height = tmpEntDest.Height * tmpEntDest.WidthFactor
                            tmpEntDest.WidthFactor = 1.0
                        ElseIf tmpEntDest.WidthFactor >= 0.7 AndAlso tmpEntDest.WidthFactor < 0.72 Then
                            ' smaller than 0.72, SFR can handle that
                            tmpEntDest.Height = tmpEntDest.Height * 0.72
                            tmpEntDest.WidthFactor = 1.0
                        End If
                    End If
                Case GetType(Teigha.DatabaseServices.BlockReference).Name
                    Dim tmpEntDest As Teigha.DatabaseServices.BlockReference = Ent

                    ' Recurses on each attribute, opened for write, so the attribute branch above
                    ' does the work; one failing attribute marks the whole block False.
                    If tmpEntDest.AttributeCollection.Count > 0 Then
                        For Each tagID As ObjectId In tmpEntDest.AttributeCollection
                            Dim tmpAttRef As Teigha.DatabaseServices.AttributeReference = getObjectByObjectID(TrAct, tagID, OpenMode.ForWrite)
                            If Not changeTextWidthFactor(tmpAttRef, TrAct) Then
                                Result = False
                            End If
                        Next
                    End If
            End Select
        Catch exp As System.Exception
            TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd(getResStr("Error changing TextWidthFactors"),
                                                 "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.changeTextWidthFactor",
                                                 Nothing,
                                                 TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.ExceptionError,
                                                 False, Nothing)
            Result = False
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Selects INSERT entities through the editor, unlocks every locked layer, then explodes each
    ''' block reference that is on a thawed layer, has no attributes and whose definition contains
    ''' DBText. The exploded pieces are added to model space and their new ids are returned; the
    ''' original is erased when DeleteBlockRef is set. The unlocked layers stay unlocked after the
    ''' commit.
    ''' </summary>
    Private Function explodeBlockRefs(ByRef AcadDoc As Document, DeleteBlockRef As Boolean) As ObjectIdCollection
        Dim Result As New ObjectIdCollection
        Dim TrAct As Transaction = Nothing
        Dim TargetBTRMod As BlockTableRecord = Nothing
        Dim BlkRefSelSet As SelectionSet
        Dim Ed As Editor
        Dim LayColl As LayerTable
        Try
            TrAct = AcadDoc.TransactionManager.StartTransaction()
            Ed = AcadDoc.Editor
            BlkRefSelSet = getSelectionSet_ByObjectType(Ed, "INSERT", "*", True, False, "")
            If (Not BlkRefSelSet Is Nothing) Then
                ' Layers are unlocked only when at least one block reference was selected.
                If BlkRefSelSet.GetObjectIds.Length > 0 Then
                    ' first unlock all locked layers
                    LayColl = TrAct.GetObject(AcadDoc.Database.LayerTableId, OpenMode.ForRead)
                    For Each itemId As ObjectId In LayColl
                        If itemId.IsValid AndAlso Not itemId.IsErased Then
                            Dim tmpLrTR As LayerTableRecord = TrAct.GetObject(itemId, OpenMode.ForRead)
                            If tmpLrTR.IsLocked Then
                                CType(TrAct.GetObject(itemId, OpenMode.ForWrite), LayerTableRecord).IsLocked = False
                            End If
                        End If
                    Next
                    For Each BlkRefId As ObjectId In BlkRefSelSet.GetObjectIds
                        Dim tmpBlkRef As Teigha.DatabaseServices.BlockReference =
                            getObjectByObjectID(TrAct, BlkRefId, OpenMode.ForRead)
                        Dim tmpLayerTR As LayerTableRecord =
                            TrAct.GetObject(tmpBlkRef.LayerId, OpenMode.ForRead)
                        If Not tmpLayerTR.IsFrozen Then
                            ' A Nothing attribute collection is treated like one with attributes
                            ' and skipped as well.
                            If tmpBlkRef.AttributeCollection Is Nothing OrElse tmpBlkRef.AttributeCollection.Count > 0 Then
                                ' skip block-refs with attribPart, only look for symbolic components
                            Else
                                If testBlockDef_hasTextObjs(TrAct, tmpBlkRef.BlockTableRecord) Then
                                    Dim expColl As New DBObjectCollection
                                    ' When X, Y and Z agree to 4 decimals but not exactly, Z is
                                    ' replaced by X and Y is kept. For example, X = Y = 1.00001
                                    ' and Z = 1.00002 all round to 1.0, so Z becomes 1.00001.
                                    If Math.Round(tmpBlkRef.ScaleFactors.X, 4) = Math.Round(tmpBlkRef.ScaleFactors.Y, 4) AndAlso
                                            Math.Round(tmpBlkRef.ScaleFactors.X, 4) = Math.Round(tmpBlkRef.ScaleFactors.Z, 4) Then
                                        If tmpBlkRef.ScaleFactors.X <> tmpBlkRef.ScaleFactors.Y OrElse
                                                tmpBlkRef.ScaleFactors.X <> tmpBlkRef.ScaleFactors.Z Then
                                            If Not tmpBlkRef.IsWriteEnabled Then
                                                tmpBlkRef.UpgradeOpen()
                                            End If
                                            tmpBlkRef.ScaleFactors = New Teigha.Geometry.Scale3d(tmpBlkRef.ScaleFactors.X, tmpBlkRef.ScaleFactors.Y, tmpBlkRef.ScaleFactors.X)
                                        End If
                                    End If
                                    ' Explode only builds in-memory entities; the loop below must
                                    ' append them and register them with the transaction, or they
                                    ' are never saved.
                                    tmpBlkRef.Explode(expColl)
                                    If expColl IsNot Nothing AndAlso expColl.Count > 0 Then
                                        ' Model space is opened for write once, on the first
                                        ' explode that yields entities, and every piece goes
                                        ' there, whatever space held the block reference.
                                        If TargetBTRMod Is Nothing Then
                                            TargetBTRMod = getModelSpace(TrAct, AcadDoc.Database, OpenMode.ForWrite)
                                        End If
                                        For Each expObj As Entity In expColl
                                            Result.Add(TargetBTRMod.AppendEntity(expObj))
                                            TrAct.AddNewlyCreatedDBObject(expObj, True)
                                        Next
                                        ' The original is erased only when the explode produced
                                        ' entities, so a block reference is never removed without
                                        ' a replacement.
                                        If DeleteBlockRef Then
                                            If Not tmpBlkRef.IsWriteEnabled Then tmpBlkRef.UpgradeOpen()
                                            tmpBlkRef.Erase()
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            End If
            ' On an exception nothing is committed. Disposing the transaction then discards the
            ' unlocks and explodes together, and no ids are returned.
            TrAct.Commit()
        Catch exp As System.Exception
            ' Replaces any ids collected so far with an empty collection to match the rolled-back
            ' transaction.
            TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("Error exploding block references", exp, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
            Result = New ObjectIdCollection
        Finally
            If (Not TrAct Is Nothing) Then
                TrAct.Dispose()
                TrAct = Nothing
            End If
        End Try
        Return Result
    End Function
    ''' <summary>
    ''' True if the block definition directly contains an entity whose type is exactly DBText.
    ''' MText, an AttributeDefinition (derived from DBText) and text inside nested blocks do not
    ''' count. Any exception silently yields False, and the caller then leaves the block unexploded.
    ''' </summary>
    Private Function testBlockDef_hasTextObjs(ByRef TrAct As Transaction, ByVal BlockID As ObjectId) As Boolean
        Dim Result As Boolean = False
        Try
            Dim tmpBlkTr As BlockTableRecord = getObjectByObjectID(TrAct, BlockID, OpenMode.ForRead)
            For Each BlkSymb As ObjectId In tmpBlkTr
                If BlkSymb.IsValid AndAlso Not BlkSymb.IsErased Then
                    Dim tmpSymbCad As DBObject = getObjectByObjectID(TrAct, BlkSymb, OpenMode.ForRead)
                    If tmpSymbCad.GetType.Equals(GetType(Teigha.DatabaseServices.DBText)) Then
                        Result = True
                        Exit For
                    End If
                End If
            Next

        Catch exp As System.Exception

        End Try
        Return Result
    End Function

End Class
