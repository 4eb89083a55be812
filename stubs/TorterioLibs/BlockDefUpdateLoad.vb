' Working replacement for the maker's module BlockDefUpdateLoad: redefines the blocks of the current
' drawing from the symbol files (<name>.dwg) found below the folder that the environment variable
' SYMBOLICA_SYMBOLDIR names.
Imports Teigha.DatabaseServices
Imports TORTERIO.TORTERIOAcadConn
Imports TORTERIO.TORTERIOTools

Namespace Global.BlockDefUpdateLoad
    Public Class BlockDefUpdateCommands
        ''' <summary>
        ''' Each block definition of the drawing (no layout, xref or anonymous block) that has a
        ''' same-named .dwg below the symbol folder gets that file's model space as its new content.
        ''' </summary>
        Public Shared Sub BlockDefUpdate()
            Dim symbolDir As String = Environment.GetEnvironmentVariable("SYMBOLICA_SYMBOLDIR")
            If String.IsNullOrEmpty(symbolDir) OrElse Not IO.Directory.Exists(symbolDir) Then
                TORTERIOMessaging.MessageAdd("Symbol folder not found (SYMBOLICA_SYMBOLDIR='" & symbolDir & "')", "BlockDefUpdateLoad.BlockDefUpdateCommands.BlockDefUpdate", Nothing, TORTERIOMessaging.MsgTypes.Exception)
                Return
            End If
            Dim doc As Bricscad.ApplicationServices.Document = TORTERIOAcConn.AcadDocument_Current
            Dim count As Integer = 0
            Using doc.LockDocument()
                Using tr As Transaction = doc.TransactionManager.StartTransaction()
                    For Each id As ObjectId In CType(tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead), BlockTable)
                        Dim def As BlockTableRecord = tr.GetObject(id, OpenMode.ForRead)
                        If def.IsLayout OrElse def.IsFromExternalReference OrElse def.Name.StartsWith("*") Then Continue For
                        Dim fileName As String = TORTERIOAcTools.BlockNameToFullName(tr, doc, def.Name, {symbolDir}, True)
                        If fileName = "" Then Continue For
                        If Not def.IsWriteEnabled Then def.UpgradeOpen()
                        For Each entId As ObjectId In def.Cast(Of ObjectId).ToList
                            tr.GetObject(entId, OpenMode.ForWrite).Erase()
                        Next
                        TORTERIOAcTools.copyModelSpace(tr, fileName, def)
                        count += 1
                    Next
                    tr.Commit()
                End Using
            End Using
            TORTERIOAcConn.AcSendMessage(count & " block definition(s) updated")
        End Sub
    End Class
End Namespace
