' Working replacement for the maker's library TORTERIO.TORTERIOBlockCalcAtt: attributes that a block
' reference takes from the object it references. A block reference references another object
' through its attribute REF, which holds that object's handle (hex). From a referenced block
' reference, each of its other attributes takes the value of the same-tag attribute there; from a
' referenced text (TEXT or MTEXT), its attribute BEZEICHNUNG (the description) takes the text.
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports TORTERIO.TORTERIOAcadConn

Namespace Global.TORTERIO
    Public Class TORTERIOBlockCalcAtt
        Private Const RefTag As String = "REF"
        Private Const DescriptionTag As String = "BEZEICHNUNG"

        Public Shared ResStrings As TORTERIO.TORTERIOTools.TORTERIOResStrings
        Private Shared pActive As Boolean

        ''' <summary>True while this module writes to the drawing.</summary>
        Public Shared ReadOnly Property isActive As Boolean
            Get
                Return pActive
            End Get
        End Property

        ''' <summary>Updates every block reference of the drawing's model and paper spaces.</summary>
        Public Shared Sub updateAll(Doc As Document, Flag1 As Boolean, Flag2 As Boolean, Flag3 As Boolean)
            Dim ids As New ObjectIdCollection
            Using tr As Transaction = Doc.TransactionManager.StartTransaction()
                For Each btrId As ObjectId In CType(tr.GetObject(Doc.Database.BlockTableId, OpenMode.ForRead), BlockTable)
                    Dim btr As BlockTableRecord = tr.GetObject(btrId, OpenMode.ForRead)
                    If Not btr.IsLayout Then Continue For
                    For Each id As ObjectId In btr
                        If id.ObjectClass.DxfName = "INSERT" Then ids.Add(id)
                    Next
                Next
            End Using
            updateDBObjColl(Doc, ids, True)
        End Sub

        ''' <summary>Updates the given block references from the objects they reference.</summary>
        Public Shared Sub updateDBObjColl(Doc As Document, ObjIds As ObjectIdCollection, Flag As Boolean)
            pActive = True
            Try
                Using Doc.LockDocument()
                    Using tr As Transaction = Doc.TransactionManager.StartTransaction()
                        For Each id As ObjectId In ObjIds
                            Dim br As BlockReference = TryCast(TORTERIOAcTools.getObjectByObjectID(tr, id), BlockReference)
                            If br IsNot Nothing Then updateBlock(tr, Doc.Database, br)
                        Next
                        tr.Commit()
                    End Using
                End Using
            Finally
                pActive = False
            End Try
        End Sub

        Private Shared Sub updateBlock(Tr As Transaction, Db As Database, Br As BlockReference)
            Dim refValue As String = TORTERIOAcTools.BlockRefGetAttValue(Tr, Br.AttributeCollection, RefTag).Trim
            Dim handleValue As Long
            If Not Long.TryParse(refValue, Globalization.NumberStyles.HexNumber, Nothing, handleValue) Then Return
            Dim srcId As ObjectId
            Try
                srcId = Db.GetObjectId(False, New Handle(handleValue), 0)
            Catch ex As Teigha.Runtime.Exception
                Return ' a REF that names no object is skipped like one that is no handle
            End Try
            Dim src As DBObject = TORTERIOAcTools.getObjectByObjectID(Tr, srcId)
            If TypeOf src Is BlockReference Then
                For Each attId As ObjectId In Br.AttributeCollection
                    Dim att As AttributeReference = Tr.GetObject(attId, OpenMode.ForRead)
                    If att.Tag.ToUpper = RefTag Then Continue For
                    Dim srcAtt As AttributeReference = TORTERIOAcTools.BlockRefGetAttRef(Tr, CType(src, BlockReference).AttributeCollection, att.Tag, OpenMode.ForRead)
                    If srcAtt IsNot Nothing Then setValue(att, srcAtt.TextString)
                Next
            ElseIf TypeOf src Is DBText OrElse TypeOf src Is MText Then
                Dim att As AttributeReference = TORTERIOAcTools.BlockRefGetAttRef(Tr, Br.AttributeCollection, DescriptionTag, OpenMode.ForRead)
                If att IsNot Nothing Then setValue(att, If(TypeOf src Is MText, CType(src, MText).Text, CType(src, DBText).TextString))
            End If
        End Sub

        ' Writes only a changed value, so unchanged attributes are not marked as modified.
        Private Shared Sub setValue(Att As AttributeReference, Value As String)
            If Att.TextString = Value Then Return
            If Not Att.IsWriteEnabled Then Att.UpgradeOpen()
            Att.TextString = Value
        End Sub
    End Class
End Namespace
