' Stand-in for the CAD host's API, namespace Teigha.DatabaseServices (drawing file): the stand-in's
' own plain text form of a drawing, written by Database.SaveAs and read by Database.ReadDwgFile.
'
'   STANDIN-DRAWING 1
'   HEADER <TAB> HandSeed=3A <TAB> BlockTable=1 <TAB> ... <TAB> CurrentLayout=Model
'   <TYPE> <TAB> <handle, hex> <TAB> Owner=<hex> <TAB> Name=value <TAB> ...
'
' One object a line, TYPE its DXF name (BLOCK_RECORD, LAYER, INSERT, ATTRIB, TEXT, ...). Object
' references are hex handles ("" = none), lists of them are separated by spaces, lists of names
' (dictionary keys) by ";"; points are "x,y,z", point lists "x,y,z;x,y,z";
' colours "BYLAYER", "BYBLOCK", an index or "r,g,b". In values "\" "\t" "\n" "\r" escape the
' backslash, tab and line breaks. Erased objects are not written.
Imports Teigha.Geometry
Imports System.Globalization
Namespace Global.Teigha.DatabaseServices
    Friend Module DwgFile
        Private Const Signature As String = "STANDIN-DRAWING 1"

        ''' <summary>Writes the drawing; a file that can't be written fails (Teigha.Runtime.Exception).</summary>
        Sub Write(db As Database, fileName As String)
            Dim lines As New List(Of String) From {Signature}
            Dim header As New DwgFiler(db)
            db.FileHeader(header)
            lines.Add("HEADER" & vbTab & String.Join(vbTab, header.Fields))
            For Each obj In db.AllObjects.Where(Function(o) Not o.IsErased).OrderBy(Function(o) o.Handle.Value).ToList()
                Dim f As New DwgFiler(db)
                f.Item("Owner", obj.Owner)
                obj.File(f)
                lines.Add(obj.DxfName & vbTab & obj.Handle.ToString() & vbTab & String.Join(vbTab, f.Fields))
            Next
            Try
                IO.File.WriteAllLines(fileName, lines, New Text.UTF8Encoding(False))
            Catch ex As Exception When TypeOf ex Is IO.IOException OrElse TypeOf ex Is UnauthorizedAccessException OrElse TypeOf ex Is ArgumentException
                Throw New Teigha.Runtime.Exception("eFileAccessErr: " & fileName & ": " & ex.Message)
            End Try
        End Sub

        ''' <summary>Replaces the database's contents with the file's; a missing, foreign or broken file fails (Teigha.Runtime.Exception).</summary>
        Sub Read(db As Database, fileName As String)
            If String.IsNullOrEmpty(fileName) OrElse Not IO.File.Exists(fileName) Then Throw New Teigha.Runtime.Exception("eFileNotFound: " & fileName)
            Try
                Dim lines = IO.File.ReadAllLines(fileName, Text.Encoding.UTF8)
                If lines.Length < 2 OrElse lines(0) <> Signature OrElse Not lines(1).StartsWith("HEADER") Then Throw New Teigha.Runtime.Exception("eBadDwgHeader: " & fileName)
                db.Clear()
                For Each line In lines.Skip(2).Where(Function(l) l <> "")
                    Dim parts = line.Split(ControlChars.Tab)
                    Dim obj = Create(parts(0))
                    Dim f As New DwgFiler(db, parts.Skip(2))
                    Dim owner As ObjectId
                    f.Item("Owner", owner)
                    obj.File(f)
                    db.Insert(obj, Long.Parse(parts(1), NumberStyles.HexNumber), owner)
                Next
                db.FileHeader(New DwgFiler(db, lines(1).Split(ControlChars.Tab).Skip(1)))
            Catch ex As Exception When TypeOf ex IsNot Teigha.Runtime.Exception
                Throw New Teigha.Runtime.Exception("eBadDwgFile: " & fileName & ": " & ex.Message)
            End Try
            db.FileNameValue = fileName
            For Each xref In db.AllObjects.OfType(Of BlockTableRecord)().Where(Function(b) b.XrefFlag).ToList()
                xref.Resolve()
            Next
        End Sub

        Private Function Create(type As String) As DBObject
            Select Case type
                Case "BLOCKTABLE" : Return New BlockTable
                Case "LAYERTABLE" : Return New LayerTable
                Case "STYLETABLE" : Return New TextStyleTable
                Case "LTYPETABLE" : Return New LinetypeTable
                Case "DICTIONARY" : Return New DBDictionary
                Case "BLOCK_RECORD" : Return New BlockTableRecord
                Case "LAYER" : Return New LayerTableRecord
                Case "STYLE" : Return New TextStyleTableRecord
                Case "LTYPE" : Return New LinetypeTableRecord
                Case "LAYOUT" : Return New Layout
                Case "PLOTSETTINGS" : Return New PlotSettings(False)
                Case "TEXT" : Return New DBText
                Case "ATTDEF" : Return New AttributeDefinition
                Case "ATTRIB" : Return New AttributeReference
                Case "INSERT" : Return New BlockReference
                Case "MTEXT" : Return New MText
                Case "LINE" : Return New Line
                Case "LWPOLYLINE" : Return New Polyline
                Case "VIEWPORT" : Return New Viewport
                Case "DIMENSION" : Return New AlignedDimension
                Case "SEQEND" : Return New SequenceEnd
            End Select
            Throw New Teigha.Runtime.Exception("eBadDwgFile: unknown object type " & type)
        End Function
    End Module

    ''' <summary>
    ''' Writes a field ("Name=value") or, when made with the fields of a line, reads it back into the
    ''' same variable: each object lists its fields once (DBObject.File) for both directions.
    ''' A field missing from the line leaves the variable as it is.
    ''' </summary>
    Friend Class DwgFiler
        Private ReadOnly db As Database
        Private ReadOnly values As Dictionary(Of String, String)
        Friend ReadOnly Fields As New List(Of String)
        Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

        Private ReadOnly keepErased As Boolean

        ''' <summary>For writing; keepErased keeps references to erased objects (a transaction's saved state).</summary>
        Friend Sub New(db As Database, Optional keepErased As Boolean = False)
            Me.db = db
            Me.keepErased = keepErased
        End Sub
        Friend Sub New(db As Database, fields As IEnumerable(Of String))
            Me.db = db
            values = New Dictionary(Of String, String)
            For Each field In fields
                Dim i = field.IndexOf("="c)
                If i > 0 Then values(field.Substring(0, i)) = Unescape(field.Substring(i + 1))
            Next
        End Sub

        ''' <summary>Writes text, or replaces it with the value read; False when reading and the field is missing.</summary>
        Private Function Text(name As String, ByRef value As String) As Boolean
            If values Is Nothing Then
                Fields.Add(name & "=" & Escape(value))
                Return True
            End If
            Return values.TryGetValue(name, value)
        End Function

        Sub Item(name As String, ByRef value As String)
            Text(name, value)
        End Sub
        Sub Item(name As String, ByRef value As Double)
            Dim s = value.ToString("R", Inv)
            If Text(name, s) Then value = Double.Parse(s, Inv)
        End Sub
        Sub Item(name As String, ByRef value As Integer)
            Dim s = value.ToString(Inv)
            If Text(name, s) Then value = Integer.Parse(s, Inv)
        End Sub
        Sub Item(name As String, ByRef value As Long)
            Dim s = value.ToString(Inv)
            If Text(name, s) Then value = Long.Parse(s, Inv)
        End Sub
        ''' <summary>Enumerations, by their number.</summary>
        Sub Item(Of T As {Structure, IConvertible})(name As String, ByRef value As T)
            Dim s = Convert.ToInt32(value).ToString(Inv)
            If Text(name, s) Then value = CType([Enum].ToObject(GetType(T), Integer.Parse(s, Inv)), T)
        End Sub
        Sub Item(name As String, ByRef value As Boolean)
            Dim s = If(value, "1", "0")
            If Text(name, s) Then value = s = "1"
        End Sub
        Sub Item(name As String, ByRef value As Point3d)
            Dim s = Join(value.X, value.Y, value.Z)
            If Text(name, s) Then
                Dim d = Numbers(s)
                value = New Point3d(d(0), d(1), d(2))
            End If
        End Sub
        Sub Item(name As String, ByRef value As Point2d)
            Dim s = Join(value.X, value.Y)
            If Text(name, s) Then value = New Point2d(Numbers(s)(0), Numbers(s)(1))
        End Sub
        Sub Item(name As String, ByRef value As Vector3d)
            Dim s = Join(value.X, value.Y, value.Z)
            If Text(name, s) Then
                Dim d = Numbers(s)
                value = New Vector3d(d(0), d(1), d(2))
            End If
        End Sub
        Sub Item(name As String, ByRef value As Scale3d)
            Dim s = Join(value.X, value.Y, value.Z)
            If Text(name, s) Then
                Dim d = Numbers(s)
                value = New Scale3d(d(0), d(1), d(2))
            End If
        End Sub
        Sub Item(name As String, ByRef value As Teigha.Colors.Color)
            Dim s = value.ToString()
            If Text(name, s) Then value = Teigha.Colors.Color.Parse(s)
        End Sub
        Sub Item(name As String, ByRef value As ObjectId)
            Dim s = Ref(value)
            If Text(name, s) Then value = Ref(s)
        End Sub
        ''' <summary>Ids of missing objects, and of erased ones unless keepErased, are left out.</summary>
        Sub Item(name As String, ByRef value As List(Of ObjectId))
            Dim s = String.Join(" ", value.Where(Function(i) i.IsValid AndAlso (keepErased OrElse Not i.IsErased)).Select(Function(i) Ref(i)))
            If Text(name, s) Then value = s.Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(h) Ref(h)).ToList()
        End Sub
        Sub Item(name As String, ByRef value As List(Of Point3d))
            Dim s = String.Join(";", value.Select(Function(p) Join(p.X, p.Y, p.Z)))
            If Text(name, s) Then value = s.Split({";"c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(p) Numbers(p)).Select(Function(d) New Point3d(d(0), d(1), d(2))).ToList()
        End Sub
        Sub Item(name As String, ByRef value As List(Of String))
            Dim s = String.Join(";", value)
            If Text(name, s) Then value = s.Split({";"c}, StringSplitOptions.RemoveEmptyEntries).ToList()
        End Sub

        ''' <summary>The handle; a reference into another database (a copied entity's text style) is dropped.</summary>
        Private Function Ref(id As ObjectId) As String
            Return If(id.Database IsNot db, "", id.Handle.ToString())
        End Function
        Private Function Ref(handle As String) As ObjectId
            Return If(handle = "", ObjectId.Null, New ObjectId(db, Long.Parse(handle, NumberStyles.HexNumber)))
        End Function
        Private Shared Function Join(ParamArray numbers As Double()) As String
            Return String.Join(",", numbers.Select(Function(d) d.ToString("R", Inv)))
        End Function
        Private Shared Function Numbers(s As String) As Double()
            Return s.Split(","c).Select(Function(p) Double.Parse(p, Inv)).ToArray()
        End Function
        Private Shared Function Escape(s As String) As String
            Return If(s, "").Replace("\", "\\").Replace(vbTab, "\t").Replace(vbLf, "\n").Replace(vbCr, "\r")
        End Function
        Private Shared Function Unescape(s As String) As String
            Dim sb As New Text.StringBuilder
            Dim i = 0
            While i < s.Length
                If s(i) = "\"c AndAlso i + 1 < s.Length Then
                    i += 1
                    Select Case s(i)
                        Case "t"c : sb.Append(vbTab)
                        Case "n"c : sb.Append(vbLf)
                        Case "r"c : sb.Append(vbCr)
                        Case Else : sb.Append(s(i))
                    End Select
                Else
                    sb.Append(s(i))
                End If
                i += 1
            End While
            Return sb.ToString()
        End Function
    End Class
End Namespace
