' Partial DwgProps, a type descriptor, holds per-drawing export state: configuration lines built
' from CSV files, the last scale string and cached drawing extents. LastMassStab turns a ratio
' string such as 1:100 into a numeric scale factor. LastExtentsLL and LastExtentsUR share one
' extents array, which whichever of them runs first fills from the database and both then reuse.
' isInitialized reports whether any configuration lines have been loaded.
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports System.IO
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Common = Autodesk.AutoCAD.Interop.Common
Imports TORTERIO.TORTERIOTools
Imports TORTERIO.TORTERIOAcadConn
Imports System.Drawing.Drawing2D

Partial Public Class UC_SymbolicaELVONIAExport

    Partial Private Class DwgProps
        Inherits TORTERIOTypeDescriptor.TORTERIOTypeDesc

        Friend ReadOnly Property CfgLineColl() As Microsoft.VisualBasic.Collection
            Get
                Return pCfgLineColl
            End Get
        End Property
        Friend ReadOnly Property isInitialized() As Boolean
            Get
                ' A null collection and an empty one both count as not initialized, so at least
                ' one config line must exist.
                If pCfgLineColl Is Nothing OrElse pCfgLineColl.Count <= 0 Then
                    Return False
                End If
                Return True
            End Get
        End Property
        Friend ReadOnly Property LastMassStab() As Double
            Get
                Dim retVal As Double = -1
                Dim tmpStr() As String
                Dim tmpVal As Double

                ' Val needs the text to begin with a positive number, and IndexOf > 0 needs a
                ' colon after the first character; otherwise -1 is returned.
                If Not (LastMassstabStr Is Nothing) AndAlso _
                        LastMassstabStr.Length > 0 AndAlso _
                        Val(LastMassstabStr) > 0 AndAlso _
                        LastMassstabStr.IndexOf(":") > 0 Then
                    tmpStr = LastMassstabStr.Split(":"c)
                    Try
                        ' The second part is divided by the first, so '1:100' gives 100 and '2:50'
                        ' gives 25; a non-numeric part, as in '1:x', makes CDbl throw and is
                        ' reported below.
                        tmpVal = Math.Abs(CDbl(tmpStr(1)) / CDbl(tmpStr(0)))   'tmpVal = All (1:nn)
                        If tmpVal > 0 Then
                            retVal = tmpVal
                        End If
                    Catch ex As System.Exception
                        TORTERIOTools.TORTERIOMessaging.MessageAdd("Error in calculating drawing-scale to plot-scale, value '" & LastMassstabStr & "' seems to be invalid", _
                                                         "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.DwgProps.LastMassStab", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.All)
                    End Try
                End If
                Return retVal
            End Get
        End Property
        Friend Function LastExtentsLL(ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database) As Double()
            Dim tmpVal() As Double
            ' The database is queried only while the cache is empty; after that both corner
            ' functions reuse the array without refreshing it.
            If LastDwgExtents Is Nothing OrElse LastDwgExtents.GetLength(0) = 0 Then
                LastDwgExtents = TORTERIOAcTools.getExtents(AcadDocDB, False)
            End If
            ReDim tmpVal(1)

            ' Elements 0 and 1 of the cached array are returned here, while LastExtentsUR returns
            ' elements 2 and 3.
            tmpVal(0) = LastDwgExtents(0)
            tmpVal(1) = LastDwgExtents(1)
            Return tmpVal
        End Function
        Friend Function LastExtentsUR(ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database) As Double()
            Dim tmpVal() As Double
            If LastDwgExtents Is Nothing OrElse LastDwgExtents.GetLength(0) = 0 Then
                LastDwgExtents = TORTERIOAcTools.getExtents(AcadDocDB, False)
            End If
            ReDim tmpVal(1)

            tmpVal(0) = LastDwgExtents(2)
            tmpVal(1) = LastDwgExtents(3)
            Return tmpVal
        End Function

        Private Function getConfigFiles(ByVal CfgFullDirName As String) As Microsoft.VisualBasic.Collection
            Dim tmpFi As String
            Dim retColl As New Microsoft.VisualBasic.Collection
            Dim cfgL As CfgLine

            ' Each top-level CSV file yields one CfgLine keyed by its PropName; a second file with
            ' an existing key makes Collection.Add throw.
            For Each tmpFi In My.Computer.FileSystem.GetFiles(CfgFullDirName, FileIO.SearchOption.SearchTopLevelOnly, "*.csv")
                cfgL = New CfgLine(Me, tmpFi)
                retColl.Add(cfgL, cfgL.PropName)
            Next

            getConfigFiles = retColl
        End Function

    End Class

End Class
