' Stand-in for the CAD host's API, namespace Teigha.DatabaseServices (core): object ids and handles,
' the in-memory drawing database, transactions with roll-back, and the object collections.
' Entities are in Teigha.DatabaseServices.Entities.vb, tables and layouts in
' Teigha.DatabaseServices.Tables.vb, the drawing file in Teigha.DatabaseServices.File.vb.
Imports Teigha.Geometry
Imports Teigha.Runtime
Namespace Global.Teigha.DatabaseServices
    ''' <summary>
    ''' Imitates the host's core database API in memory. ObjectIds resolve through their Database's
    ''' handle dictionary. The top Transaction records each object's first-seen field state and
    ''' writes it back on Abort. ObjectAppended and ObjectModified fire when the outermost
    ''' transaction commits, or at once when no transaction is open.
    ''' </summary>
    Public Structure Handle
        Public Sub New(value As Long)
            Me.Value = value
        End Sub
        Public ReadOnly Property Value As Long
        Public Overrides Function ToString() As String
            Return Value.ToString("X")
        End Function
    End Structure

    ''' <summary>Names an object of a database by its handle; Null has no database.</summary>
    Public Structure ObjectId
        Private ReadOnly db As Database
        Private ReadOnly h As Long

        Friend Sub New(db As Database, handle As Long)
            Me.db = db
            h = handle
        End Sub

        Public Shared ReadOnly Property Null As ObjectId
            Get
                Return New ObjectId()
            End Get
        End Property
        Public ReadOnly Property IsNull As Boolean
            Get
                Return db Is Nothing
            End Get
        End Property
        Public ReadOnly Property IsValid As Boolean
            Get
                Return Target IsNot Nothing
            End Get
        End Property
        Public ReadOnly Property IsErased As Boolean
            Get
                Return Target IsNot Nothing AndAlso Target.IsErased
            End Get
        End Property
        Public ReadOnly Property ObjectClass As RXClass
            Get
                Return If(Target Is Nothing, Nothing, New RXClass(Target.DxfName))
            End Get
        End Property
        Public ReadOnly Property Database As Database
            Get
                Return db
            End Get
        End Property
        Public ReadOnly Property Handle As Handle
            Get
                Return New Handle(h)
            End Get
        End Property
        Friend ReadOnly Property Target As DBObject
            Get
                Return If(db Is Nothing, Nothing, db.Lookup(h))
            End Get
        End Property
        ''' <summary>Opens the object in its database's top transaction (or directly when there is none).</summary>
        Public Function GetObject(mode As OpenMode) As DBObject
            If db Is Nothing Then Throw New Teigha.Runtime.Exception("eNullObjectId")
            Dim tr = db.TransactionManager.TopTransaction
            Return If(tr Is Nothing, db.Open(Me, mode), tr.GetObject(Me, mode))
        End Function
        Public Overrides Function ToString() As String
            Return "(" & h & ")"
        End Function
        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is ObjectId AndAlso Me = DirectCast(obj, ObjectId)
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return h.GetHashCode()
        End Function
        Public Shared Operator =(a As ObjectId, b As ObjectId) As Boolean
            Return a.db Is b.db AndAlso a.h = b.h
        End Operator
        Public Shared Operator <>(a As ObjectId, b As ObjectId) As Boolean
            Return Not a = b
        End Operator
    End Structure

    Public Class ObjectIdCollection
        Inherits Teigha.Runtime.DisposableWrapper
        Implements System.Collections.IEnumerable
        Private ReadOnly items As New List(Of ObjectId)
        Public Sub New()
        End Sub
        Public Sub New(ids As ObjectId())
            items.AddRange(ids)
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return items.Count
            End Get
        End Property
        Default Public Property Item(index As Integer) As ObjectId
            Get
                Return items(index)
            End Get
            Set(value As ObjectId)
                items(index) = value
            End Set
        End Property
        Public Function Add(id As ObjectId) As Integer
            items.Add(id)
            Return items.Count - 1
        End Function
        Public Sub Remove(id As ObjectId)
            items.Remove(id)
        End Sub
        Public Function Contains(id As ObjectId) As Boolean
            Return items.Contains(id)
        End Function
        Public Sub Clear()
            items.Clear()
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return items.GetEnumerator()
        End Function
    End Class

    Public Class DBObjectCollection
        Inherits Teigha.Runtime.DisposableWrapper
        Implements System.Collections.IEnumerable
        Private ReadOnly items As New List(Of DBObject)
        Public Sub New()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return items.Count
            End Get
        End Property
        Default Public Property Item(index As Integer) As DBObject
            Get
                Return items(index)
            End Get
            Set(value As DBObject)
                items(index) = value
            End Set
        End Property
        Public Function Add(o As DBObject) As Integer
            items.Add(o)
            Return items.Count - 1
        End Function
        Public Sub Remove(o As DBObject)
            items.Remove(o)
        End Sub
        Public Sub RemoveAt(index As Integer)
            items.RemoveAt(index)
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return items.GetEnumerator()
        End Function
    End Class

    Public MustInherit Class Drawable
        Inherits Teigha.Runtime.RXObject
    End Class

    ''' <summary>An object of a drawing database. Detached objects (made with New or Clone) have a null ObjectId.</summary>
    Public MustInherit Class DBObject
        Inherits Teigha.DatabaseServices.Drawable
        Friend Id As ObjectId
        Friend Owner As ObjectId
        Friend Erased As Boolean
        Friend WriteEnabled As Boolean

        ''' <summary>The DXF type name ("TEXT", "INSERT", ...), also the record type of the drawing file.</summary>
        Friend MustOverride ReadOnly Property DxfName As String

        Public ReadOnly Property ObjectId As ObjectId
            Get
                Return Id
            End Get
        End Property
        Public ReadOnly Property OwnerId As ObjectId
            Get
                Return Owner
            End Get
        End Property
        Public ReadOnly Property Database As Database
            Get
                Return Id.Database
            End Get
        End Property
        Public ReadOnly Property Handle As Handle
            Get
                Return Id.Handle
            End Get
        End Property
        Public ReadOnly Property IsWriteEnabled As Boolean
            Get
                Return WriteEnabled OrElse Id.IsNull
            End Get
        End Property
        Public ReadOnly Property IsErased As Boolean
            Get
                Return Erased
            End Get
        End Property
        Public ReadOnly Property IsAProxy As Boolean
            Get
                ' Always False in this stub, whereas the host returns True for a proxy object that
                ' stands in for an object whose defining application is not loaded.
                Return False
            End Get
        End Property
        ''' <summary>The COM wrapper of the object.</summary>
        Public Overridable ReadOnly Property AcadObject As Object
            Get
                ' Gives back the managed object itself, unlike the host, which gives its COM
                ' automation object here.
                Return Me
            End Get
        End Property
        ''' <summary>Opens the object for write; one already open for write fails, as in the host.</summary>
        Public Sub UpgradeOpen()
            If WriteEnabled Then Throw New Teigha.Runtime.Exception("eWasOpenedForWrite")
            Touch()
        End Sub
        Public Sub [Erase]()
            [Erase](True)
        End Sub
        ''' <summary>Records a change made through one of the object's own members.</summary>
        Friend Sub Touch()
            If Not Id.IsNull Then Database.Touch(Me, False)
        End Sub
        Public Sub [Erase](eraseIt As Boolean)
            Touch()
            Erased = eraseIt
        End Sub
        ''' <summary>The object's fields as the drawing file has them (erased ones kept), for a transaction to put back.</summary>
        Friend Function SaveState() As List(Of String)
            Dim f As New DwgFiler(Database, True)
            f.Item("Erased", Erased)
            File(f)
            Return f.Fields
        End Function
        Friend Sub LoadState(state As List(Of String))
            Dim f As New DwgFiler(Database, state)
            f.Item("Erased", Erased)
            File(f)
        End Sub
        ''' <summary>A copy of the object's state, sharing nothing mutable with it (lists are copied).</summary>
        Friend Overridable Function CopyState() As DBObject
            Return DirectCast(MemberwiseClone(), DBObject)
        End Function
        ''' <summary>A detached copy of the same run-time type.</summary>
        Public Overrides Function Clone() As Object
            Dim c = CopyState()
            c.Id = ObjectId.Null
            c.Owner = ObjectId.Null
            c.Erased = False
            c.WriteEnabled = False
            Return c
        End Function
        ''' <summary>Writes or reads the object's fields (see DwgFiler).</summary>
        Friend Overridable Sub File(f As DwgFiler)
        End Sub
    End Class

    Public Class ObjectEventArgs
        Inherits System.EventArgs
        Friend Sub New(obj As DBObject)
            DBObject = obj
        End Sub
        Public ReadOnly Property DBObject As DBObject
    End Class

    Public Delegate Sub ObjectEventHandler(sender As Object, e As ObjectEventArgs)

    Public Class HostApplicationServices
        Public Shared Property WorkingDatabase As Database
    End Class

    ''' <summary>An in-memory drawing: objects by handle, the tables, the header values.</summary>
    Public Class Database
        Inherits Teigha.Runtime.DisposableWrapper
        Private ReadOnly objects As New Dictionary(Of Long, DBObject)
        Friend NextHandle As Long = 1
        Friend FileNameValue As String = ""
        Friend CurrentLayoutName As String = "Model"
        Private ReadOnly manager As TransactionManager

        Public Sub New(buildDefaultDrawing As Boolean, noDocument As Boolean)
            manager = New TransactionManager(Me)
            If buildDefaultDrawing Then BuildDefault()
        End Sub

        Public Event ObjectAppended As ObjectEventHandler
        Public Event ObjectModified As ObjectEventHandler

        Public ReadOnly Property Filename As String
            Get
                Return FileNameValue
            End Get
        End Property
        Public ReadOnly Property BlockTableId As ObjectId
        Public ReadOnly Property LayerTableId As ObjectId
        Public ReadOnly Property TextStyleTableId As ObjectId
        Public ReadOnly Property LinetypeTableId As ObjectId
        Public ReadOnly Property LayoutDictionaryId As ObjectId
        Public Property Clayer As ObjectId
        Public Property Celtype As ObjectId
        Public Property Textstyle As ObjectId
        Public Property Insunits As UnitsValue
        Public Property Orthomode As Boolean
        Public Property Mirrtext As Boolean
        Public Property Cecolor As Teigha.Colors.Color = Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByLayer, 256)
        Public Property Celtscale As Double = 1
        Public ReadOnly Property TransactionManager As TransactionManager
            Get
                Return manager
            End Get
        End Property

        ''' <summary>Model space while the Model layout is current, else the current layout's block.</summary>
        Public ReadOnly Property CurrentSpaceId As ObjectId
            Get
                Return Layouts().First(Function(l) l.LayoutName = CurrentLayoutName).BlockTableRecordId
            End Get
        End Property

        Public ReadOnly Property Extmin As Point3d
            Get
                Return ModelExtents().MinPoint
            End Get
        End Property
        Public ReadOnly Property Extmax As Point3d
            Get
                Return ModelExtents().MaxPoint
            End Get
        End Property

        ''' <summary>The extents of the model-space entities; (1E20, ...) to (-1E20, ...) when there are none.</summary>
        Private Function ModelExtents() As Extents3d
            Dim ext As New Extents3d(New Point3d(1.0E+20, 1.0E+20, 1.0E+20), New Point3d(-1.0E+20, -1.0E+20, -1.0E+20))
            Dim ms = DirectCast(Table(BlockTableId)(BlockTableRecord.ModelSpace).Target, BlockTableRecord)
            For Each ent In ms.Entities()
                ent.AddToExtents(ext)
            Next
            Return ext
        End Function

        Public Function GetObjectId(createIfNotFound As Boolean, objHandle As Handle, identifier As Integer) As ObjectId
            ' createIfNotFound and identifier are ignored, so an unknown handle always throws
            ' here; the host, given createIfNotFound True, makes an id for the handle instead.
            If Not objects.ContainsKey(objHandle.Value) Then Throw New Teigha.Runtime.Exception("eUnknownHandle")
            Return New ObjectId(Me, objHandle.Value)
        End Function

        Public Sub ReadDwgFile(fileName As String, mode As System.IO.FileShare, allowCPConversion As Boolean, password As String)
            ' The share mode, code-page flag and password are ignored in this stub, whereas the
            ' host uses the password to open an encrypted drawing.
            DwgFile.Read(Me, fileName)
        End Sub
        Public Sub ReadDwgFile(fileName As String, mode As FileOpenMode, allowCPConversion As Boolean, password As String)
            DwgFile.Read(Me, fileName)
        End Sub
        Public Sub SaveAs(fileName As String, version As DwgVersion)
            ' The version argument is ignored, so every save is written the same way, whereas the
            ' host writes the drawing in the DWG version asked for.
            DwgFile.Write(Me, fileName)
            FileNameValue = fileName
        End Sub
        Public Sub Save()
            SaveAs(FileNameValue, DwgVersion.Current)
        End Sub
        ''' <summary>The file is read whole by ReadDwgFile, so there is nothing left to close.</summary>
        Public Sub CloseInput(closeFile As Boolean)
        End Sub

        ''' <summary>Adds an xref block named blockName for the drawing fileName and resolves it.</summary>
        Public Function AttachXref(fileName As String, blockName As String) As ObjectId
            Dim xref As New BlockTableRecord With {.Name = blockName, .PathName = fileName, .XrefFlag = True}
            Dim id = DirectCast(Table(BlockTableId), BlockTable).Add(xref)
            xref.Resolve()
            Return id
        End Function

        ''' <summary>Loads a linetype: the standard names of acad.lin/acadiso.lin are built in.</summary>
        Public Sub LoadLineTypeFile(lineTypeName As String, fileName As String)
            Dim linetypes = DirectCast(Table(LinetypeTableId), LinetypeTable)
            ' fileName is never opened; only built-in standard names matching lineTypeName as a
            ' Like pattern can load, whereas the host reads the definitions from the named .lin
            ' file.
            Dim known = LinetypeTableRecord.StandardNames().Where(Function(n) n Like lineTypeName.ToUpperInvariant()).ToList()
            If known.Count = 0 Then Throw New Teigha.Runtime.Exception("eUndefinedLineType: " & lineTypeName)
            For Each name In known
                If Not linetypes.Has(name) Then linetypes.Add(New LinetypeTableRecord With {.Name = name})
            Next
        End Sub

        ' ---- the model behind the objects ----

        Friend Function Lookup(handle As Long) As DBObject
            Dim obj As DBObject = Nothing
            objects.TryGetValue(handle, obj)
            Return obj
        End Function

        Friend ReadOnly Property AllObjects As IEnumerable(Of DBObject)
            Get
                Return objects.Values
            End Get
        End Property

        ''' <summary>Empties the database before a file is read into it.</summary>
        Friend Sub Clear()
            objects.Clear()
            NextHandle = 1
        End Sub

        ''' <summary>Puts an object read from a file under its own handle (no events).</summary>
        Friend Sub Insert(obj As DBObject, handle As Long, ownerId As ObjectId)
            obj.Id = New ObjectId(Me, handle)
            obj.Owner = ownerId
            objects(handle) = obj
            NextHandle = Math.Max(NextHandle, handle + 1)
        End Sub

        ''' <summary>The header values of the drawing file.</summary>
        Friend Sub FileHeader(f As DwgFiler)
            f.Item("HandSeed", NextHandle)
            f.Item("BlockTable", _BlockTableId)
            f.Item("LayerTable", _LayerTableId)
            f.Item("TextStyleTable", _TextStyleTableId)
            f.Item("LinetypeTable", _LinetypeTableId)
            f.Item("LayoutDictionary", _LayoutDictionaryId)
            f.Item("Clayer", Clayer)
            f.Item("Celtype", Celtype)
            f.Item("Textstyle", Textstyle)
            f.Item("Insunits", Insunits)
            f.Item("Orthomode", Orthomode)
            f.Item("Mirrtext", Mirrtext)
            f.Item("Cecolor", Cecolor)
            f.Item("Celtscale", Celtscale)
            f.Item("CurrentLayout", CurrentLayoutName)
        End Sub

        Friend Function Table(id As ObjectId) As SymbolTable
            Return DirectCast(id.Target, SymbolTable)
        End Function

        Friend Function Layouts() As IEnumerable(Of Layout)
            Return DirectCast(LayoutDictionaryId.Target, DBDictionary).Ids().Select(Function(i) DirectCast(i.Target, Layout))
        End Function

        ''' <summary>Gives obj the next handle and adds it.</summary>
        Friend Function AddObject(obj As DBObject, ownerId As ObjectId) As ObjectId
            If Not obj.Id.IsNull Then Throw New Teigha.Runtime.Exception("eAlreadyInDb")
            Insert(obj, NextHandle, ownerId)
            Touch(obj, True)
            Return obj.Id
        End Function

        ''' <summary>Puts back, in place, the state a transaction saw first (Nothing: the object was new and goes).</summary>
        Friend Sub Restore(handle As Long, state As List(Of String))
            If state Is Nothing Then objects.Remove(handle) Else objects(handle).LoadState(state)
        End Sub

        ''' <summary>Records a new or changed object in the top transaction; without one the event fires at once.</summary>
        Friend Sub Touch(obj As DBObject, isNew As Boolean)
            Dim tr = manager.TopTransaction
            If tr IsNot Nothing Then
                tr.Note(obj, isNew)
            Else
                Raise(obj, isNew)
            End If
        End Sub

        Friend Sub Raise(obj As DBObject, isNew As Boolean)
            If isNew Then
                RaiseEvent ObjectAppended(Me, New ObjectEventArgs(obj))
            Else
                RaiseEvent ObjectModified(Me, New ObjectEventArgs(obj))
            End If
        End Sub

        ''' <summary>Opens an object (of its own database); ForWrite on an erased or unknown object fails.</summary>
        Friend Function Open(id As ObjectId, mode As OpenMode) As DBObject
            If id.Database IsNot Me AndAlso id.Database IsNot Nothing Then Return id.Database.Open(id, mode)
            Dim obj = id.Target
            If obj Is Nothing Then Throw New Teigha.Runtime.Exception("eInvalidObjectId")
            If mode = OpenMode.ForWrite Then
                If obj.IsErased Then Throw New Teigha.Runtime.Exception("eWasErased")
                Touch(obj, False)
            End If
            Return obj
        End Function

        ''' <summary>The default drawing: tables, layer "0", style "Standard", linetypes, model and paper space with their layouts.</summary>
        Private Sub BuildDefault()
            _BlockTableId = AddObject(New BlockTable, ObjectId.Null)
            _LayerTableId = AddObject(New LayerTable, ObjectId.Null)
            _TextStyleTableId = AddObject(New TextStyleTable, ObjectId.Null)
            _LinetypeTableId = AddObject(New LinetypeTable, ObjectId.Null)
            _LayoutDictionaryId = AddObject(New DBDictionary, ObjectId.Null)
            Dim linetypes = DirectCast(Table(LinetypeTableId), LinetypeTable)
            linetypes.Add(New LinetypeTableRecord With {.Name = "ByBlock"})
            Celtype = linetypes.Add(New LinetypeTableRecord With {.Name = "ByLayer"})
            Dim continuous = linetypes.Add(New LinetypeTableRecord With {.Name = "Continuous"})
            Clayer = Table(LayerTableId).Add(New LayerTableRecord With {.Name = "0", .LinetypeObjectId = continuous})
            Textstyle = Table(TextStyleTableId).Add(New TextStyleTableRecord With {.Name = "Standard", .FileName = "txt"})
            Dim blocks = Table(BlockTableId)
            Dim layouts = DirectCast(LayoutDictionaryId.Target, DBDictionary)
            For Each spaceName In {BlockTableRecord.ModelSpace, BlockTableRecord.PaperSpace}
                Dim btrId = blocks.Add(New BlockTableRecord With {.Name = spaceName})
                Dim layout As New Layout(spaceName = BlockTableRecord.ModelSpace) With {.LayoutName = If(spaceName = BlockTableRecord.ModelSpace, "Model", "Layout1"), .BlockTableRecordId = btrId, .TabOrder = layouts.Count}
                DirectCast(btrId.Target, BlockTableRecord).LayoutIdValue = layouts.SetAt(layout.LayoutName, AddObject(layout, LayoutDictionaryId))
            Next
        End Sub
    End Class

    Public Class TransactionManager
        Inherits Teigha.Runtime.RXObject
        Private ReadOnly db As Database
        Friend ReadOnly Active As New List(Of Transaction)
        Friend Sub New(db As Database)
            Me.db = db
        End Sub
        Public Function StartTransaction() As Transaction
            Dim tr As New Transaction(db, TopTransaction)
            Active.Add(tr)
            Return tr
        End Function
        Public ReadOnly Property TopTransaction As Transaction
            Get
                Return Active.LastOrDefault()
            End Get
        End Property
        Public ReadOnly Property NumberOfActiveTransactions As Integer
            Get
                Return Active.Count
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Keeps the first state (its fields) of each object it opened for write or made (Nothing for new ones).
    ''' Commit hands them to the enclosing transaction, or fires ObjectAppended/ObjectModified when it
    ''' is the outermost; Abort, or Dispose without Commit, puts them back in place and drops the new ones.
    ''' </summary>
    Public Class Transaction
        Inherits Teigha.Runtime.RXObject
        Private ReadOnly db As Database
        Private ReadOnly parent As Transaction
        Private ReadOnly firstStates As New Dictionary(Of Long, List(Of String))
        Private ReadOnly created As New List(Of Long)
        Private ReadOnly modified As New List(Of Long)
        Private ended As Boolean

        Friend Sub New(db As Database, parent As Transaction)
            Me.db = db
            Me.parent = parent
        End Sub

        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            Return db.Open(id, mode)
        End Function

        ''' <summary>New objects are recorded when they are appended to their owner; this only checks.</summary>
        Public Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
            If add AndAlso obj.Id.IsNull Then Throw New Teigha.Runtime.Exception("eNoDatabase")
        End Sub

        Friend Sub Note(obj As DBObject, isNew As Boolean)
            Dim h = obj.Handle.Value
            If isNew Then
                If Not firstStates.ContainsKey(h) Then firstStates(h) = Nothing
                created.Add(h)
            ElseIf Not firstStates.ContainsKey(h) Then
                firstStates(h) = obj.SaveState()
                modified.Add(h)
            End If
            obj.WriteEnabled = True
        End Sub

        Public Sub Commit()
            If ended Then Throw New Teigha.Runtime.Exception("eInvalidInput: transaction already ended")
            Finish()
            If parent IsNot Nothing Then
                For Each kv In firstStates
                    If Not parent.firstStates.ContainsKey(kv.Key) Then parent.firstStates(kv.Key) = kv.Value
                Next
                parent.created.AddRange(created)
                parent.modified.AddRange(modified.Where(Function(h) Not parent.modified.Contains(h)))
                Return
            End If
            For Each h In created
                Dim obj = db.Lookup(h)
                If obj IsNot Nothing Then db.Raise(obj, True)
            Next
            For Each h In modified.Where(Function(m) Not created.Contains(m))
                Dim obj = db.Lookup(h)
                If obj IsNot Nothing Then db.Raise(obj, False)
            Next
        End Sub

        Public Sub Abort()
            If ended Then Return
            While db.TransactionManager.TopTransaction IsNot Me
                db.TransactionManager.TopTransaction.Abort()
            End While
            For Each kv In firstStates
                db.Restore(kv.Key, kv.Value)
            Next
            Finish()
        End Sub

        Private Sub Finish()
            ended = True
            db.TransactionManager.Active.Remove(Me)
            If parent Is Nothing Then
                For Each h In firstStates.Keys
                    Dim obj = db.Lookup(h)
                    If obj IsNot Nothing Then obj.WriteEnabled = False
                Next
            End If
        End Sub

        Protected Overrides Sub DeleteUnmanagedObject()
            Abort()
        End Sub
    End Class

    Public Enum DwgVersion
        Current = 0
    End Enum

    Public Enum FileOpenMode
        OpenForReadAndReadShare = 2
        OpenForReadAndAllShare = 3
        OpenTryForReadShare = 4
    End Enum

    Public Enum OpenMode
        ForRead = 0
        ForWrite = 1
    End Enum

    Public Enum UnitsValue
        Undefined = 0
        Millimeters = 4
    End Enum

End Namespace
