' A dialog lists external references in a grid, lets the user edit them, and marks rows whose
' reference file name clashes with another row's under a different directory. The caller fills the
' grid with setXRefs, can centre the form with setLocation, and shows it with myShowAsDialog.
' Afterwards it reads ButtonPressed_OK, ValuesChanged and ValuesOK. Cell edits and binding
' completion both call updateCellColors, which repaints every row. Two lazily created cell styles
' are shared by all changed or conflicting cells.
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Bricscad.Windows
Imports Teigha.DatabaseServices

Imports br = Bricscad.Runtime
Imports bds = Bricscad.DatabaseServices
Imports cm = Bricscad.Runtime.Application
Imports sysWin = System.Windows
Imports dbg = System.Diagnostics

Imports TORTERIO.TORTERIOTools
Imports TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain

Public Class F_ELVONIAXrefOverview

    '********************************************************************************************
    Private pValuesChanged As Boolean = False
    Private pButtonPressedOK As Boolean = False

    ''' <summary>
    ''' Created on first use and assigned as the same instance to many cells, so editing one of
    ''' these styles recolours every cell that uses it.
    ''' </summary>
    Private pGridStyleConflict As DataGridViewCellStyle = Nothing
    Private pGridStyleChanged As DataGridViewCellStyle = Nothing

    Private Sub F_ELVONIAXrefOverview_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub
    ''' <summary>
    ''' The window's location plus half its size gives its centre, and subtracting half the form's
    ''' size centres the form there. Example: a window at (100,50) sized 800x600 has its centre at
    ''' (500,350), so a 200x100 form goes to (400,300). Halves of odd sizes are rounded to whole
    ''' pixels.
    ''' </summary>
    Public Function setLocation(ByRef AcadWindow As Window) As Point
        Dim myLocation As Point = TORTERIOAcadConn.AcadVersionSpecific.getAppWindowLocation(AcadWindow)
        myLocation = Point.Add(myLocation, New Size(TORTERIOAcadConn.AcadVersionSpecific.getAppWindowSize(AcadWindow).Width / 2, TORTERIOAcadConn.AcadVersionSpecific.getAppWindowSize(AcadWindow).Height / 2))
        myLocation = Point.Subtract(myLocation, New Size(Me.Width / 2, Me.Height / 2))
        Me.Location = myLocation
        Return myLocation
    End Function
    ''' <summary>
    ''' Returns True only when the collection is non-empty, all five columns are added and the
    ''' binding is set. For Nothing or an empty collection the existing grid is left untouched and
    ''' the result is False.
    ''' </summary>
    Public Function setXRefs(ByRef XRefColl As Collection) As Boolean
        Dim ret As Boolean = False

        DGV_XRefs.SuspendLayout()

        If Not XRefColl Is Nothing Then
            If XRefColl.Count > 0 Then
                Try
                    ' The data source is detached first, because a bound grid's rows cannot be
                    ' cleared directly.
                    DGV_XRefs.DataSource = Nothing
                    DGV_XRefs.Rows.Clear()
                    DGV_XRefs.Columns.Clear()

                    Dim allColoumnAdded As Boolean = True
                    ' Each column is added only if every earlier one succeeded. If any fails, the
                    ' grid keeps its partial columns, gets no data and the result is False.
                    If allColoumnAdded Then allColoumnAdded = addDGVColoumn(DGV_XRefs, "DwgFileName_oExt", "DwgName", 10)
                    If allColoumnAdded Then allColoumnAdded = addDGVColoumn(DGV_XRefs, "DwgFileNameNew_wExt", "DwgName " & getResStr("new"), 10)
                    If allColoumnAdded Then allColoumnAdded = addDGVColoumn(DGV_XRefs, "XRefDirName", "XRefDirName", 40)
                    If allColoumnAdded Then allColoumnAdded = addDGVColoumn(DGV_XRefs, "XRefFileNameChanged_wExt", "XRefName", 30)
                    If allColoumnAdded Then allColoumnAdded = addDGVColoumn(DGV_XRefs, "XRef_ELVONIADwgNr", getResStr("Dwg-Nr."), 10)
                    If allColoumnAdded Then
                        ' With auto-generation off, only the five columns above are shown, each
                        ' fed by the item property named in its DataPropertyName.
                        DGV_XRefs.AutoGenerateColumns = False
                        Dim myXRefItemList As New SortableBindingList(Of UC_SymbolicaELVONIADwgToPartner.XRefItem)
                        ' Each element is cast to XRefItem. An element of another type throws, and
                        ' the Catch below reports it and the method returns False.
                        For Each XRef As UC_SymbolicaELVONIADwgToPartner.XRefItem In XRefColl
                            myXRefItemList.Add(XRef)
                        Next
                        '******************* to avoid unbounded grids in windiw11 danger zone !!!!
                        Dim bs As New BindingSource
                        ' The sortable list sits behind a BindingSource, so the Automatic sort
                        ' mode of the columns can reorder rows.
                        bs.DataSource = myXRefItemList
                        DGV_XRefs.DataSource = bs
                        '***************************************************************************
                        ret = True
                    End If
                Catch ex As Exception
                    TORTERIOMessaging.MessageAdd(getResStr("unknown Error"), "TORTERIO.Symbolica.F_ELVONIAXrefOverview.setXRefs", ex, TORTERIOMessaging.MsgTypes.Standard, False, Nothing)
                End Try
            End If
        End If

        ' Always reached, because exceptions are caught above, so every SuspendLayout is matched.
        DGV_XRefs.ResumeLayout()

        Return ret
    End Function
    ''' <summary>
    ''' The column is added to the grid before its properties are set. Any exception is reported and
    ''' turns the result to False.
    ''' </summary>
    Private Function addDGVColoumn(ByRef DGV As DataGridView, ByVal PropName As String, ByVal ColumnName As String, ByVal FillWeight As Single) As Boolean
        Dim ret As Boolean = False
        Try
            Dim NewColumn As New DataGridViewTextBoxColumn
            DGV.Columns.Add(NewColumn)
            NewColumn.DataPropertyName = PropName
            NewColumn.HeaderText = ColumnName
            NewColumn.FillWeight = FillWeight
            NewColumn.SortMode = DataGridViewColumnSortMode.Automatic
            ret = True
        Catch ex As Exception
            TORTERIOMessaging.MessageAdd(getResStr("Error adding coloumn to grid:") & ColumnName, "TORTERIO.Symbolica.F_ELVONIAXrefOverview.setXRefs", ex, TORTERIOMessaging.MsgTypes.Standard, False, Nothing)
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Every edit re-checks all rows, so conflict marks follow the user's changes immediately.
    ''' </summary>
    Private Sub DGV_XRefs_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles DGV_XRefs.CellValueChanged
        updateCellColors()
        pValuesChanged = True
    End Sub

    ''' <summary>
    ''' Binding completion also triggers colouring, so marks are visible as soon as the grid is
    ''' first shown.
    ''' </summary>
    Private Sub DGV_XRefs_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles DGV_XRefs.DataBindingComplete
        updateCellColors()
    End Sub

    Private Sub CMD_OK_Click(sender As Object, e As EventArgs) Handles CMD_OK.Click
        pButtonPressedOK = True
    End Sub
    Private Sub CMD_Cancel_Click(sender As Object, e As EventArgs) Handles CMD_Cancel.Click
        pButtonPressedOK = False
    End Sub
    ''' <summary>
    ''' pButtonPressedOK keeps its value only when the dialog returns OK. Any other result forces it
    ''' to False.
    ''' </summary>
    Public Sub myShowAsDialog()
        pValuesChanged = False
        If Me.ShowDialog = Windows.Forms.DialogResult.OK Then
            If pButtonPressedOK Then

            Else

            End If
        Else
            pButtonPressedOK = False
        End If
    End Sub
    Public ReadOnly Property ButtonPressed_OK As Boolean
        Get
            Return pButtonPressedOK
        End Get
    End Property
    Public ReadOnly Property ValuesChanged As Boolean
        Get
            Return pValuesChanged
        End Get
    End Property
    ''' <summary>
    ''' Passes CheckOnly, so the conflict test runs without touching any cell style.
    ''' </summary>
    Public ReadOnly Property ValuesOK As Boolean
        'Get the result of the check without color changes
        Get
            Return updateCellColors(True)
        End Get
    End Property
    ''' <summary>
    ''' Each row is first reset and painted blue if its drawing number changed. It is then compared
    ''' with every other row: the same reference file name (case-insensitive) in a different
    ''' directory is a conflict. Example: "PLAN.DWG" in DIR1 and "plan.dwg" in DIR2 mark both rows
    ''' red. If both are in DIR1, there is no conflict. Any conflict makes the result False.
    ''' </summary>
    Private Function updateCellColors(Optional ByVal CheckOnly As Boolean = False) As Boolean
        Dim ret As Boolean = True
        DGV_XRefs.SuspendLayout()

        For Each myRow As DataGridViewRow In DGV_XRefs.Rows
            Dim myRowXRefItem As UC_SymbolicaELVONIADwgToPartner.XRefItem = myRow.DataBoundItem
            ' These three properties must not be Nothing, because ToUpper is called on each of
            ' them.
            Dim myCurrentDwgName As String = myRowXRefItem.DwgFileName_wExt.ToUpper
            Dim myCurrentPath As String = myRowXRefItem.XRefDirName.ToUpper
            Dim myCurrentXRefName As String = myRowXRefItem.XRefFileNameChanged_wExt.ToUpper

            If Not CheckOnly Then
                'reset cells
                For Each myCell As DataGridViewCell In myRow.Cells
                    ' Styles persist between runs, so each row is reset to the default before
                    ' changed or conflict styling is reapplied.
                    myCell.Style = DGV_XRefs.RowsDefaultCellStyle
                Next
                If myRowXRefItem.XRef_ELVONIADwgNr_isChanged Then
                    For Each myCell As DataGridViewCell In myRow.Cells
                        myCell.Style = getGridStyleChanged()
                    Next
                End If
            End If

            'second run to check if not unique
            For checkRowIndex As Integer = 0 To DGV_XRefs.Rows.Count - 1
                Dim myXRefItemtoCheck As UC_SymbolicaELVONIADwgToPartner.XRefItem = DGV_XRefs.Rows(checkRowIndex).DataBoundItem

                ' A row is never compared with itself. A drawing may name its own reference
                ' identically, so only reference names across different rows are checked.
                If Not checkRowIndex = myRow.Index Then
                    'check only rows not the same row
                    If myXRefItemtoCheck.XRefFileNameChanged_wExt.ToUpper = myCurrentXRefName Then
                        'check the name of the Xref if not the same row
                        If Not myXRefItemtoCheck.XRefDirName.ToUpper = myCurrentPath Then
                            'check path differnt
                            If Not CheckOnly Then
                                For Each myCell As DataGridViewCell In myRow.Cells
                                    myCell.Style = getGridStyleConflict()

                                Next
                            End If
                            ret = False
                            ' Leaves the inner loop at the first conflict, since the row is
                            ' already painted and the result already False.
                            Exit For
                        End If
                    End If
                Else
                    'names itsself if equal ok
                    If myXRefItemtoCheck.XRefFileNameChanged_wExt.ToUpper = myCurrentDwgName Then
                        'Different Dwg can have the same XRefName like VPLIN !!! That is ok and should be possible


                        ' relation ship fpr DWG and XREF is nomore symmetric here!!!
                        'No the names itsself (of Dwg and Xref) can be equal  VPLIN / VPLIN... OK
                        'But different DWG must have different XREFNames
                        'So the XRef-Names only need a check

                    End If
                End If
            Next
        Next

        DGV_XRefs.ResumeLayout()
        Return ret
    End Function

    Private Function getGridStyleConflict() As DataGridViewCellStyle
        If pGridStyleConflict Is Nothing Then
            ' Copied from the rows' default style, so font and other settings are inherited. Later
            ' changes to the default style are not picked up once this style has been created.
            pGridStyleConflict = New DataGridViewCellStyle(DGV_XRefs.RowsDefaultCellStyle)
            pGridStyleConflict.BackColor = Color.Red
            pGridStyleConflict.ForeColor = Color.Yellow
        End If

        Return pGridStyleConflict
    End Function
    Private Function getGridStyleChanged() As DataGridViewCellStyle
        If pGridStyleChanged Is Nothing Then
            pGridStyleChanged = New DataGridViewCellStyle(DGV_XRefs.RowsDefaultCellStyle)
            pGridStyleChanged.ForeColor = Color.Blue
        End If

        Return pGridStyleChanged
    End Function


End Class
