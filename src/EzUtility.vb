' Helpers for an AutoCAD add-in: they test whether a layer, linetype or ACI colour number exists,
' measure distances between points with a zero tolerance, prompt the user for a point, and list
' layer names. The layer and linetype checks and the point prompt go through the COM document held
' in Module1's Thisdrawing, so that field must be set first. vgEz_LayerIsExist and
' vgEz_GetLayerNames instead open read-only transactions on the active document's database.
' Distances below dgEz_Zero are returned as 0.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Imports ClassLibrary1.Module1
Imports ClassLibrary1.EzUtility

Imports System.Collections.Generic

Module EzUtility
    Public Function bgEz_LayerExist(ByVal La As String) As Boolean
        bgEz_LayerExist = False
        ' Names are compared in upper case, so "wall" finds a layer named "WALL"; the loop stops
        ' at the first match.
        For Each Ly In Thisdrawing.Layers
            If UCase(Ly.Name) = UCase(La) Then
                bgEz_LayerExist = True
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Valid colour indexes are 1 through 256; 0 and 257 both give False.
    ''' </summary>
    Public Function bgEz_ColorExist(ByVal iCol As Integer) As Boolean
        If iCol > 0 And iCol < 257 Then
            bgEz_ColorExist = True
        Else
            bgEz_ColorExist = False
        End If
    End Function
    Public Function bgEz_LineTypeExist(ByVal LT As String) As Boolean
        bgEz_LineTypeExist = False
        For Each Ly In Thisdrawing.Linetypes
            If UCase(Ly.Name) = UCase(LT) Then
                bgEz_LineTypeExist = True
                Exit For
            End If
        Next
    End Function
    Public Function dgEz_2PDis(ByVal Ps, ByVal Pe) As Double
        Dim dH, dV, dS As Double
        dH = Ps(0) - Pe(0)
        dV = Ps(1) - Pe(1)
        ' dS is never assigned and keeps its default 0, so the result is the plain XY distance,
        ' e.g. (0,0) to (3,4) gives Sqrt(Sqrt(25)^2+0)=5; only the first two elements of each
        ' point are read.
        dgEz_2PDis = Math.Sqrt(Math.Sqrt(dH ^ 2 + dV ^ 2) ^ 2 + dS ^ 2)
        If dgEz_2PDis < dgEz_Zero Then dgEz_2PDis = 0
    End Function
    Public Function dgEz_2PDis_3D(ByVal Ps, ByVal Pe) As Double
        Dim dH, dV, dS As Double
        dH = Ps(0) - Pe(0)
        dV = Ps(1) - Pe(1)
        dS = Ps(2) - Pe(2)
        ' The horizontal distance is squared back and combined with the Z difference, e.g. (0,0,0)
        ' to (3,4,12) gives Sqrt(25+144)=13.
        dgEz_2PDis_3D = Math.Sqrt(Math.Sqrt(dH ^ 2 + dV ^ 2) ^ 2 + dS ^ 2)
        If dgEz_2PDis_3D < dgEz_Zero Then dgEz_2PDis_3D = 0
    End Function
    ''' <summary>
    ''' Returns an Object: the picked point, the text "ENTER" or "ESC", or the typed keyword text,
    ''' depending on how the prompt ended. When bObjSnapNon is set, osmode is saved, set to 0 for
    ''' the prompt and restored at the end.
    ''' </summary>
    Public Function vgEz_GetPoint(ByVal bKList As Boolean, ByVal sKList As String, ByVal sPromp As String, ByVal bByCorner As Boolean, ByVal Pt As Object, ByVal bObjSnapNon As Boolean)
        Dim sKeyboard As String
        Dim Pt1_ As Object
        Dim OsnapModeS As Integer = 0
        If bObjSnapNon Then
            OsnapModeS = GetSystemVariable("osmode")
            SetSystemVariable("osmode", 0)
        End If
        If bKList = True Then
            sKeyboard = sKList
            ' Keywords registered here apply to the GetPoint or GetCorner call that follows.
            Thisdrawing.Utility.InitializeUserInput(128, sKeyboard)
        End If
        Err.Clear()
        ' Only a Double array counts as a base point. It is given in world coordinates and
        ' translated to the current UCS before being passed to the prompt; with bByCorner the user
        ' picks the opposite corner of a rectangle from it.
        If TypeName(Pt) = "Double()" Then
            If bByCorner = True Then
                Dim PU1 As Object = Thisdrawing.Utility.TranslateCoordinates(Pt, Autodesk.AutoCAD.Interop.Common.AcCoordinateSystem.acWorld, Autodesk.AutoCAD.Interop.Common.AcCoordinateSystem.acUCS, False)
                On Error Resume Next
                Pt1_ = Thisdrawing.Utility.GetCorner(PU1, sPromp)
            Else
                Dim PU1 As Object = Thisdrawing.Utility.TranslateCoordinates(Pt, Autodesk.AutoCAD.Interop.Common.AcCoordinateSystem.acWorld, Autodesk.AutoCAD.Interop.Common.AcCoordinateSystem.acUCS, False)
                On Error Resume Next
                Pt1_ = Thisdrawing.Utility.GetPoint(PU1, sPromp)
            End If
        Else
            On Error Resume Next
            ' Any other Pt value prompts with no base point.
            Pt1_ = Thisdrawing.Utility.GetPoint(, sPromp)
        End If
        ' On Error Resume Next keeps a prompt that ends without a point from throwing, and
        ' Err.Number then selects what is returned.
        If Err.Number = 0 Then
            vgEz_GetPoint = Pt1_
        Else
            Dim sStr As String = ""
            ' GetInput returns the text entered when the prompt ended on a non-point entry; for
            ' the first error code an empty string is reported as ENTER.
            sStr = Thisdrawing.Utility.GetInput()
            vgEz_GetPoint = Pt1_
            If Err.Number = -2145320928 Then
                If sStr = "" Then
                    vgEz_GetPoint = "ENTER"
                Else
                    vgEz_GetPoint = sStr
                End If
            End If
            If Err.Number = -2147352567 Then
                vgEz_GetPoint = "ESC"
            End If
            Err.Clear()
        End If
        If bObjSnapNon Then
            SetSystemVariable("osmode", OsnapModeS)
        End If
    End Function
    ''' <summary>
    ''' Same case-insensitive test as bgEz_LayerExist, but it reads the active document through the
    ''' managed API and does not need Thisdrawing.
    ''' </summary>
    Public Function vgEz_LayerIsExist(ByVal sLayName As String) As Boolean
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        vgEz_LayerIsExist = False
        ' The transaction only reads and is never committed, so nothing in the drawing changes.
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acLayerTbl As LayerTable
            acLayerTbl = acTrans.GetObject(acCurDb.LayerTableId, OpenMode.ForRead)
            Dim acLayerTblRec As LayerTableRecord
            ' Every record is visited even after a match; the result only ever changes from False
            ' to True.
            For Each acObjId As ObjectId In acLayerTbl
                acLayerTblRec = acTrans.GetObject(acObjId, OpenMode.ForRead)
                If UCase(sLayName) = UCase(acLayerTblRec.Name) Then
                    vgEz_LayerIsExist = True
                End If
            Next
            acTrans.Dispose()
        End Using
    End Function
    Public Function vgEz_GetLayerNames(ByVal iCaseSta As Integer, ByVal iSortSta As Integer) As List(Of String)
        '功能:取得图档中所有图层的Name属性
        '引数:iCaseSta => 字符项处理: 0->正常,1->大写,2->小写;iSortSta => 排序方式: 0->正常;1->升序;2->降序
        '返回:List(Of String)->所有图层名称(不对图层名做任何过滤)
        Dim LayerNames As New List(Of String)
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acLayerTbl As LayerTable
            acLayerTbl = acTrans.GetObject(acCurDb.LayerTableId, OpenMode.ForRead)
            Dim acLayerTblRec As LayerTableRecord
            For Each acObjId As ObjectId In acLayerTbl
                acLayerTblRec = acTrans.GetObject(acObjId, OpenMode.ForRead)
                ' Values other than 1 and 2 keep the name as stored.
                Select Case iCaseSta
                    Case 0
                        LayerNames.Add(acLayerTblRec.Name)
                    Case 1
                        LayerNames.Add(UCase(acLayerTblRec.Name))
                    Case 2
                        LayerNames.Add(LCase(acLayerTblRec.Name))
                    Case Else
                        LayerNames.Add(acLayerTblRec.Name)
                End Select
            Next
            acTrans.Dispose()
        End Using
        ' Sorting runs after the case conversion, so with iCaseSta 1 or 2 the order follows the
        ' converted names. Descending is an ascending sort followed by Reverse, and any iSortSta
        ' other than 1 or 2 keeps table order.
        If iSortSta = 1 Then LayerNames.Sort()
        If iSortSta = 2 Then
            LayerNames.Sort()
            LayerNames.Reverse()
        End If
        Return LayerNames
    End Function
End Module
