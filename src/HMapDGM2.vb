' Builds a horizontal alignment from a polyline the user picks, copying each straight segment as a
' fixed line and each bulged segment as a fixed arc through three points, then adds the alignment
' to model space. The document is locked and one transaction wraps both the pick and the write.
' Problems go to the message list, and only messages added during this command are shown at the
' end.
Option Explicit On

Imports System
Imports TORTERIO.TORTERIOAcadConn
Imports TORTERIO.TORTERIOTools.TORTERIOMessaging
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports Bricscad.Civil
Imports Bricscad.EditorInput
Imports Teigha

''' <summary>Klasse für Kommandos zur Erstellung von Civil-Objekten</summary>
Public Class HMapDGM2


    ''' <summary>Erzeugt eine horizontale Achse (Alignment) basierend auf einer gewählten Polylinie</summary>
    <CommandMethod("HMapCivil_createAlignmentFromPolyline", CType(33554754, CommandFlags))>
    Public Shared Sub createAlignmentFromPolyline()
        ' Remembers the last message ID so that the check at the end shows only messages raised by
        ' this run.
        Dim memID As Long = MessagesLastID(MsgTypes.MsgTypeAll)
        Dim doclock_ As DocumentLock = Nothing
        Dim trans As Transaction = Nothing

        Try
            Dim doc As Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            doclock_ = doc.LockDocument

            ' Disposing this transaction in Finally without a commit discards all changes, so any
            ' exception leaves the drawing untouched.
            trans = doc.Database.TransactionManager.StartTransaction
            'Wahl der Referenz-Polyline
            Dim myObj As DBObject = TORTERIOAcTools.selectSingle_byGeomName(trans, doc, "Polylinie wählen: ", {"AcDbPolyline"}, OpenMode.ForRead, True)
            If Not myObj Is Nothing Then
                Dim refPL As Polyline = TryCast(myObj, Polyline)
                ' At least two vertices are needed to form one segment.
                If Not refPL Is Nothing AndAlso refPL.NumberOfVertices >= 2 Then

                    Dim hAlign As New AlignmentHorizontal
                    hAlign.SetDatabaseDefaults()

                    ' Segment i runs from vertex i to vertex i+1, so n vertices give n-1
                    ' segments, or n if closed.
                    For i As Integer = 0 To refPL.NumberOfVertices - If(refPL.Closed, 1, 2)
                        Dim bulge As Double = refPL.GetBulgeAt(i)
                        ' A bulge of zero marks a straight segment. Any other value marks an arc.
                        If bulge = 0 Then
                            Dim ls2dfromPL As Geometry.LineSegment2d = refPL.GetLineSegment2dAt(i)
                            hAlign.AddLineFixed(ls2dfromPL.StartPoint, ls2dfromPL.EndPoint)
                        Else
                            Dim arcSeg2dFromPL As Geometry.CircularArc2d = refPL.GetArcSegment2dAt(i)
                            Dim sp As Point2d = arcSeg2dFromPL.StartPoint
                            Dim ep As Point2d = arcSeg2dFromPL.EndPoint
                            ' Averaging the start and end parameters gives a point strictly inside
                            ' the arc. For example, parameters 0 and 1.2 give 0.6. With that third
                            ' point, AddArcFixed gets the arc's side and direction unambiguously.
                            Dim tMiddle As Double = (arcSeg2dFromPL.GetParameterOf(sp) + arcSeg2dFromPL.GetParameterOf(ep)) / 2
                            Dim middlepoint As Point2d = arcSeg2dFromPL.EvaluatePoint(tMiddle)

                            hAlign.AddArcFixed(sp, middlepoint, ep)

                        End If
                    Next


                    Dim btr As BlockTableRecord = TORTERIOAcTools.getModelSpace(trans, doc.Database, OpenMode.ForWrite)
                    btr.AppendEntity(hAlign)

                    ' The new alignment must be registered with the transaction after it is
                    ' appended, so that the commit writes it.
                    trans.AddNewlyCreatedDBObject(hAlign, True)

                    trans.Commit()

                Else
                    ' This message covers both a non-polyline selection and a polyline with fewer
                    ' than two vertices.
                    MessageAdd2("Fehler bei Wahl Polyline, keine gültige Polylinie.", Nothing, MsgTypes.MsgTypeAll, False, Nothing)
                End If


            Else
                'keine Polyline gewählt

            End If


        Catch ex As System.Exception
            MessageAdd2("Fehler bei Erstellung Alignment", ex, MsgTypes.MsgTypeAll, False, Nothing)
        Finally
            If Not trans Is Nothing Then trans.Dispose()
            If Not doclock_ Is Nothing Then doclock_.Dispose()
        End Try

        If MessagesLastID(MsgTypes.MsgTypeAll) > memID Then MessagesShow(memID, MsgTypes.MsgTypeAll, Nothing, False, False, False)
    End Sub
End Class
