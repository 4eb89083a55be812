' Stand-in for the CAD host's command line (CadStandIn.CommandLine): the host's own drawing
' commands MOVE and PLINE, and the small part of its LISP that the plug-in sends: (progn ...),
' (setvar "NAME" value), (handent "hex") and (command "NAME" args ...), whose arguments are typed
' at the command's prompts; prompts they leave open are answered from the input, as by a user.
' An expression with a function the host doesn't know is told as an unknown command.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Namespace Global.CadStandIn
    Partial Public NotInheritable Class CommandLine
        ''' <summary>Runs a LISP expression or one of the host's own commands; False for other names.</summary>
        Private Shared Function RunHostCommand(name As String, key As String) As Boolean
            If name.StartsWith("(") Then
                Try
                    Evaluate(ReadExpression(name, 0))
                Catch ex As InvalidOperationException
                    ' A function the host doesn't know: told like an unknown command.
                    Return False
                End Try
                Return True
            End If
            Select Case key.ToUpper
                Case "MOVE" : Move()
                Case "PLINE" : PLine()
                Case Else : Return False
            End Select
            Return True
        End Function

        ''' <summary>An atom of a LISP expression that is not a string.</summary>
        Private Class Symbol
            Public Name As String
        End Class

        ''' <summary>Reads the expression at pos: a list (List(Of Object)), a string or a Symbol.</summary>
        Private Shared Function ReadExpression(text As String, ByRef pos As Integer) As Object
            Do While pos < text.Length AndAlso Char.IsWhiteSpace(text(pos))
                pos += 1
            Loop
            If pos >= text.Length Then Throw New InvalidOperationException("malformed list on input")
            Select Case text(pos)
                Case "("c
                    pos += 1
                    Dim list As New List(Of Object)
                    Do
                        Do While pos < text.Length AndAlso Char.IsWhiteSpace(text(pos))
                            pos += 1
                        Loop
                        If pos < text.Length AndAlso text(pos) = ")"c Then
                            pos += 1
                            Return list
                        End If
                        list.Add(ReadExpression(text, pos))
                    Loop
                Case """"c
                    Dim sb As New Text.StringBuilder
                    pos += 1
                    Do While pos < text.Length AndAlso text(pos) <> """"c
                        If text(pos) = "\"c Then pos += 1
                        If pos < text.Length Then sb.Append(text(pos))
                        pos += 1
                    Loop
                    pos += 1
                    Return sb.ToString
                Case Else
                    Dim start = pos
                    Do While pos < text.Length AndAlso Not Char.IsWhiteSpace(text(pos)) AndAlso text(pos) <> "("c AndAlso text(pos) <> ")"c
                        pos += 1
                    Loop
                    Return New Symbol With {.Name = text.Substring(start, pos - start)}
            End Select
        End Function

        Private Shared Function Evaluate(expr As Object) As Object
            If TypeOf expr Is Symbol Then
                Dim i As Integer
                Return If(Integer.TryParse(CType(expr, Symbol).Name, i), CObj(i), CType(expr, Symbol).Name)
            End If
            Dim list = TryCast(expr, List(Of Object))
            If list Is Nothing Then Return expr
            If list.Count = 0 Then Return Nothing
            Dim args = list.Skip(1).Select(Function(a) Evaluate(a)).ToList
            Select Case If(TryCast(list(0), Symbol)?.Name, "").ToLower
                Case "progn"
                    Return args.LastOrDefault
                Case "setvar"
                    Bricscad.ApplicationServices.Application.SetSystemVariable(CStr(args(0)), args(1))
                    Return args(1)
                Case "handent"
                    Return CStr(args(0))
                Case "command"
                    For i = args.Count - 1 To 1 Step -1
                        pInput.AddFirst(CStr(args(i)))
                    Next
                    If args.Count > 0 Then Execute(CStr(args(0)))
                    Return Nothing
            End Select
            Throw New InvalidOperationException("no function definition: " & If(TryCast(list(0), Symbol)?.Name, "?"))
        End Function

        ''' <summary>MOVE: objects (handles in hex; Enter ends), base point, second point.</summary>
        Private Shared Sub Move()
            Dim db = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
            Dim ids As New List(Of ObjectId)
            Do
                Dim line = ReadLine("Select objects: ")
                If line Is Nothing Then Return
                If line = "" Then Exit Do
                For Each h In line.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                    Dim value As Long
                    If Long.TryParse(h, Globalization.NumberStyles.HexNumber, Nothing, value) Then ids.Add(db.GetObjectId(False, New Handle(value), 0))
                Next
            Loop
            Dim p1, p2 As Point3d
            If Not ReadPoint("Specify base point: ", p1) OrElse Not ReadPoint("Specify second point: ", p2) Then Return
            Using tr = db.TransactionManager.StartTransaction()
                For Each id In ids
                    CType(tr.GetObject(id, OpenMode.ForWrite), Entity).TransformBy(Matrix3d.Displacement(p1.GetVectorTo(p2)))
                Next
                tr.Commit()
            End Using
        End Sub

        ''' <summary>PLINE: points until Enter; a polyline in the current space on the current layer, colour and linetype.</summary>
        Private Shared Sub PLine()
            Dim db = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
            Dim pts As New List(Of Point3d)
            Dim p As Point3d
            Do While ReadPoint(If(pts.Count = 0, "Specify start point: ", "Specify next point: "), p)
                pts.Add(p)
            Loop
            If pts.Count < 2 Then Return
            Using tr = db.TransactionManager.StartTransaction()
                Dim pl As New Polyline With {.LayerId = db.Clayer, .Color = db.Cecolor,
                                             .Linetype = CType(tr.GetObject(db.Celtype, OpenMode.ForRead), LinetypeTableRecord).Name}
                For i = 0 To pts.Count - 1
                    pl.AddVertexAt(i, New Point2d(pts(i).X, pts(i).Y), 0, 0, 0)
                Next
                CType(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord).AppendEntity(pl)
                tr.AddNewlyCreatedDBObject(pl, True)
                tr.Commit()
            End Using
        End Sub

        ''' <summary>False on Enter, cancel or a line that is no point.</summary>
        Private Shared Function ReadPoint(prompt As String, ByRef p As Point3d) As Boolean
            Dim line = ReadLine(prompt)
            Return line IsNot Nothing AndAlso Bricscad.EditorInput.Editor.ParsePoint(line, p)
        End Function
    End Class
End Namespace
