''' <summary>
''' A dialog that collects a plant code and a plant member, each with an overwrite checkbox, and
''' centres itself on the CAD application window. Callers fill the text properties, call
''' myShowAsDialog, then read ButtonPressed_OK, the trimmed texts and the overwrite flags.
''' </summary>
Public Class F_PlantCodeOverwrite
#Region "Form und Positionierung"
    Public Function setLocation(ByRef AcadWindow As Bricscad.Windows.Window) As Drawing.Point
        Dim rPoint As New Drawing.Point
        Dim tObjLoc As System.Drawing.Point = TORTERIOAcadConn.AcadVersionSpecific.getAppWindowLocation(AcadWindow)

        ' Moves the point to the centre of the application window, e.g. a window at (100,50) sized
        ' 800x600 gives (500,350).
        tObjLoc = System.Drawing.Point.Add(tObjLoc, New Size(TORTERIOAcadConn.AcadVersionSpecific.getAppWindowSize(AcadWindow).Width / 2, TORTERIOAcadConn.AcadVersionSpecific.getAppWindowSize(AcadWindow).Height / 2))
        ' Subtracting half the form size gives the top-left corner, e.g. a 200x100 form lands at
        ' (400,300).
        tObjLoc = System.Drawing.Point.Subtract(tObjLoc, New Size(Me.Width / 2, Me.Height / 2))

        Me.Location = tObjLoc

        Return rPoint
    End Function
#End Region
#Region "Eigenschaften"
    Private pButtonPressedOK As Boolean = False

    Public ReadOnly Property ButtonPressed_OK As Boolean
        Get
            Return pButtonPressedOK
        End Get
    End Property
#End Region
#Region "Dialog ohne Hinweis"
    Private Sub CMD_OK_Click(sender As Object, e As EventArgs) Handles CMD_OK.Click
        pButtonPressedOK = True
    End Sub

    Private Sub CMD_Cancel_Click(sender As Object, e As EventArgs) Handles CMD_Cancel.Click
        pButtonPressedOK = False
    End Sub
#End Region
#Region "Dialog ohne Hinweis"
    Public Sub myShowAsDialog()
        ' Both checks must hold, so closing the dialog any other way leaves the flag False.
        If Me.ShowDialog = System.Windows.Forms.DialogResult.OK AndAlso pButtonPressedOK = True Then

        Else
            pButtonPressedOK = False
        End If
    End Sub
#End Region

    Public Property AttVal_PlantCode As String
        Get
            Return TXT_PlantCode.Text.Trim
        End Get
        Set(value As String)
            ' value must not be Nothing, since Trim is called on it.
            TXT_PlantCode.Text = value.Trim
        End Set
    End Property

    Public Property AttVal_PlantMember As String
        Get
            Return TXT_PlantMember.Text.Trim
        End Get
        Set(value As String)
            TXT_PlantMember.Text = value.Trim
        End Set
    End Property

    ''' <summary>
    ''' Reads the checkbox directly, whether or not OK was pressed.
    ''' </summary>
    Public ReadOnly Property OverwritePlantCode As Boolean
        Get
            Return CHK_PlantCode_Overwrite.Checked
        End Get
    End Property

    Public ReadOnly Property OverwritePlantMember As Boolean
        Get
            Return CHK_PlantMember_Overwrite.Checked
        End Get
    End Property
End Class
