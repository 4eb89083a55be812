Imports Teigha.DatabaseServices
Imports TORTERIO.TORTERIOAcadConn

''' <summary>
''' The title block ("Schriftkopf") of the drawing, found by the export tab's rule
''' (UC_SymbolicaELVONIAExport.getTitleBlockRef: exactly one reference named like
''' OMVspec_TitleBlockNames). The callers pass the database of the active document, whose editor
''' makes the selection.
''' </summary>
Public Class OMVspecific

    ''' <summary>
    ''' ObjectId.Null when there is no title block or more than one.
    ''' </summary>
    Public Shared Function getSkBlockRefID(ByVal TrAct As Transaction, ByVal AcadDocDB As Database) As ObjectId
        Dim BRef As BlockReference = UC_SymbolicaELVONIAExport.getTitleBlockRef(TORTERIOAcConn.AcadDocument_Current, TrAct)
        If BRef Is Nothing Then Return ObjectId.Null
        Return BRef.ObjectId
    End Function

    ''' <summary>
    ''' Nothing when there is no title block or more than one.
    ''' </summary>
    Public Shared Function getSkAttributes(ByVal TrAct As Transaction, ByVal AcadDocDB As Database) As AttributeCollection
        Dim BRefId As ObjectId = getSkBlockRefID(TrAct, AcadDocDB)
        If BRefId.IsNull Then Return Nothing
        Return CType(TrAct.GetObject(BRefId, OpenMode.ForRead), BlockReference).AttributeCollection
    End Function

End Class
