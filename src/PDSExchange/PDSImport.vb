Imports System.Data.SQLite
Imports Teigha.DatabaseServices
Imports TORTERIO.TORTERIOAcadConn
Imports TORTERIO.TORTERIOTools

Namespace PDSExchange

    ''' <summary>
    ''' Converts a drawing from PDS, SmartPlant or SmartSketch onto the import template by the rules
    ''' of its import type in the configuration database (PDSExchangeCfg.SQLite):
    '''   ImportRules(ImportType, RuleType, SourceName, TargetName): RuleType "LAYER" moves entities
    '''     of layers Like SourceName to layer TargetName, "SYMBOL" replaces block references Like
    '''     SourceName by the ELVONIA symbol TargetName (file TargetName.dwg in SymbolDirectory);
    '''     the first matching rule counts, an entity without one keeps its layer or block.
    '''   PaperFormats(FormatName, Width, Height): the smallest format holding the drawing extents.
    ''' </summary>
    Public Class PDSImport

        ''' <summary>
        ''' Folder of the ELVONIA symbols named by the SYMBOL rules.
        ''' </summary>
        Public Shared SymbolDirectory As String = ""

        ''' <summary>
        ''' Writes the converted drawing to DestDir under the source drawing's file name and returns
        ''' its full name for the PDF publish, or "" when the import failed (the reason is in the
        ''' messages). LayoutName receives the paper format chosen for the drawing.
        ''' </summary>
        Public Shared Function Import(ByVal ConfigFile As String,
                                      ByVal TemplateFile As String,
                                      ByVal SourceDb As Database,
                                      ByVal DestDir As String,
                                      ByVal ImportType As String,
                                      ByVal EraseDimensions As Boolean,
                                      ByRef LayoutName As String) As String
            Dim RetVal As String = ""
            Dim DestDb As Database = Nothing

            Try
                Dim Rules As New DataTable
                Dim Formats As New DataTable
                Using DbConn As New SQLiteConnection("Data Source=" & ConfigFile & ";FailIfMissing=True")
                    DbConn.Open()
                    Dim RulesCmd As New SQLiteCommand("SELECT RuleType, SourceName, TargetName FROM ImportRules WHERE ImportType = @ImportType ORDER BY rowid", DbConn)
                    RulesCmd.Parameters.AddWithValue("@ImportType", ImportType)
                    Rules.Load(RulesCmd.ExecuteReader())
                    Formats.Load(New SQLiteCommand("SELECT FormatName, Width, Height FROM PaperFormats ORDER BY Width * Height", DbConn).ExecuteReader())
                End Using
                If Rules.Rows.Count = 0 Then Throw New ArgumentException("No import rules for type '" & ImportType & "' in '" & ConfigFile & "'")

                Dim DestFileName As String = IO.Path.Combine(DestDir, IO.Path.GetFileNameWithoutExtension(SourceDb.Filename) & ".dwg")

                DestDb = New Database(False, True)
                DestDb.ReadDwgFile(TemplateFile, IO.FileShare.Read, True, "")

                Using TrDest As Transaction = DestDb.TransactionManager.StartTransaction()
                    Using TrSrc As Transaction = SourceDb.TransactionManager.StartTransaction()
                        Dim DestSpace As BlockTableRecord = TORTERIOAcTools.getModelSpace(TrDest, DestDb, OpenMode.ForWrite)
                        For Each EntId As ObjectId In TORTERIOAcTools.getModelSpace(TrSrc, SourceDb, OpenMode.ForRead)
                            Dim Ent As Entity = TrSrc.GetObject(EntId, OpenMode.ForRead)
                            If EraseDimensions AndAlso EntId.ObjectClass.DxfName = "DIMENSION" Then Continue For

                            Dim LayerId As ObjectId = TORTERIOAcTools.createLayer(TrDest, DestDb, getRuleTarget(Rules, "LAYER", Ent.Layer, Ent.Layer))
                            If TypeOf Ent Is BlockReference Then
                                Dim SrcRef As BlockReference = Ent
                                Dim SymbolName As String = getRuleTarget(Rules, "SYMBOL", SrcRef.Name, "")
                                Dim DefId As ObjectId
                                If SymbolName = "" Then
                                    DefId = copyBlockDefinition(TrDest, DestDb, SrcRef.Name, TrSrc, TrSrc.GetObject(SrcRef.BlockTableRecord, OpenMode.ForRead))
                                Else
                                    DefId = loadSymbol(TrDest, DestDb, SymbolName)
                                End If
                                insertBlockReference(TrDest, DestSpace, DefId, SrcRef, TrSrc, LayerId)
                            Else
                                Dim NewEnt As Entity = Ent.Clone()
                                NewEnt.LayerId = LayerId
                                DestSpace.AppendEntity(NewEnt)
                                TrDest.AddNewlyCreatedDBObject(NewEnt, True)
                            End If
                        Next
                    End Using
                    TrDest.Commit()
                End Using

                ' Formats are ordered by area; a drawing larger than all of them gets the largest.
                Dim SizeX As Double = Math.Abs(SourceDb.Extmax.X - SourceDb.Extmin.X)
                Dim SizeY As Double = Math.Abs(SourceDb.Extmax.Y - SourceDb.Extmin.Y)
                For Each Format As DataRow In Formats.Rows
                    LayoutName = CStr(Format("FormatName"))
                    Dim Width As Double = CDbl(Format("Width"))
                    Dim Height As Double = CDbl(Format("Height"))
                    If Math.Max(Width, Height) >= Math.Max(SizeX, SizeY) AndAlso Math.Min(Width, Height) >= Math.Min(SizeX, SizeY) Then Exit For
                Next

                DestDb.SaveAs(DestFileName, DwgVersion.Current)
                RetVal = DestFileName

            Catch ex As System.Exception
                TORTERIOMessaging.MessageAdd("Error converting '" & SourceDb.Filename & "' (" & ImportType & ")", "TORTERIO.Symbolica.PDSExchange.PDSImport.Import", ex)
            Finally
                If DestDb IsNot Nothing Then DestDb.Dispose()
            End Try

            Return RetVal
        End Function

        ''' <summary>
        ''' TargetName of the first rule of RuleType whose SourceName pattern matches Name (ignoring
        ''' case), or DefaultName.
        ''' </summary>
        Private Shared Function getRuleTarget(ByVal Rules As DataTable, ByVal RuleType As String, ByVal Name As String, ByVal DefaultName As String) As String
            For Each Rule As DataRow In Rules.Rows
                If CStr(Rule("RuleType")) = RuleType AndAlso Name.ToUpper Like CStr(Rule("SourceName")).ToUpper Then Return CStr(Rule("TargetName"))
            Next
            Return DefaultName
        End Function

        ''' <summary>
        ''' The symbol's block definition in DestDb, read from SymbolDirectory the first time.
        ''' </summary>
        Private Shared Function loadSymbol(ByRef TrDest As Transaction, ByRef DestDb As Database, ByVal SymbolName As String) As ObjectId
            Dim BlockTable As BlockTable = TrDest.GetObject(DestDb.BlockTableId, OpenMode.ForRead)
            If BlockTable.Has(SymbolName) Then Return BlockTable(SymbolName)

            Using SymbolDb As New Database(False, True)
                SymbolDb.ReadDwgFile(IO.Path.Combine(SymbolDirectory, SymbolName & ".dwg"), IO.FileShare.Read, True, "")
                Using TrSymbol As Transaction = SymbolDb.TransactionManager.StartTransaction()
                    Return copyBlockDefinition(TrDest, DestDb, SymbolName, TrSymbol, TORTERIOAcTools.getModelSpace(TrSymbol, SymbolDb, OpenMode.ForRead))
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Block definition Name in DestDb; made from the entities of Source when missing.
        ''' </summary>
        Private Shared Function copyBlockDefinition(ByRef TrDest As Transaction, ByRef DestDb As Database, ByVal Name As String, ByRef TrSrc As Transaction, ByVal Source As BlockTableRecord) As ObjectId
            Dim BlockTable As BlockTable = TrDest.GetObject(DestDb.BlockTableId, OpenMode.ForWrite)
            If BlockTable.Has(Name) Then Return BlockTable(Name)

            Dim NewDef As New BlockTableRecord
            NewDef.Name = Name
            Dim DefId As ObjectId = BlockTable.Add(NewDef)
            TrDest.AddNewlyCreatedDBObject(NewDef, True)
            For Each EntId As ObjectId In Source
                Dim Ent As Entity = TrSrc.GetObject(EntId, OpenMode.ForRead)
                Dim NewEnt As Entity = Ent.Clone()
                NewEnt.LayerId = TORTERIOAcTools.createLayer(TrDest, DestDb, Ent.Layer)
                ' A nested block reference points at its block's definition in DestDb, copied the same way.
                If TypeOf Ent Is BlockReference Then CType(NewEnt, BlockReference).BlockTableRecord = copyBlockDefinition(TrDest, DestDb, CType(Ent, BlockReference).Name, TrSrc, TrSrc.GetObject(CType(Ent, BlockReference).BlockTableRecord, OpenMode.ForRead))
                NewDef.AppendEntity(NewEnt)
                TrDest.AddNewlyCreatedDBObject(NewEnt, True)
            Next
            Return DefId
        End Function

        ''' <summary>
        ''' Inserts DefId where SrcRef stands, with the attributes of the definition; an attribute
        ''' takes the value of SrcRef's attribute with the same tag.
        ''' </summary>
        Private Shared Sub insertBlockReference(ByRef TrDest As Transaction, ByRef DestSpace As BlockTableRecord, ByVal DefId As ObjectId, ByVal SrcRef As BlockReference, ByRef TrSrc As Transaction, ByVal LayerId As ObjectId)
            Dim NewRef As New BlockReference(SrcRef.Position, DefId)
            NewRef.ScaleFactors = SrcRef.ScaleFactors
            NewRef.Rotation = SrcRef.Rotation
            NewRef.Normal = SrcRef.Normal
            NewRef.LayerId = LayerId
            DestSpace.AppendEntity(NewRef)
            TrDest.AddNewlyCreatedDBObject(NewRef, True)

            For Each DefEntId As ObjectId In DirectCast(TrDest.GetObject(DefId, OpenMode.ForRead), BlockTableRecord)
                Dim AttDef As AttributeDefinition = TryCast(TrDest.GetObject(DefEntId, OpenMode.ForRead), AttributeDefinition)
                If AttDef Is Nothing Then Continue For
                Dim NewAtt As New AttributeReference
                NewAtt.SetAttributeFromBlock(AttDef, NewRef.BlockTransform)
                For Each SrcAttId As ObjectId In SrcRef.AttributeCollection
                    Dim SrcAtt As AttributeReference = TrSrc.GetObject(SrcAttId, OpenMode.ForRead)
                    If SrcAtt.Tag.ToUpper = AttDef.Tag.ToUpper Then NewAtt.TextString = SrcAtt.TextString
                Next
                NewRef.AttributeCollection.AppendAttribute(NewAtt)
                TrDest.AddNewlyCreatedDBObject(NewAtt, True)
            Next
        End Sub

    End Class

End Namespace
