Imports ExcelDataReader
Imports TORTERIO.TORTERIOAcadConn
Imports TORTERIO.TORTERIOTools.TORTERIOMessaging

''' <summary>
''' Heating circuits of one pipe: the rows of the workbook named by the setting
''' Symbolica_Heizkreise_BaseFileName whose Rohrleitungsnummer is the pipe number (LtgNr; all rows
''' when it is empty). The chosen rows are handed to the caller as XlsGridData.
''' </summary>
Public Class F_HeizKreise
#Region "Form und Positionierung"
    ''' <summary>
    ''' Centres the form on the CAD window. The form uses a manual start position, so call this
    ''' before showing it.
    ''' </summary>
    Public Function setLocation(ByRef AcadWindow As Bricscad.Windows.Window) As Drawing.Point
        Dim rPoint As New Drawing.Point
        Dim tObjLoc As System.Drawing.Point = TORTERIOAcadConn.AcadVersionSpecific.getAppWindowLocation(AcadWindow)

        tObjLoc = System.Drawing.Point.Add(tObjLoc, New Size(TORTERIOAcadConn.AcadVersionSpecific.getAppWindowSize(AcadWindow).Width / 2, TORTERIOAcadConn.AcadVersionSpecific.getAppWindowSize(AcadWindow).Height / 2))
        tObjLoc = System.Drawing.Point.Subtract(tObjLoc, New Size(Me.Width / 2, Me.Height / 2))

        Me.Location = tObjLoc

        Return rPoint
    End Function
#End Region
#Region "Eigenschaften"
    Private pXlsTable As DataTable = Nothing

    ''' <summary>
    ''' The pipe number whose circuits are listed; the grid is filtered on Rohrleitungsnummer.
    ''' </summary>
    Public Property LtgNr As String
        Get
            Return TXT_LtgNr.Text.Trim
        End Get
        Set(value As String)
            TXT_LtgNr.Text = If(value, "").Trim
        End Set
    End Property

    ''' <summary>
    ''' The chosen rows; each DataBoundItem is a DataRowView of the workbook's table.
    ''' </summary>
    Public ReadOnly Property XlsGridData As DataGridViewSelectedRowCollection
        Get
            Return DGV_HeizKreise.SelectedRows
        End Get
    End Property
#End Region
#Region "Daten"
    Private Sub F_HeizKreise_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        pXlsTable = readXlsTable(My.Settings.Symbolica_Heizkreise_BaseFileName.Replace("<TORTERIOAcadAppsPath>", My.Settings.TORTERIOAcadAppsPath))
        If pXlsTable IsNot Nothing Then
            DGV_HeizKreise.DataSource = pXlsTable.DefaultView
            setFilter()
        End If
    End Sub

    Private Sub TXT_LtgNr_TextChanged(sender As Object, e As EventArgs) Handles TXT_LtgNr.TextChanged
        setFilter()
    End Sub

    Private Sub setFilter()
        If pXlsTable Is Nothing Then Return
        If LtgNr.Length = 0 Then
            pXlsTable.DefaultView.RowFilter = ""
        Else
            pXlsTable.DefaultView.RowFilter = "[Rohrleitungsnummer] = '" & LtgNr.Replace("'", "''") & "'"
        End If
    End Sub

    ''' <summary>
    ''' The first sheet of the workbook as text columns, named by its first row. Nothing (and a
    ''' message) when the file can't be read.
    ''' </summary>
    Private Shared Function readXlsTable(ByVal FileName As String) As DataTable
        Dim Res As DataTable = Nothing
        Try
            Using tmpStream As IO.FileStream = IO.File.Open(FileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                Using tmpReader As IExcelDataReader = ExcelReaderFactory.CreateReader(tmpStream)
                    Dim tmpTable As New DataTable(tmpReader.Name)
                    Do While tmpReader.Read
                        If tmpTable.Columns.Count = 0 Then
                            For i As Integer = 0 To tmpReader.FieldCount - 1
                                tmpTable.Columns.Add(Convert.ToString(tmpReader.GetValue(i)).Trim, GetType(String))
                            Next
                        Else
                            Dim tmpRow As DataRow = tmpTable.NewRow
                            For i As Integer = 0 To tmpTable.Columns.Count - 1
                                tmpRow(i) = Convert.ToString(tmpReader.GetValue(i))
                            Next
                            tmpTable.Rows.Add(tmpRow)
                        End If
                    Loop
                    Res = tmpTable
                End Using
            End Using
        Catch ex As Exception
            MessageAdd("Error reading HeatingCircuit-List (" & FileName & ")", "TORTERIO.Symbolica.F_HeizKreise.readXlsTable", ex)
        End Try
        Return Res
    End Function
#End Region
End Class
