''' <summary>
''' Connection of the tag database for the DMS export (command ExportDms_SetDbConnection). Shows the
''' stored settings of the chosen connection type; the command stores what OK confirms.
''' </summary>
Public Class F_DbConnectSettings

    Private Sub F_DbConnectSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        COMB_ConnectionType.SelectedItem = My.Settings.OMVspec_TagDbConnectType.ToUpper
    End Sub

    ''' <summary>
    ''' Only R2_ORACLE has a connection string; R2_SQLITE reads the tag database file of the apps folder.
    ''' </summary>
    Private Sub COMB_ConnectionType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles COMB_ConnectionType.SelectedIndexChanged
        TXT_ConnectionString.Text = ""
        Select Case COMB_ConnectionType.Text
            Case "R1_MDB"
                TXT_QueryStr.Text = My.Settings.OMVspec_TagDbConnect_R1QueryStr_MDB1
            Case "R2_SQLITE"
                TXT_QueryStr.Text = My.Settings.OMVspec_TagDbConnect_R2QueryStr_SQLite
            Case "R2_ORACLE"
                TXT_ConnectionString.Text = My.Settings.OMVspec_TagDbConnect_R2ConnStr_Oracle
                TXT_QueryStr.Text = My.Settings.OMVspec_TagDbConnect_R2QueryStr_Oracle
            Case Else
                TXT_QueryStr.Text = ""
        End Select
        TXT_ConnectionString.Enabled = (COMB_ConnectionType.Text = "R2_ORACLE")
    End Sub

End Class
