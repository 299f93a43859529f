' Adds content to the active AutoCAD drawing in two ways. One routine copies an external DWG into
' the current database as a block definition, then places a scaled and rotated reference to it in
' model space inside a transaction. The line routines use the COM object model to add a line to
' model or paper space, then set color, layer and linetype according to existence checks. The
' routines share no state; each reads the active drawing when it is called.
Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.IO

Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application
Module EzDrawObj
    ''' <summary>
    ''' 外部檔案 Insert 到現行的圖，一次一個檔案
    ''' </summary>
    ''' <param name="sFname">要插入的檔案名稱全名</param>
    ''' <param name="insertPt">插入點</param>
    ''' <param name="dSca">放大比例，例 1.5 等</param>
    ''' <param name="sLay">元件置於 Layer，如"0"</param>

    Sub gEz_NewBlockFromFile(ByVal sFname As String, insertPt As Point3d, dSca As Double, dRot As Double, sLay As String)

        ' Get the current database and start the Transaction Manager
        Dim acDoc As Document
        ' The document that is active at call time receives the block, so switching documents
        ' between calls changes the target.
        acDoc = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Dim acEd As Editor = acDoc.Editor

        Dim blkId As ObjectId

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction

            ' Open the Block table record Model space for write
            Dim acBlkTbl As BlockTable
            acBlkTbl = acCurDb.BlockTableId.GetObject(OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            ' Model space is opened for write inside the same transaction so the new reference can
            ' be appended; the block table itself is only read.
            acBlkTblRec = acBlkTbl(BlockTableRecord.ModelSpace).GetObject(OpenMode.ForWrite)
            ' The side database is created without a default drawing and without a document
            ' (False, True), so it holds only what ReadDwgFile loads, and it is disposed as soon
            ' as its content has been copied.
            Using acSourceDb As New Database(False, True)
                ' Read the DWG into a side database 
                acSourceDb.ReadDwgFile(sFname, IO.FileShare.Read, True, "")
                ' Insert copies the whole side database into a block definition named after the
                ' file without folder or extension, e.g. bolt.dwg becomes block bolt, and returns
                ' that definition's id for the reference below.
                blkId = acCurDb.Insert(Path.GetFileNameWithoutExtension(sFname), acSourceDb, True)
            End Using
            ' Create the block reference

            Dim acBlkRef As New BlockReference(insertPt, blkId)

            ' Add the block reference to model space 
            Dim myScale As New Scale3d(dSca, dSca, 1)
            ' Only X and Y take dSca while Z stays 1, so 1.5 gives Scale3d(1.5, 1.5, 1).
            acBlkRef.ScaleFactors = myScale
            ' BlockReference.Rotation is in radians, so dRot must be passed in radians.
            acBlkRef.Rotation = dRot
            acBlkRef.Layer = sLay
            acBlkTblRec.AppendEntity(acBlkRef)
            ' Registering the new entity with the transaction is what lets Commit write it;
            ' without Commit the reference is discarded when the transaction ends.
            acTrans.AddNewlyCreatedDBObject(acBlkRef, True)

            ' Commit the changes and dispose of the transaction
            acTrans.Commit()
            acTrans.Dispose()
        End Using

    End Sub

    ''' <summary>
    ''' 畫一條直線
    ''' </summary>
    ''' <param name="P1"></param>
    ''' <param name="P2"></param>
    ''' <param name="iColor"></param>
    ''' <param name="sLt">line type</param>
    ''' <param name="sLa">layer</param>
    Sub gEz_NewLine(P1 As Object, P2 As Object, iColor As Integer, sLt As String, sLa As String)
        ' A point pair whose dgEz_2PDis result is below dgEz_Zero returns before anything is
        ' drawn.
        If dgEz_2PDis(P1, P2) < dgEz_Zero Then Exit Sub
        ' Only Double arrays reach AddLine; any other point type is ignored without notice.
        If TypeName(P1) = "Double()" And TypeName(P2) = "Double()" Then
            Dim myLine As AcadLine
            ' TILEMODE 1 means model space is current, so the line goes there; any other value
            ' places it in paper space.
            If Application.GetSystemVariable("tilemode") = 1 Then
                myLine = Thisdrawing.ModelSpace.AddLine(P1, P2)
            Else
                myLine = Thisdrawing.PaperSpace.AddLine(P1, P2)
            End If
            ' A color that fails bgEz_ColorExist falls back to ByLayer, so each drawn line gets an
            ' explicit color setting.
            If bgEz_ColorExist(iColor) Then
                myLine.color = iColor
            Else
                myLine.color = ACAD_COLOR.acByLayer
            End If
            ' Layer and linetype keep the new line's defaults when their checks fail.
            If bgEz_LayerExist(sLa) Then
                myLine.Layer = sLa
            End If
            If bgEz_LineTypeExist(sLt) Then
                myLine.Linetype = sLt
            End If
            ' Update makes the changed properties show in the drawing.
            myLine.Update()
            myLine = Nothing
        End If
    End Sub
    ''' <summary>
    ''' 畫一條直線
    ''' </summary>
    ''' <param name="P1"></param>
    ''' <param name="P2"></param>
    ''' <param name="iColor"></param>
    ''' <param name="sLt">line type</param>
    ''' <param name="sLa">layer</param>
    Sub gEz_NewLine_old(P1 As Object, P2 As Object, iColor As Integer, sLt As String, sLa As String)
        ' Unlike gEz_NewLine, an iColor of zero or below forces ByLayer, a positive color that
        ' fails the check keeps the default color, and empty layer or linetype names skip their
        ' checks.
        If dgEz_2PDis(P1, P2) < dgEz_Zero Then Exit Sub
        If TypeName(P1) = "Double()" And TypeName(P2) = "Double()" Then
            Dim myLine As AcadLine
            If Application.GetSystemVariable("tilemode") = 1 Then
                myLine = Thisdrawing.ModelSpace.AddLine(P1, P2)
            Else
                myLine = Thisdrawing.PaperSpace.AddLine(P1, P2)
            End If
            Dim bReturn As Boolean
            If iColor > 0 Then
                bReturn = bgEz_ColorExist(iColor)
                If bReturn Then myLine.color = iColor
            Else
                myLine.color = ACAD_COLOR.acByLayer
            End If
            If sLa <> "" Then
                bReturn = bgEz_LayerExist(sLa)
                If bReturn Then myLine.Layer = sLa
            End If
            If sLt <> "" Then
                bReturn = bgEz_LineTypeExist(sLt)
                If bReturn Then myLine.Linetype = sLt
            End If
            myLine.Update()
            myLine = Nothing
        End If
    End Sub

End Module
