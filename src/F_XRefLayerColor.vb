' Lets the user recolor the layers that come from resolved external references in a drawing. The
' user either maps each distinct existing layer color to a new RGB color or gives each such layer
' its own color. setLayer reads the layer table in a read-only transaction and fills two
' PropertyGrids, one keyed by color text and one by layer name. setNewColor later walks the same
' layers under a document lock and writes the chosen colors from whichever grid the radio buttons
' select. setNewColor reads the grids that setLayer filled, so setLayer must run first on the same
' drawing, and ButtonPressed_OK tells the caller whether the dialog was closed through OK.
Imports System.ComponentModel
Imports TORTERIO.TORTERIOAcadConn
Imports TORTERIO.TORTERIOAcadConn.TORTERIOAcTools
Imports TORTERIO.TORTERIOTools
Imports TORTERIO.TORTERIOTools.TORTERIOTypeDescriptor
Imports TORTERIO.Symbolica.SymbolicaAcad

''' <summary>
''' The form object carries the grid contents from setLayer to setNewColor, so both calls must go to
''' the same instance.
''' </summary>
Public Class F_XRefLayerColor

    'Description: Form to define the mapping scheme for the color for Porting XRefLayers
    'Requires: TORTERIOTypeDescriptor, TORTERIOTools, TORTERIOAcadConn
    'Date: 30.08.07 - V2.2.4.1

    'VER: V2.0.1.4    DATE: 31.01.07    STATUS: REVIEWED

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Set by the OK and Cancel handlers, then cleared again by myShowAsDialog unless ShowDialog
    ''' also returned OK.
    ''' </summary>
    Private pButtonPressedOK As Boolean = False

    ''' <summary>
    ''' Sets Me.Location and returns it. CInt
    ''' rounds halves to even. Example: window at (100,50) sized 1600x900, form 438x473: centre
    ''' (900,500) minus (219,236) gives (681,264).
    ''' </summary>
    Public Function setLocation(ByRef AcadWindow As Bricscad.Windows.Window) As Point
        setLocation = New Point
        ' The result depends on Me.Width and Me.Height, so the form's final size must be set
        ' before this is called.
        Dim myLocation As Point = AcadVersionSpecific.getAppWindowLocation(AcadWindow)
        myLocation = Point.Add(myLocation, New Size(CInt(AcadVersionSpecific.getAppWindowSize(AcadWindow).Width / 2), CInt(AcadVersionSpecific.getAppWindowSize(AcadWindow).Height / 2)))
        myLocation = Point.Subtract(myLocation, New Size(CInt(Me.Width / 2), CInt(Me.Height / 2)))
        Me.Location = myLocation
        setLocation = myLocation
    End Function

    Public Function setLayer(ByRef AcadDocDB As Teigha.DatabaseServices.Database) As Boolean
        'Set the XREF layer list
        setLayer = False
        Dim myCurrentTrans As Teigha.DatabaseServices.Transaction = Nothing

        Try
            '----------- Variable definitions -----------------
            'List of XRef layer colors copied from PropertyGrid ColorList
            Dim myColorCollection As New Collection
            'List of XRef layers copied from PropertyGrid LayerList
            Dim myLayerCollection As New Collection

            ' ======================================================================================================
            ' 1: Start Transaction in currently active database
            ' ======================================================================================================
            myCurrentTrans = AcadDocDB.TransactionManager.StartTransaction

            ' ======================================================================================================
            ' 2: Read Layers in active document
            ' ======================================================================================================
            Dim myLayerTable As Teigha.DatabaseServices.LayerTable = CType(getObjectByObjectID(myCurrentTrans, AcadDocDB.LayerTableId, Teigha.DatabaseServices.OpenMode.ForRead), Teigha.DatabaseServices.LayerTable)
            'Loop trough all layers in database
            For Each myLayerTableRecordID As Teigha.DatabaseServices.ObjectId In myLayerTable
                ' Only valid, non-erased IDs are opened, so getObjectByObjectID is never asked for
                ' a deleted record.
                If myLayerTableRecordID.IsValid = True AndAlso myLayerTableRecordID.IsErased = False Then
                    Dim myLayerTableRecord As Teigha.DatabaseServices.LayerTableRecord = CType(getObjectByObjectID(myCurrentTrans, myLayerTableRecordID, Teigha.DatabaseServices.OpenMode.ForRead), Teigha.DatabaseServices.LayerTableRecord)
                    'Only list layers which are XRefdepended
                    If myLayerTableRecord.IsDependent = True AndAlso myLayerTableRecord.IsResolved = True Then
                        'If not yet in collection add layercolor and layername
                        If myColorCollection.Contains(myLayerTableRecord.Color.ToString) = False Then myColorCollection.Add(myLayerTableRecord.Color, myLayerTableRecord.Color.ToString, , )
                        ' Collection.Add throws on a duplicate key, so each Contains check keeps
                        ' one entry per key: three xref layers sharing one color give a single
                        ' color row but three layer rows.
                        If myLayerCollection.Contains(myLayerTableRecord.Name) = False Then myLayerCollection.Add(myLayerTableRecord, myLayerTableRecord.Name, , )
                    End If
                End If
            Next

            ' ======================================================================================================
            ' 3: Fill List with data
            ' ======================================================================================================
            If myColorCollection.Count > 0 AndAlso myLayerCollection.Count > 0 Then

                ' The grids are filled only when the loop found at least one xref layer, so on
                ' failure both SelectedObject values keep whatever they held before.
                Dim myColorList As New myColorList
                For Each myColor As Teigha.Colors.Color In myColorCollection
                    myColorList.AddProperty(myColor.ToString, myColor)
                Next
                ' Each distinct color becomes one editable property, named by the same
                ' Color.ToString text that setNewColor later uses as the lookup key.
                PG_LayerColors.SelectedObject = myColorList

                Dim myLayerList As New myLayerList
                For Each myLayerTableRecord As Teigha.DatabaseServices.LayerTableRecord In myLayerCollection
                    ' Each layer's row starts at the layer's current color, after black has been
                    ' swapped for the configured default.
                    myLayerList.AddProperty(myLayerTableRecord.Name, myLayerTableRecord.Color)
                Next
                PG_LayerColors2.SelectedObject = myLayerList

                'Command was completed successfully
                setLayer = True
            Else
                ' Returning False here tells the caller there is nothing to map, so the dialog has
                ' no content.
                TORTERIOMessaging.MessageAdd(Symbolica_UiMain.getResStr("No XRef-depending layers found"), "TORTERIO.Symbolica.F_XRefLayerColor.setLayer", Nothing, TORTERIOMessaging.MsgTypes.Exclamation, False, Nothing)
            End If

        Catch ex As Exception
            TORTERIOMessaging.MessageAdd(Symbolica_UiMain.getResStr("Error initializing XRef-ColorDialog"), "TORTERIO.Symbolica.F_XRefLayerColor.setLayer", ex, TORTERIOMessaging.MsgTypes.Exclamation, False, Nothing)
        Finally
            ' The transaction only reads and is never committed, so disposing it ends it without
            ' changing the database.
            If myCurrentTrans IsNot Nothing Then myCurrentTrans.Dispose() : myCurrentTrans = Nothing
        End Try

    End Function

    Public Function setNewColor(ByRef AcadDoc As Bricscad.ApplicationServices.Document) As Boolean
        ' Starts as True and becomes False only in the Catch, so a run that matches no layers
        ' still reports success.
        setNewColor = True
        Dim myDocLock As Bricscad.ApplicationServices.DocumentLock = Nothing
        Dim myCurrentTrans As Teigha.DatabaseServices.Transaction = Nothing

        Try
            '----------- Variable definitions -----------------
            'List of XRef layer colors copied from PropertyGrid ColorList
            Dim myColorList As myColorList = CType(PG_LayerColors.SelectedObject, myColorList)
            'List of XRef layers copied from PropertyGrid LayerList
            Dim myLayerList As myLayerList = CType(PG_LayerColors2.SelectedObject, myLayerList)

            ' ======================================================================================================
            ' 1: LockDocument and Start Transaction in currently active database
            ' ======================================================================================================
            myDocLock = AcadDoc.LockDocument
            ' The document lock is taken before the write transaction, and Finally releases them
            ' in reverse order: transaction first, then lock.
            myCurrentTrans = AcadDoc.TransactionManager.StartTransaction

            ' ======================================================================================================
            ' 2: Read Layer in active document
            ' ======================================================================================================
            Dim myLayerTable As Teigha.DatabaseServices.LayerTable = CType(getObjectByObjectID(myCurrentTrans, AcadDoc.Database.LayerTableId, Teigha.DatabaseServices.OpenMode.ForRead), Teigha.DatabaseServices.LayerTable)
            'Loop trough all layers in database
            For Each myLayerTableRecordID As Teigha.DatabaseServices.ObjectId In myLayerTable
                If myLayerTableRecordID.IsValid = True AndAlso myLayerTableRecordID.IsErased = False Then
                    ' Records are opened ForWrite here because their color may be reassigned
                    ' inside the same transaction.
                    Dim myLayerTableRecord As Teigha.DatabaseServices.LayerTableRecord = CType(getObjectByObjectID(myCurrentTrans, myLayerTableRecordID, Teigha.DatabaseServices.OpenMode.ForWrite), Teigha.DatabaseServices.LayerTableRecord)
                    'Only alter layers which are XRefdepended
                    If myLayerTableRecord.IsDependent = True AndAlso myLayerTableRecord.IsResolved = True Then
                        ' The same radio button that picks the visible panel decides which grid
                        ' supplies the new colors.
                        If RAD_ShowAsColorToColor.Checked = True Then
                            ' The key is the layer's current color text, which matches a grid
                            ' property only if the color is unchanged since setLayer ran. When the
                            ' lookup returns Nothing, If falls back to a new System.Drawing.Color
                            ' whose R, G and B are 0, so the layer becomes RGB 0,0,0.
                            Dim myNewColor As System.Drawing.Color = CType(If(myColorList(myLayerTableRecord.Color.ToString), New System.Drawing.Color), System.Drawing.Color)
                            ' FromRgb stores a true color, so even a layer whose grid value was
                            ' left untouched ends up with an RGB color rather than its previous
                            ' color kind.
                            myLayerTableRecord.Color = Teigha.Colors.Color.FromRgb(myNewColor.R, myNewColor.G, myNewColor.B)
                        Else
                            ' In layer mode the key is the layer name, so each xref layer gets its
                            ' own row's color.
                            Dim myNewColor As System.Drawing.Color = CType(If(myLayerList(myLayerTableRecord.Name), New System.Drawing.Color), System.Drawing.Color)
                            myLayerTableRecord.Color = Teigha.Colors.Color.FromRgb(myNewColor.R, myNewColor.G, myNewColor.B)
                        End If
                    End If
                End If
            Next

            'Save current DB state to TransactionLog
            myCurrentTrans.Commit()

        Catch ex As Exception
            TORTERIOMessaging.MessageAdd(Symbolica_UiMain.getResStr("Error assigning new colors to XRef-layer"), "TORTERIO.Symbolica.F_XRefLayerColor.setNewColor", ex, TORTERIOMessaging.MsgTypes.Exclamation, False, Nothing)
            ' Reaching the Catch skips Commit, so disposing the transaction in Finally discards
            ' every color change made in this call.
            setNewColor = False
        Finally
            If myCurrentTrans IsNot Nothing Then myCurrentTrans.Dispose() : myCurrentTrans = Nothing
            If myDocLock IsNot Nothing Then myDocLock.Dispose() : myDocLock = Nothing
        End Try
    End Function

    '-------------------------------------------------------------------------------
    '                            Control event handlers
    '-------------------------------------------------------------------------------
    Private Sub RAD_ShowAsLayerToColor_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RAD_ShowAsLayerToColor.CheckedChanged
        ' Brings the panel for the checked mode to the front, keeping the visible grid in step
        ' with the one setNewColor will read.
        If RAD_ShowAsColorToColor.Checked = True Then
            PAN_ColorToColor.BringToFront()
        Else
            PAN_LayerToColor.BringToFront()
        End If
    End Sub

    Private Sub CMD_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CMD_OK.Click
        pButtonPressedOK = True
    End Sub

    Private Sub CMD_Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CMD_Cancel.Click
        pButtonPressedOK = False
    End Sub

    Public Sub myShowAsDialog()
        ' ButtonPressed_OK ends up True only when ShowDialog returned OK and the OK handler ran.
        ' Closing by any other route leaves it False.
        If Me.ShowDialog() = DialogResult.OK AndAlso pButtonPressedOK = True Then
        Else
            pButtonPressedOK = False
        End If
    End Sub

    Public ReadOnly Property ButtonPressed_OK() As Boolean
        Get
            Return pButtonPressedOK
        End Get
    End Property

#End Region

#Region "Subclasses"
    'Helper class to make Truecolors 24bit editable in PropertyGrid control
    Private Class myColorList
        Inherits TORTERIOTypeDesc
        Public Overloads Sub AddProperty(ByVal Name As String, ByVal NewColor As Teigha.Colors.Color)
            Dim myNewColor As System.Drawing.Color
            ' Only the R, G and B of ColorValue are kept, so the grid always offers an opaque
            ' 24-bit color.
            myNewColor = System.Drawing.Color.FromArgb(NewColor.ColorValue.R, NewColor.ColorValue.G, NewColor.ColorValue.B)
            'Set every black to the default colour instead of ACAD_COLORDEF_0; greys and white keep their own
            If myNewColor.R = 0 AndAlso myNewColor.G = 0 AndAlso myNewColor.B = 0 Then
                ' A black layer therefore starts at the configured default. Confirming the dialog
                ' without edits recolors it to that default. A layer at 128,128,128 keeps
                ' 128,128,128.
                myNewColor = My.Settings.OMVspec_XRefLayerColorDefault
            End If
            ' The property's name and display text are both the color text, which is the key
            ' setNewColor looks up.
            MyBase.AddProperty(Name, Name, GetType(System.Drawing.Color), Name, myNewColor, "", Nothing, Nothing, False)
        End Sub
    End Class

    'Helper class to make Truecolors 24bit editable in PropertyGrid control
    Private Class myColor
        Private tSourceColor As Teigha.Colors.Color
        Private tDestColor As Teigha.Colors.Color

        ''' <summary>
        ''' Source and destination start equal, so an untouched entry maps a color to itself.
        ''' </summary>
        Public Sub New(ByVal Color As Teigha.Colors.Color)
            tSourceColor = Color
            tDestColor = Color
        End Sub
    End Class

    'Helper class to make CADLayer names in PropertyGrid control
    Private Class myLayerList
        Inherits TORTERIOTypeDesc
        Public Overloads Sub AddProperty(ByVal LayerName As String, ByVal NewColor As Teigha.Colors.Color)
            Dim myNewColor As System.Drawing.Color
            ' Uses the same RGB conversion as myColorList, so both grids show the same starting
            ' color for a layer.
            myNewColor = System.Drawing.Color.FromArgb(NewColor.ColorValue.R, NewColor.ColorValue.G, NewColor.ColorValue.B)
            'Set every black to the default colour instead of ACAD_COLORDEF_0
            If myNewColor.R = 0 AndAlso myNewColor.G = 0 AndAlso myNewColor.B = 0 Then
                ' As in myColorList, a black layer appears with the configured default color, and
                ' that default is what gets written if the row is left as is.
                myNewColor = My.Settings.OMVspec_XRefLayerColorDefault
            End If
            ' The property is named after the layer, which is the key setNewColor uses in
            ' layer-to-color mode.
            MyBase.AddProperty(LayerName, LayerName, GetType(System.Drawing.Color), LayerName, myNewColor, "", Nothing, Nothing, False)
        End Sub
    End Class

    'Helper class to couple CADLayer names with colors
    Private Class myLayerColor
        Private tLayerName As String
        Private tSourceColor As Teigha.Colors.Color
        Private tDestColor As Teigha.Colors.Color

        ''' <summary>
        ''' The layer name is stored with a source and destination color that both start as the
        ''' color passed in.
        ''' </summary>
        Public Sub New(ByVal LayerName As String, ByVal Color As Teigha.Colors.Color)
            tLayerName = LayerName
            tSourceColor = Color
            tDestColor = Color
        End Sub
    End Class
#End Region

End Class
