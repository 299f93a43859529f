' Loads program settings at startup from the first ez.ini found among the AutoCAD support folders.
' EzIni_Start splits the support path on semicolons and passes each folder to
' EzIni_Start_FindIniFile, which ends the search at the first folder where the file exists.
' EzIni_Start_FindIniFile turns each usable line into a key and a value and hands them to
' EzIni_Start_FindIniFile_ChkVal. That routine matches the key regardless of case and writes the
' value into module-level settings. Lines are applied in file order, so a later duplicate key
' overwrites an earlier one, and the network key must come before the path keys it governs.
Imports Autodesk.AutoCAD.Interop 'VB.Net 使用此行
Imports Autodesk.AutoCAD.Interop.Common  'VB.Net 使用此行

Module EzIni
''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'EzIni_Start: EzGis 主程式開始執行時，此程式先把 SupportPath 的路徑串每一段解析出來，找到 ez.ini 案的存在後，逐行把 ez.ini 
    '的檔案,解析出 "變數=值." 把變數指定給對應的程式變數
Public Sub EzIni_Start()
Dim AcadObj As AcadPreferences 'VB.Net 使用此行
Dim sSupportPath As String
Dim iLen As Integer
AcadObj = Autodesk.AutoCAD.ApplicationServices.Application.Preferences ' Get acad Object

sSupportPath = AcadObj.Files.SupportPath
iLen = Len(sSupportPath)
Dim bFound As Boolean  'DIM Boolean 變數開關,初定值 False = 解析網路路徑 True = 解析本機路徑
bFound = False
Dim k As Integer
Dim sDir As String = "" '每解析一段地址串 初定為空
' Cleared first so it stays empty when no folder holds ez.ini, or when the file sets no path that
' applies to the chosen network mode.
sEzApr = ""'清為 ""

    For k = 1 To iLen   '以SupportPath 為長度比對次數
        If bFound = False Then 'bFound=用來辨識是否已找到EZ.INI 存在的目錄
            ' Example: for "C:\a;;D:\b" the first ";" tests "C:\a", the second finds sDir empty
            ' and skips it, and "D:\b" is left for the check after the loop. Segments are not
            ' trimmed, so spaces around a semicolon stay in the folder name.
            If Mid(sSupportPath, k, 1) = ";" Then '以 ";" 為路徑分隔符
                '每找到一目錄先判斷是否有EZ.INI檔案
                If sDir <> "" Then 'If 辨識符前顯示 "" 則是空值或重複分隔符則不判斷ez.ini檔存在 bool可以保留原值
                    bFound = EzIni_Start_FindIniFile(sDir)
                    If bFound = True Then
                        ' Setting k to iLen makes Next step past it, so the loop ends at once.
                        k = iLen '盡快結束
                    End If
                End If
                sDir = ""
            Else '未出現辨識符,持續串文字
                sDir = sDir + Mid(sSupportPath, k, 1)
            End If
        End If
    Next
        ' A support path rarely ends with ";", so its last folder is tested only here.
        If sDir <> "" And bFound = False Then bFound = EzIni_Start_FindIniFile(sDir)  '尚找不到時再判斷最後一段路徑
End Sub
''' <summary>
''' Returns True whenever ez.ini exists in the folder, even if reading it yields Nothing and no
''' setting is applied, so the caller stops searching at that folder.
''' </summary>
Private Function EzIni_Start_FindIniFile(sPath As String) As Boolean
Const IniFileName = "ez.ini"
Dim iLen, j, k As Integer
Dim sKey, sValue As String
Dim sLine As String
Dim sLines() As String
Dim vLines As Object
Dim bEqu As Boolean
Dim sIniPath As String
sIniPath = sPath & "\" & IniFileName
If bgEzFile_FileExist(sIniPath) = True Then
    vLines = bgEzFile_ReadFile(sIniPath)
    If TypeName(vLines) = "Nothing" Then
    Else
        sLines = vLines
        For j = 0 To sLines.Length - 1
            ' Only the whole line is trimmed, so in "network = 1" the key is "network " with its
            ' trailing space, which matches no case and is ignored.
            sLine = Trim(sLines(j))
            If Len(sLine) = 0 Or Mid(sLine, 1, 1) = "#" Then
                '第一碼 = "#" 忽略列
            Else
                iLen = Len(sLine)
                sKey = ""
                sValue = ""
                bEqu = False
                ' Every "=" switches to the value side and is itself dropped, so "a=b=c" gives key
                ' "a" and value "bc". A line with no "=" becomes a key with an empty value.
                For k = 1 To iLen
                    If Mid(sLine, k, 1) = "=" Then  ' = 變數與值分隔符
                        bEqu = True
                    Else
                        If bEqu = True Then
                            sValue = sValue + Mid(sLine, k, 1) '等號後的所有值
                        Else
                            sKey = sKey + Mid(sLine, k, 1) '等號前為變數
                        End If
                    End If
                Next
                EzIni_Start_FindIniFile_ChkVal(sKey, sValue)
            End If
        Next
    End If
    Return True
Else
    Return False
End If
End Function
''' <summary>
''' Static Bn starts False and keeps its value across calls and across runs of EzIni_Start, so with
''' no network key only localpath sets the application path.
''' </summary>
Private Sub EzIni_Start_FindIniFile_ChkVal(S1 As String, S2 As String)
Static Bn As Boolean
Select Case LCase(S1)
Case "network"
    ' Val reads only a leading number, so "1" or "2" selects network mode, while "0", an empty
    ' value or text such as "yes" gives 0 and local mode.
    If Val(S2) = 0 Then
        Bn = False
    Else
        Bn = True
    End If
