' Drawing properties for the export are held in a type-descriptor class that loads configuration
' lines from files, parses the last scale text and caches drawing extents. getConfigFiles builds
' one CfgLine per .csv file in a folder, and isInitialized is true only once that collection has
' entries. Both extent functions share one cached array, filled from the database on first use.
Imports System.IO
Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports TORTERIO.TORTERIOAcadConn

Partial Public Class UC_SymbolicaELVONIAExport

    Partial Private Class DwgProps
        Inherits TORTERIO.TORTERIOTools.TORTERIOTypeDescriptor.TORTERIOTypeDesc
        Friend ReadOnly Property CfgLineColl As Collection
            Get
                Return pCfgLineColl
            End Get
        End Property

        Friend ReadOnly Property isInitialized As Boolean
            Get
                Return Not pCfgLineColl Is Nothing AndAlso pCfgLineColl.Count > 0
            End Get
        End Property

        Friend ReadOnly Property LastMassStab As Double
            Get
                ' The result stays -1 when the text is missing, has no colon after a positive
                ' leading number, or yields zero.
                Dim tmpStabToGet As Double = -1
                If Not LastMassstabStr Is Nothing AndAlso LastMassstabStr.Length > 0 _
            AndAlso Val(LastMassstabStr) > 0 AndAlso LastMassstabStr.IndexOf(":") > 0 Then
                    Dim tmpStr() As String = LastMassstabStr.Split(":"c)
                    Try
                        ' For example, "1:500" gives |500/1| = 500 and "2:1" gives 0.5. Anything
                        ' after a second colon is ignored. A non-numeric part throws, is reported,
                        ' and leaves -1.
                        Dim tmpPlotStab As Double = Math.Abs(CDbl(tmpStr(1)) / CDbl(tmpStr(0)))
                        If tmpPlotStab > 0 Then tmpStabToGet = tmpPlotStab
                    Catch ex As Exception
                        TORTERIOTools.TORTERIOMessaging.MessageAdd( _
                           "Error in calculating drawing-scale to plot-scale, value '" & LastMassstabStr & _
                           "' seems to be invalid", _
                           "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.DwgProps.LastMassStab", _
                           ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
                    End Try
                End If
                Return tmpStabToGet
            End Get
        End Property

        Friend Function LastExtentsLL(ByRef AcadDocDB As Database) As Double()
            ' The database is read only while the cache is empty. Later calls reuse the cached
            ' values even when given another database.
            If LastDwgExtents Is Nothing OrElse LastDwgExtents.GetLength(0) = 0 _
             Then LastDwgExtents = TORTERIOAcTools.getExtents(AcadDocDB, False)
            ' Returns the first two cached values, while LastExtentsUR returns the third and
            ' fourth.
            Return New Double() {LastDwgExtents(0), LastDwgExtents(1)}
        End Function

        Friend Function LastExtentsUR(ByRef AcadDocDB As Database) As Double()
            If LastDwgExtents Is Nothing OrElse LastDwgExtents.GetLength(0) = 0 _
             Then LastDwgExtents = TORTERIOAcTools.getExtents(AcadDocDB, False)
            Return New Double() {LastDwgExtents(2), LastDwgExtents(3)}
        End Function

        Private Function getConfigFiles(ByVal CfgFullDirName As String) As Collection
            Dim tmpColl As New Collection
            For Each tmpFile As String In My.Computer.FileSystem.GetFiles(CfgFullDirName, _
                                                                          Microsoft.VisualBasic. _
                                                                          FileIO.SearchOption. _
                                                                          SearchTopLevelOnly, _
                                                                          New String() {"*.csv"})
                Dim tmpCfgLine As CfgLine = New CfgLine(Me, tmpFile)
                ' Adding with a key throws when two files give the same PropName, so each name
                ' must be unique in the folder.
                tmpColl.Add(tmpCfgLine, tmpCfgLine.PropName)
            Next
            Return tmpColl
        End Function 'getConfigFiles

    End Class 'DwgProps

End Class
