' Working replacement for the maker's library TORTERIO.TORTERIOAcadConn.TORTERIOAcLayout: layout helpers.
Imports Teigha.DatabaseServices

Namespace Global.TORTERIO.TORTERIOAcadConn
    Public Class TORTERIOAcLayout
        ''' <summary>Freezes the layer in that viewport only; False when the viewport or the layer is missing.</summary>
        Public Shared Function ViewportFreezeLayer(Tr As Transaction, ViewportId As ObjectId, LayerName As String) As Boolean
            Dim vp As Viewport = TryCast(TORTERIOAcTools.getObjectByObjectID(Tr, ViewportId, OpenMode.ForWrite), Viewport)
            If vp Is Nothing Then Return False
            Dim lt As LayerTable = Tr.GetObject(vp.Database.LayerTableId, OpenMode.ForRead)
            If Not lt.Has(LayerName) Then Return False
            vp.FreezeLayersInViewport(New ObjectId() {lt(LayerName)}.GetEnumerator())
            Return True
        End Function
    End Class
End Namespace