Case "networkpath"
    If Bn = True Then
        sEzApr = S2
        EzAuth.sgEzCadAuth_AppPath = S2
    End If
Case "localpath"
    If Bn = False Then
        sEzApr = S2
        EzAuth.sgEzCadAuth_AppPath = S2
    End If
    ' Set on every localpath key, whatever the network flag.
    sEzAprU = S2
Case "userlibpath"
    sgEzUserLibPath = S2
Case "userlibtotcatnum"
    ' An empty, negative or non-numeric value gives 0, and a count above igEzUserLibMaxCatNum is
    ' cut down to that maximum.
    If Val(S2) > 0 Then  '目錄數 <=0 時設為 0
        If Val(S2) > igEzUserLibMaxCatNum Then        'igEzUserLibTotCatNum 是目錄的總數量,上限 40
            igEzUserLibTotCatNum = igEzUserLibMaxCatNum
        Else
            igEzUserLibTotCatNum = Val(S2)
        End If
    Else
        igEzUserLibTotCatNum = 0
    End If
Case "ezdatabase_path"
    sgEzDataBasePath = S2
Case "ezuserlib_layctr"
    ' Only a value equal to 1 turns this on, so "true" or "2" turns it off.
    If Val(S2) = 1 Then
        bgEzUserLibInsLayCtr = True
    Else
        bgEzUserLibInsLayCtr = False
    End If
Case "ezuserlib_laymod"
    If Val(S2) = 1 Then
        bgEzUserLibInsLayMod = True
    Else
        bgEzUserLibInsLayMod = False
    End If
Case "ezuserlib_inssca"
    igEzUserLibInsSca = Val(S2)
' Keys 01 through 40 fill slots 1 to 40 of the layer array, and slot 0 is never set here.
Case "ezuserlib_01lay"
    sgEzUserLibInsLayer_Default(1) = S2
Case "ezuserlib_02lay"
    sgEzUserLibInsLayer_Default(2) = S2
Case "ezuserlib_03lay"
    sgEzUserLibInsLayer_Default(3) = S2
Case "ezuserlib_04lay"
    sgEzUserLibInsLayer_Default(4) = S2
Case "ezuserlib_05lay"
    sgEzUserLibInsLayer_Default(5) = S2
Case "ezuserlib_06lay"
    sgEzUserLibInsLayer_Default(6) = S2
Case "ezuserlib_07lay"
    sgEzUserLibInsLayer_Default(7) = S2
Case "ezuserlib_08lay"
    sgEzUserLibInsLayer_Default(8) = S2
Case "ezuserlib_09lay"
    sgEzUserLibInsLayer_Default(9) = S2
Case "ezuserlib_10lay"
    sgEzUserLibInsLayer_Default(10) = S2
Case "ezuserlib_11lay"
    sgEzUserLibInsLayer_Default(11) = S2
Case "ezuserlib_12lay"
    sgEzUserLibInsLayer_Default(12) = S2
Case "ezuserlib_13lay"
    sgEzUserLibInsLayer_Default(13) = S2
Case "ezuserlib_14lay"
    sgEzUserLibInsLayer_Default(14) = S2
Case "ezuserlib_15lay"
    sgEzUserLibInsLayer_Default(15) = S2
Case "ezuserlib_16lay"
    sgEzUserLibInsLayer_Default(16) = S2
Case "ezuserlib_17lay"
    sgEzUserLibInsLayer_Default(17) = S2
Case "ezuserlib_18lay"
    sgEzUserLibInsLayer_Default(18) = S2
Case "ezuserlib_19lay"
    sgEzUserLibInsLayer_Default(19) = S2
Case "ezuserlib_20lay"
    sgEzUserLibInsLayer_Default(20) = S2
Case "ezuserlib_21lay"
    sgEzUserLibInsLayer_Default(21) = S2
Case "ezuserlib_22lay"
    sgEzUserLibInsLayer_Default(22) = S2
Case "ezuserlib_23lay"
    sgEzUserLibInsLayer_Default(23) = S2
Case "ezuserlib_24lay"
    sgEzUserLibInsLayer_Default(24) = S2
Case "ezuserlib_25lay"
    sgEzUserLibInsLayer_Default(25) = S2
Case "ezuserlib_26lay"
    sgEzUserLibInsLayer_Default(26) = S2
Case "ezuserlib_27lay"
    sgEzUserLibInsLayer_Default(27) = S2
Case "ezuserlib_28lay"
    sgEzUserLibInsLayer_Default(28) = S2
Case "ezuserlib_29lay"
    sgEzUserLibInsLayer_Default(29) = S2
Case "ezuserlib_30lay"
    sgEzUserLibInsLayer_Default(30) = S2
Case "ezuserlib_31lay"
    sgEzUserLibInsLayer_Default(31) = S2
Case "ezuserlib_32lay"
    sgEzUserLibInsLayer_Default(32) = S2
Case "ezuserlib_33lay"
    sgEzUserLibInsLayer_Default(33) = S2
Case "ezuserlib_34lay"
    sgEzUserLibInsLayer_Default(34) = S2
Case "ezuserlib_35lay"
    sgEzUserLibInsLayer_Default(35) = S2
Case "ezuserlib_36lay"
    sgEzUserLibInsLayer_Default(36) = S2
Case "ezuserlib_37lay"
    sgEzUserLibInsLayer_Default(37) = S2
Case "ezuserlib_38lay"
    sgEzUserLibInsLayer_Default(38) = S2
Case "ezuserlib_39lay"
    sgEzUserLibInsLayer_Default(39) = S2
Case "ezuserlib_40lay"
    sgEzUserLibInsLayer_Default(40) = S2
End Select
End Sub
End Module
