' Holds the shared state for a block library stored as numbered category folders, and drives it
' through AutoCAD's COM interface. EzUserLib_Main attaches to the running AutoCAD, resets the
' selection state and shows the EzUserLib dialog in a loop. After each close that is not a Cancel,
' it runs the action chosen in igFormSelNum: batch previews, a new entry from picked objects,
' saving category names, or repeated insertion. An entry is a pair ezuNN-k.wmf and ezuNN-k.dwg in
' folder usrlibNN, where k combines page and slot. Category names go to and from one text file,
' one line per category.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common

Module EzUserLib_Sub
    Public sgEzUserLibPath As String
    Public igEzUserLibTotCatNum, igEzUserLibCurCatNum, igEzUserLibCurCatSubNum As Integer
    Public Const igEzUserLibMaxCatNum As Integer = 40
    ''' <summary>
    ''' Arrays sized with the constant hold indices 0 to 40; the name read and write code uses only
    ''' 1 to 40.
    ''' </summary>
    Public sgEzUserLibCatName(igEzUserLibMaxCatNum) As String
    ' ****** ≥]©wπıÆ◊
    Public bgEzUserLibInsLayCtr, bgEzUserLibInsLayMod As Boolean
    Public sgEzUserLibInsLayer As String
    Public sgEzUserLibInsLayer_Default(igEzUserLibMaxCatNum) As String
    ' ** ≥]©w¿∏ßk
    Public igEzUserLibImage_Click_Pre, igEzUserLibImage_Click_Now, igEzUserLibCurPage As Integer
    Public bgEzUserLibInsLayForce As Boolean
    Public igEzUserLibInsSca As Integer
    Public igFormSelNum As Integer

    Sub EzUserLib_Main()

        ' GetObject with no path binds to an AutoCAD that is already running rather than starting
        ' one.
        AcadApp = GetObject(, "AutoCAD.Application")
        Thisdrawing = AcadApp.ActiveDocument

        ' ============ ™Ï©l≠»
        If igEzUserLibInsSca <= 0 Then
            igEzUserLibInsSca = 1
        End If
        igEzUserLibImage_Click_Pre = 0
        igEzUserLibImage_Click_Now = 1
        bgEzUserLibInsLayForce = False
        igEzUserLibCurPage = 1
        igEzUserLibCurCatNum = 1
        igFormSelNum = 0

        Dim GoLoop As Boolean = True
        Do While GoLoop
            ' A new dialog is built on each pass and disposed after its action, so the actions run
            ' with no dialog open, and only Cancel ends the loop.
            Dim aFm As New EzUserLib()
            If aFm.ShowDialog() = DialogResult.Cancel Then
                GoLoop = False
            Else
                ' Any other value runs nothing, and the dialog is shown again.
                Select Case igFormSelNum
                    Case 1
                        EzUserLib_Batch()
                    Case 2
                        EzUserLib_MkImage()
                    Case 3
                        EzUserLib_WriteCatName()
                    Case 4
                        EzUserLib_InsBlock()
                End Select
            End If
            aFm.Dispose()
        Loop

        Thisdrawing = Nothing

    End Sub

    Private Sub EzUserLib_InsBlock()
        Dim GoLoop As Boolean
        Dim DwgPath As String

        If igEzUserLibCurCatNum < 10 Then
            DwgPath = sgEzUserLibPath & "\usrlib0" & CStr(igEzUserLibCurCatNum) & "\ezu0" & CStr(igEzUserLibCurCatNum) _
                & "-" & CStr((igEzUserLibCurPage - 1) * iImageFunNum + igEzUserLibImage_Click_Now)
        Else
            DwgPath = sgEzUserLibPath & "\usrlib" & CStr(igEzUserLibCurCatNum) & "\ezu" & CStr(igEzUserLibCurCatNum) _
                & "-" & CStr((igEzUserLibCurPage - 1) * iImageFunNum + igEzUserLibImage_Click_Now)
        End If
        DwgPath = DwgPath & ".dwg"

        GoLoop = True
        Dim Center As Point3d
        Dim PickPoint(2) As Double
        ' Each picked point inserts one copy at rotation 0, using the current scale and layer;
        ' GetPoint throws when the prompt is ended or cancelled, which stops the loop.
        Do While GoLoop
            Try
                PickPoint = Thisdrawing.Utility.GetPoint(, "\n插入點 ?? ")
            Catch ex As Exception
                GoLoop = False
            End Try

            If GoLoop = True Then
                Center = New Point3d(PickPoint(0), PickPoint(1), PickPoint(2))

                EzDrawObj.gEz_NewBlockFromFile(DwgPath, Center, igEzUserLibInsSca, 0, sgEzUserLibInsLayer)
            End If

        Loop

    End Sub

    Private Sub EzUserLib_Batch()
        ' ************* ≈Ò¶Len, ®îΩ√ßJDATABASE
        Dim SS1 As AcadSelectionSet
        Dim MyBlock As AcadBlockReference
        Dim CatNum, i As Integer
        CatNum = igEzUserLibCurCatNum
        Dim InsertionPoint(2) As Double

        ' Any earlier set named "ssuserlib" is deleted so Add can reuse the name; setting i to
        ' Count ends the loop after the delete.
        For i = 0 To Thisdrawing.SelectionSets.Count - 1
            If Thisdrawing.SelectionSets.Item(i).Name = "ssuserlib" Then
                SS1 = Thisdrawing.SelectionSets.Item(i)
                SS1.Delete()
                i = Thisdrawing.SelectionSets.Count
            End If
        Next i

        SS1 = Thisdrawing.SelectionSets.Add("ssuserlib")
        SS1.Clear()

        InsertionPoint(0) = 0
        InsertionPoint(1) = 0
        InsertionPoint(2) = 0

        Dim sDir, sWmf, sEntryDwg, sDwg, sEntryPrefix As String

        If CatNum < 10 Then
            sDir = sgEzUserLibPath & "\usrlib0" & CStr(CatNum)
            sEntryPrefix = "\ezu0" & CStr(CatNum) & "-"
        Else
            sDir = sgEzUserLibPath & "\usrlib" & CStr(CatNum)
            sEntryPrefix = "\ezu" & CStr(CatNum) & "-"
        End If

        ' Source drawings 1.dwg to 1000.dwg in the category folder are scanned, and numbers that
        ' are missing are skipped. Each one found is exported as a preview and copied, with
        ' overwrite, to its ezuNN-i.dwg entry name.
        For i = 1 To 1000

            sDwg = sDir & "\" & CStr(i) & ".dwg"
            ' The preview name has no extension; Export adds it, which gives the .wmf name that
            ' DispImage reads.
            sWmf = sDir & sEntryPrefix & CStr(i)
            sEntryDwg = sDir & sEntryPrefix & CStr(i) & ".dwg"

            If bgEzFile_FileExist(sDwg) Then
                MyBlock = Thisdrawing.ModelSpace.InsertBlock(InsertionPoint, sDwg, 1.0, 1.0, 1.0, 0.0, Type.Missing)

                ' Zooming to extents and regenerating frames the inserted block in the view before
                ' the export.
                Thisdrawing.Application.ZoomExtents()
                Thisdrawing.Regen(AcRegenType.acActiveViewport)

                SS1.Clear()
                ' Selecting all takes every object in the drawing, so the preview holds whatever
                ' is already in the drawing as well as the inserted block.
                SS1.Select(AcSelect.acSelectionSetAll)

                If SS1.Count > 0 Then
                    Thisdrawing.Export(sWmf, "wmf", SS1)
                End If

                MyBlock.Delete()
                bgEzFile_CopyFile(sDwg, sEntryDwg, True)
            End If

        Next i
    End Sub

    Private Sub EzUserLib_MkImage()
        ' ************* ≈Ò¶Len, ®îΩ√ßJDATABASE

        Dim SS1 As AcadSelectionSet
        Dim Ent As AcadEntity
        Dim i As Integer

        Dim varPoint As Object
        Dim Origin(2), BasePoint(2) As Double

        Origin(0) = 0
        Origin(1) = 0
        Origin(2) = 0

        For i = 0 To Thisdrawing.SelectionSets.Count - 1
            If Thisdrawing.SelectionSets.Item(i).Name = "ssuserlib" Then
                SS1 = Thisdrawing.SelectionSets.Item(i)
                SS1.Delete()
                i = Thisdrawing.SelectionSets.Count
            End If
        Next i

        SS1 = Thisdrawing.SelectionSets.Add("ssuserlib")
        SS1.Clear()

        ' **** ßO¿s user block
        On Error Resume Next
        SS1.SelectOnScreen()

        If SS1.Count = 0 Then Exit Sub

        On Error Resume Next
        varPoint = Thisdrawing.Utility.GetPoint(, "\n插入基準點 : ??")

        ' A failed or cancelled GetPoint leaves varPoint as Nothing; only a Double() point goes
        ' on, and Z is forced to 0 so the moves stay in plan.
        If TypeName(varPoint) = "Nothing" Then Exit Sub

        If TypeName(varPoint) = "Double()" Then
            BasePoint(0) = varPoint(0)
            BasePoint(1) = varPoint(1)
            BasePoint(2) = 0
        Else
            Exit Sub
        End If

        Dim imgpath As String
        If igEzUserLibCurCatNum < 10 Then
            imgpath = sgEzUserLibPath & "\usrlib0" & CStr(igEzUserLibCurCatNum) & "\ezu0" & CStr(igEzUserLibCurCatNum) _
                & "-" & CStr((igEzUserLibCurPage - 1) * iImageFunNum + igEzUserLibImage_Click_Now)
        Else
            imgpath = sgEzUserLibPath & "\usrlib" & CStr(igEzUserLibCurCatNum) & "\ezu" & CStr(igEzUserLibCurCatNum) _
                & "-" & CStr((igEzUserLibCurPage - 1) * iImageFunNum + igEzUserLibImage_Click_Now)
        End If

        ' Clearing here makes the later message reflect only errors from the export, the moves and
        ' Wblock.
        Err.Clear()
        Thisdrawing.Export(imgpath, "wmf", SS1)

        ' The objects are shifted so the picked base point sits at the origin while Wblock writes
        ' them, which makes it the insertion base of the saved drawing. With base (100,50), an
        ' object at (110,50) is written at (10,0) and then moved back.
        For Each Ent In SS1
            Ent.Move(BasePoint, Origin)
        Next

        Thisdrawing.Wblock(imgpath & ".dwg", SS1)

        For Each Ent In SS1
            Ent.Move(Origin, BasePoint)
        Next
        ' Errors are skipped above so that the drawing is restored; a failed write is shown here.
        If Err.Number <> 0 Then MsgBox(imgpath & " 路徑無法製作檔案 !!")

        SS1 = Nothing
    End Sub

    ''' <summary>
    ''' Lines starting with # are skipped, and a blank line is an empty name, as
    ''' EzUserLib_WriteCatName writes it. The first 40 remaining lines fill categories 1 to 40,
    ''' extra lines are ignored, and missing ones stay empty.
    ''' </summary>
    Sub EzUserLib_ReadCatName()
        Dim sLines As System.Collections.Generic.List(Of String)
        sLines = bgEzFile_ReadTxtFile(sgEzDataBasePath & "\ezuserlibcat.txt")

        ' Every slot is cleared first, so categories the file does not supply end up empty.
        For i As Integer = 1 To igEzUserLibMaxCatNum
            sgEzUserLibCatName(i) = ""
        Next
        Dim sLine As String

        Dim iCat As Integer = 0
        For Each sLine In sLines
            ' Mid on an empty line returns "", so blank lines still use up a category number.
            If Mid(sLine, 1, 1) = "#" Then
            Else
                iCat = iCat + 1
                If iCat < igEzUserLibMaxCatNum + 1 Then
                    sgEzUserLibCatName(iCat) = sLine
                End If
            End If
        Next sLine

        sLines = Nothing
    End Sub

    ''' <summary>
    ''' Exactly 40 lines are written in category order, empty names included, so reading the file
    ''' back puts each name in its own slot unless the name begins with #.
    ''' </summary>
    Sub EzUserLib_WriteCatName()
        Dim sLines As New System.Collections.Generic.List(Of String)
        For i As Integer = 1 To igEzUserLibMaxCatNum
            sLines.Add(sgEzUserLibCatName(i))
        Next

        bgEzFile_WriteTxtFile(sgEzDataBasePath & "\ezuserlibcat.txt", sLines)

        sLines = Nothing
    End Sub
End Module
