' Holds shared state for the add-in: the COM document the EzUtility helpers act on, the numeric
' tolerance and display precisions, and path strings, plus small helpers for random numbers and
' path slashes.
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.Interop

Imports Autodesk.AutoCAD.DatabaseServices
Module Module1

    Public bgEzAuthIsPass As Boolean '授权文件检测

    ''' <summary>
    ''' Differences below this tolerance are treated as zero by the distance helpers.
    ''' </summary>
    Public Const Ez_Zero = 0.0000000001, dgEz_Zero = 0.0000000001  '精度
    Public Const dgEzMtoChai As Double = 10.89 '米转尺
    Public sCarAdd(10) As String '洗车房地址
    Public iCarNum As Integer '洗车房数量
    Public iGSumDec As Integer = 2 '面积汇总表精度
    Public iGDimDec As Integer = 1  '面积标注精度

    Public sgEzDataBasePath As String '图库路径
    Public sEzApr As String
    Public sEzLocalPath As String
    Public sEzAprU As String

    Public AcadApp As AcadApplication '未用
    ''' <summary>
    ''' Must be assigned before calling the EzUtility functions that read it.
    ''' </summary>
    Public Thisdrawing As AcadDocument

    Public Function EzSpace_GetRnd() As Single
        ' Randomize reseeds from the system timer on every call.
        Randomize()
        EzSpace_GetRnd = Rnd()
    End Function
    ''' <summary>
    ''' Each run of backslashes becomes one forward slash, because b records that the previous
    ''' character was a backslash; "C:\\a\b" becomes "C:/a/b".
    ''' </summary>
    Public Function EzUtl_ChkFileBackSlash(ByVal s1 As String) As String
        Dim s2 As String = "", b As Boolean, i As Integer
        b = False
        For i = 1 To Len(s1)
            If Mid(s1, i, 1) = "\" Then
                If b Then
                Else
                    s2 = s2 + "/"
                    b = True
                End If
            Else
                s2 = s2 + Mid(s1, i, 1)
                b = False
            End If
        Next
        EzUtl_ChkFileBackSlash = s2
    End Function
End Module
