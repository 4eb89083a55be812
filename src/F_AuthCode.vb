''' <summary>
''' Dialog that shows CAD product details and accepts an authorization code, which is checked
''' against the serial number and stored in the user settings when it passes.
''' </summary>
Public Class F_AuthCode
    ''' <summary>
    ''' Holds the product details read by getAcadInfos and checks a code against the serial number.
    ''' </summary>
    Public Class TORTERIOAcadInfo
        Friend AcadSerNr As String
        Friend AcadVer As String
        Friend AcadLicCompany As String
        Friend AcadProdName As String

        ''' <summary>
        ''' Sums each serial character's code plus 2, adds 3, and requires each digit of that sum,
        ''' read from the last, at the even positions 2, 4, … of the code. An empty serial gives the
        ''' sum string "3".
        ''' </summary>
        Friend Function isCodeValid(Optional ByVal Code As String = "") As Boolean
            isCodeValid = False
            ' With no code passed, the code saved in the settings is checked.
            Dim sPrüfCode As String = My.Settings.OMVspec_InternalToolsEnable
            If Code.Length > 0 Then sPrüfCode = Code
            Dim PseudoCode As Integer
            For i As Integer = 1 To Len(AcadSerNr)
                PseudoCode = PseudoCode + Asc(Mid(AcadSerNr, i, 1)) + 2
            Next
            Dim PseudoPrüfCode As String = (PseudoCode + 3).ToString
            ' A code shorter than the sum string fails at once.
            If Len(PseudoPrüfCode) <= Len(sPrüfCode) Then
                For i As Integer = 1 To Len(PseudoPrüfCode)
                    If Len(sPrüfCode) >= (i * 2) Then
                        If Mid(PseudoPrüfCode, Len(PseudoPrüfCode) - i + 1, 1) <> Mid(sPrüfCode, 2 * i, 1) Then
                            ' The flag means "mismatch found" until the inverted return below.
                            isCodeValid = True
                        End If
                    End If
                Next
            Else
                isCodeValid = True
            End If
            Return Not isCodeValid
        End Function
    End Class

    ''' <summary>
    ''' Shared across the application and True until the outer isCodeValid passes; each call of that
    ''' method updates it.
    ''' </summary>
    Public Shared isMissing As Boolean = True
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.


    End Sub
    ''' <summary>
    ''' Does nothing for Nothing. Otherwise the details are kept in the text box's Tag so that
    ''' CMD_OK_Click can check the entered code against them, and the dialog is shown modally.
    ''' </summary>
    Public Sub myShow(ByRef AcadInfo As TORTERIOAcadInfo)
        If AcadInfo IsNot Nothing Then
            TXT_AutoCADInfo.Text = "AcadProd:  " & AcadInfo.AcadProdName
            TXT_AutoCADInfo.Text &= vbNewLine & "AcadSerNr: " & AcadInfo.AcadSerNr & " " & AcadInfo.AcadVer
            TXT_AutoCADInfo.Text &= vbNewLine & "AcadLic:   " & AcadInfo.AcadLicCompany
            TXT_AutoCADInfo.Tag = AcadInfo
            Me.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' The code is saved together with today's date only when it passes; any failure, including an
    ''' exception, shows the message.
    ''' </summary>
    Private Sub CMD_OK_Click(sender As Object, e As EventArgs) Handles CMD_OK.Click
        Dim bIsChecked As Boolean = False
        Dim sCode As String = TXT_AuthCode.Text.Trim
        If sCode IsNot Nothing Then
            If sCode.Length > 0 Then
                If TXT_AutoCADInfo.Tag IsNot Nothing Then
                    Try
                        Dim TORTERIOAcadInfo As TORTERIOAcadInfo = CType(TXT_AutoCADInfo.Tag, TORTERIOAcadInfo)
                        If isCodeValid(TORTERIOAcadInfo, sCode) Then
                            My.Settings.OMVspec_InternalToolsEnableDate = Format(Now, "yyyy-MM-dd")
                            My.Settings.OMVspec_InternalToolsEnable = sCode
                            My.Settings.Save()
                            bIsChecked = True
                        End If
                    Catch ex As Exception

                    End Try
                End If
            End If
        End If
        If bIsChecked = False Then MsgBox("Schutzeinrichtung spricht nicht an, senden Sie bitte diese Meldung (Screenshot) bitte an" & vbNewLine & "hotline@support.example" & vbNewLine & Rnd().ToString)
    End Sub

    ''' <summary>
    ''' Returns Nothing if any step throws or no registry entry matches the serial number.
    ''' </summary>
    Public Function getAcadInfos() As TORTERIOAcadInfo
        Dim TORTERIOAcadInfo As TORTERIOAcadInfo = Nothing
        Try
            Dim doc As BricscadApp.IAcadDocument = TORTERIO.TORTERIOAcadConn.TORTERIOAcConn.AcadDocCOM
            Dim TORTERIOAcadInfos As New TORTERIOAcadInfo

            TORTERIOAcadInfos.AcadSerNr = Bricscad.ApplicationServices.Application.GetSystemVariable("_PKSER").ToString
            TORTERIOAcadInfos.AcadVer = Bricscad.ApplicationServices.Application.Version.ToString

            Dim regSYS = My.Computer.Registry.LocalMachine
            Dim RKey = regSYS.OpenSubKey("Software\Autodesk\AutoCAD", False)
            Dim myCADs() As String = RKey.GetSubKeyNames
            For Each myCAD In myCADs
                ' The key name must be "R" followed by the first four characters of the version;
                ' for example, the version "20.1.08" matches keys like "R20.1…".
                If myCAD Like "R" & Strings.Left(TORTERIOAcadInfos.AcadVer, 4) & "*" Then
                    Dim RSubKey = RKey.OpenSubKey(myCAD, False)
                    Dim myCADVers() As String = RSubKey.GetSubKeyNames
                    For Each myCADVer In myCADVers
                        Dim RACADVer = RSubKey.OpenSubKey(myCADVer, False)
                        If RACADVer.GetValue("SerialNumber").ToString = TORTERIOAcadInfos.AcadSerNr Then
                            TORTERIOAcadInfos.AcadLicCompany = RACADVer.GetValue("Organization").ToString & "/" & RACADVer.GetValue("LastName").ToString & "/" & RACADVer.GetValue("FirstName").ToString
                            TORTERIOAcadInfos.AcadProdName = RACADVer.GetValue("ProductName").ToString
                            TORTERIOAcadInfo = TORTERIOAcadInfos
                            ' Leaves only the inner loop; the outer loop goes on with the other
                            ' keys.
                            Exit For
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
            TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Zugriff auf AutoCAD", "missing (2)", ex, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
            TORTERIOAcadInfo = Nothing
        End Try
        Return TORTERIOAcadInfo
    End Function

    ''' <summary>
    ''' Combines the year rule with the serial check and records the result in isMissing. A Nothing
    ''' AcadInfo throws, which is caught, logged and returned as False.
    ''' </summary>
    Public Function isCodeValid(ByRef AcadInfo As TORTERIOAcadInfo, Optional ByVal Code As String = "") As Boolean
        isCodeValid = False
        Try
            Dim sCode As String = My.Settings.OMVspec_InternalToolsEnable
            Dim sCodeDate As String = My.Settings.OMVspec_InternalToolsEnableDate
            If Code.Length > 0 Then
                sCode = Code
                ' A newly entered code counts as dated today, so only the saved code can fail the
                ' year test.
                sCodeDate = Format(Now, "yyyy-MM-dd")
            End If
            If sCode IsNot Nothing Then
                If sCode.Length > 0 Then
                    ' A saved code is accepted only in the calendar year in which it was stored.
                    If Format(Now, "yyyy") = Strings.Left(sCodeDate, 4) Then
                        isCodeValid = AcadInfo.isCodeValid(sCode)
                    End If
                End If
            End If
        Catch ex As Exception
            TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Zugriff auf AutoCAD", "missing (2)", ex, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
            isCodeValid = False
        End Try
        isMissing = Not isCodeValid
    End Function
End Class
