' Holds drawing-export state for the user control. It parses the last scale text into a numeric
' ratio and caches the drawing extents so they are computed only once. It also builds one
' configuration entry for each CSV file. LastExtentsLL and LastExtentsUR share the LastDwgExtents
' cache, so whichever is called first fills it. isInitialized reports true only after the
' configuration collection holds entries.
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.IO
Imports TORTERIO.TORTERIOTools
Imports TORTERIO.TORTERIOTools.ISHDBConn
Imports TORTERIO.TORTERIOAcadConn

Partial Public Class UC_SymbolicaELVONIAExport
    Inherits System.Windows.Forms.UserControl

    Partial Private Class DwgProps
        Inherits TORTERIO.TORTERIOTools.TORTERIOTypeDescriptor.TORTERIOTypeDesc

        Friend ReadOnly Property CfgLineColl() As Collection
            Get
                Return pCfgLineColl
            End Get
        End Property
        Friend ReadOnly Property isInitialized() As Boolean
            Get
                ' A collection that is missing and one that is empty both count as not
                ' initialized.
                Return Not pCfgLineColl Is Nothing AndAlso pCfgLineColl.Count > 0
            End Get
        End Property
        Friend ReadOnly Property LastMassStab() As Double
            Get
                ' -1 is returned for empty text, text with no colon, a leading numeric part of
                ' zero, a non-positive ratio or unparsable parts.
                Dim retVal As Double = -1
                If Not LastMassstabStr Is Nothing AndAlso LastMassstabStr.Length > 0 AndAlso Val(LastMassstabStr) > 0 Then
                    ' The colon must follow at least one character. Only the first two parts after
                    ' the split are used.
                    If LastMassstabStr.IndexOf(":") > 0 Then
                        Dim valAr() As String = LastMassstabStr.Split(":"c)
                        Try
                            ' "1:50" gives 50/1 = 50. "1:0" gives 0, which is rejected and leaves
                            ' -1. Text such as "1:x" makes CDbl throw, and the error is logged.
                            Dim tempVal As Double = Math.Abs(CDbl(valAr(1)) / CDbl(valAr(0)))
                            If tempVal > 0 Then
                                retVal = tempVal
                            End If
                        Catch ex As Exception
                            TORTERIOMessaging.MessageAdd("Error in calculating drawing-scale to plot-scale, value '" & LastMassstabStr & "' seems to be invalid", "TORTERIO.Symbolica.UC_SymbolicaELVONIAExport.DwgProps.LastMassStab", ex, TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                        End Try
                    End If
                End If
                Return retVal
            End Get
        End Property
        Friend Function LastExtentsLL(ByRef AcadDocDB As Database) As Double()
            ' The cache is filled on the first call only. Later calls return the stored values
            ' even if a different database is passed.
            If LastDwgExtents Is Nothing OrElse LastDwgExtents.GetLength(0) = 0 Then LastDwgExtents = TORTERIOAcTools.getExtents(AcadDocDB, False)
            ' Indices 0 and 1 are read as the lower-left point, so the stored array needs at least
            ' four values.
            Return {LastDwgExtents(0), LastDwgExtents(1)}
        End Function
        Friend Function LastExtentsUR(ByRef AcadDocDB As Database) As Double()
            If LastDwgExtents Is Nothing OrElse LastDwgExtents.GetLength(0) = 0 Then LastDwgExtents = TORTERIOAcTools.getExtents(AcadDocDB, False)
            Return {LastDwgExtents(2), LastDwgExtents(3)}
        End Function

        Private Function getConfigFiles(ByVal CfgFullDirName As String) As Collection
            ' alle Settingsfiles einlesen, max 1 Ebene
            Dim Returncoll As New Collection
            ' Subfolders are not searched. Each entry is keyed by its PropName, so two entries
            ' with the same PropName make Collection.Add throw.
            For Each acFile As String In My.Computer.FileSystem.GetFiles(CfgFullDirName, FileIO.SearchOption.SearchTopLevelOnly, "*.csv")
                Dim actPropName As String = acFile
                Dim actCfgLine As New CfgLine(Me, actPropName)
                Returncoll.Add(actCfgLine, actCfgLine.PropName, Nothing, Nothing)
            Next
            Return Returncoll
        End Function

    End Class

End Class
