' Working replacement for the maker's library TORTERIO.TORTERIOAcadConn.TORTERIOAcadTextLesbar: turns
' the texts of the current drawing that read upside down so they read left to right.
' The config file has one "KEY=value" a line (";" starts a comment):
'   LAYER=<comma-separated layer name patterns, default *>
'   MINANGLE=<degrees, default 90>   MAXANGLE=<degrees, default 270>
' A text whose rotation lies strictly between MINANGLE and MAXANGLE is turned by 180 degrees
' about the middle of its extents.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Namespace Global.TORTERIO.TORTERIOAcadConn
    Public Class TORTERIOAcadTextLesbar
        ''' <summary>Turns the model-space texts (and, with WithAttributes, the attributes of block references) that read upside down; True when done.</summary>
        Public Shared Function TextLesbar(CfgFileName As String, WithAttributes As Boolean, Flag2 As Boolean) As Boolean
            Dim cfg As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {{"LAYER", "*"}, {"MINANGLE", "90"}, {"MAXANGLE", "270"}}
            For Each line As String In IO.File.ReadAllLines(CfgFileName)
                Dim pos As Integer = line.IndexOf("="c)
                If pos > 0 AndAlso Not line.TrimStart.StartsWith(";") Then cfg(line.Substring(0, pos).Trim) = line.Substring(pos + 1).Trim
            Next
            Dim layers As String() = cfg("LAYER").ToUpper.Split(","c).Select(Function(s) s.Trim).ToArray
            Dim minAngle As Double = Val(cfg("MINANGLE")) * Math.PI / 180
            Dim maxAngle As Double = Val(cfg("MAXANGLE")) * Math.PI / 180

            Dim doc As Bricscad.ApplicationServices.Document = TORTERIOAcConn.AcadDocument_Current
            Using doc.LockDocument()
                Using tr As Transaction = doc.TransactionManager.StartTransaction()
                    For Each id As ObjectId In TORTERIOAcTools.getModelSpace(tr, doc.Database, OpenMode.ForRead)
                        Dim ent As Entity = tr.GetObject(id, OpenMode.ForRead)
                        turnIfUpsideDown(tr, ent, layers, minAngle, maxAngle)
                        If WithAttributes AndAlso TypeOf ent Is BlockReference Then
                            For Each attId As ObjectId In CType(ent, BlockReference).AttributeCollection
                                turnIfUpsideDown(tr, tr.GetObject(attId, OpenMode.ForRead), layers, minAngle, maxAngle)
                            Next
                        End If
                    Next
                    tr.Commit()
                End Using
            End Using
            Return True
        End Function

        Private Shared Sub turnIfUpsideDown(Tr As Transaction, Ent As Entity, Layers As String(), MinAngle As Double, MaxAngle As Double)
            Dim txt As DBText = TryCast(Ent, DBText)
            If txt Is Nothing OrElse Not Layers.Any(Function(p) txt.Layer.ToUpper Like p) Then Return
            Dim angle As Double = txt.Rotation Mod (2 * Math.PI)
            If angle < 0 Then angle += 2 * Math.PI
            If angle <= MinAngle OrElse angle >= MaxAngle Then Return
            Dim ext As Extents3d = txt.GeometricExtents
            Dim middle As New Point3d((ext.MinPoint.X + ext.MaxPoint.X) / 2, (ext.MinPoint.Y + ext.MaxPoint.Y) / 2, 0)
            If Not txt.IsWriteEnabled Then txt.UpgradeOpen()
            txt.TransformBy(Matrix3d.Rotation(Math.PI, Vector3d.ZAxis, middle))
        End Sub
    End Class
End Namespace
