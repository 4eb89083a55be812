' Holds drawing-level export properties: configuration lines built from CSV files in one
' directory, a scale string turned into a numeric ratio, and cached drawing extents. The extents
' are fetched from the drawing database on first use, and both corner accessors then read from
' that shared array. The configuration collection is exposed read-only, and its being non-empty is
' what counts as initialized.
Option Explicit On
Option Strict On

Imports System.IO

Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices

Imports TORTERIO.TORTERIOTools.TORTERIOTypeDescriptor
Imports TORTERIO.TORTERIOTools.TORTERIOStringLib

Partial Public Class UC_SymbolicaELVONIAExport
#Region " Klasse für die Dokumenten-eigenen Properties"
    Partial Private Class DwgProps : Inherits TORTERIO.TORTERIOTools.TORTERIOTypeDescriptor.TORTERIOTypeDesc


#Region "Lokale Felder"
#End Region

#Region "Lokale Eigenschaften"
        Friend ReadOnly Property isInitialized As Boolean
            Get
                ' Reports false when the collection is missing or holds no entries.
                Return Not (Me.pCfgLineColl Is Nothing OrElse Me.pCfgLineColl.Count <= 0)
            End Get
        End Property

        Friend ReadOnly Property CfgLineColl As Collection
            Get
                Return Me.pCfgLineColl
            End Get
        End Property
        Friend ReadOnly Property LastMassStab() As Double
            Get
                ' The value -1 is returned whenever the string cannot be turned into a positive
                ' ratio.
                Dim eMassstab As Double = -1
                ' The string is parsed only if its leading number is positive and a colon follows
                ' at least one character, so "-1:50", ":50" and "0:10" all yield -1.
                If Not (Me.LastMassstabStr Is Nothing) AndAlso Me.LastMassstabStr.Length > 0 _
                    AndAlso Val(Me.LastMassstabStr) > 0 _
                    AndAlso Me.LastMassstabStr.IndexOf(":") > 0 Then
                    Dim sArrCfg() As String = Me.LastMassstabStr.Split(CChar(":"))
                    Try
                        ' The ratio is the second part divided by the first: "1:50" gives 50. A
                        ' non-numeric second part makes CDbl throw, which is logged here. Any
                        ' parts after a second colon are ignored.
                        Dim testMassstab As Double = Math.Abs(CDbl(sArrCfg(1)) / CDbl(sArrCfg(0)))
                        ' A zero result such as "2:0" is not accepted and leaves -1.
                        If testMassstab > 0 Then eMassstab = testMassstab
                    Catch eX As Exception
                        TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Error in calculating drawing-scale to plot-scale, value '" & Me.LastMassstabStr & "' seems to be invalid", "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.DwgProps.LastMassStab", eX, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Error, False)
                    End Try
                End If
                Return eMassstab
            End Get
        End Property
        Friend Function LastExtentsLL(ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database) As Double()
            ' The extents are cached. Once they are filled, later calls ignore the database passed
            ' in and reuse the stored values.
            If Me.LastDwgExtents Is Nothing OrElse Me.LastDwgExtents.GetLength(0) = 0 Then
                Me.LastDwgExtents = TORTERIO.TORTERIOAcadConn.TORTERIOAcTools.getExtents(AcadDocDB, False)
            End If
            Dim mExt(1) As Double
            mExt(0) = Me.LastDwgExtents(0)
            mExt(1) = Me.LastDwgExtents(1)
            Return mExt
        End Function
        Friend Function LastExtentsUR(ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database) As Double()
            If Me.LastDwgExtents Is Nothing OrElse Me.LastDwgExtents.GetLength(0) = 0 Then
                Me.LastDwgExtents = TORTERIO.TORTERIOAcadConn.TORTERIOAcTools.getExtents(AcadDocDB, False)
            End If
            Dim mExt(1) As Double
            ' Indices 2 and 3 of the cached array form this corner, while LastExtentsLL uses
            ' indices 0 and 1.
            mExt(0) = Me.LastDwgExtents(2)
            mExt(1) = Me.LastDwgExtents(3)
            Return mExt
        End Function

        Private Function getConfigFiles(ByVal CfgFullDirName As String) As Collection
            Dim tColl As New Collection
            ' Only *.csv files directly in the directory are read. Subdirectories are not
            ' searched.
            For Each tCfgName As String In My.Computer.FileSystem.GetFiles(CfgFullDirName, FileIO.SearchOption.SearchTopLevelOnly, New String() {"*.csv"})
                Dim mCfgLine As New CfgLine(Me, tCfgName)
                ' Entries are keyed by PropName, so two files producing the same PropName make
                ' Collection.Add throw.
                tColl.Add(mCfgLine, key:=mCfgLine.PropName)
            Next
            Return tColl
        End Function

#End Region


    End Class
#End Region



End Class
