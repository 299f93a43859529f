' Wraps System.IO routines: reading text files into a string array or a list, writing and
' appending lists of lines, copying and deleting single files, testing whether a file or folder
' exists, listing one folder's files by extension, and stripping the last extension from a name.
' Each reader and writer uses a fixed encoding: the system default for bgEzFile_ReadFile, and Big5
' for the list-based read, write and append routines. A file should therefore be read back with
' the routine matching its writer. bgEzFile_ReadFile and bgEzFile_CopyFile call bgEzFile_FileExist
' first, and sgEzFile_FilesOfDir relies on sgEzFile_CutFileExtName to drop extensions.
Imports System.IO
Imports System.Text
Module EzFileDir
    ''' <summary>
    ''' 讀取獨立檔案 (取消BOM)
    ''' </summary>
    ''' <param name="sName"></param>
    ''' <returns></returns>
    Function bgEzFile_ReadFile(sName As String)
        ' Starts with one slot, so an empty file returns a one-element array whose slot is
        ' Nothing.
        Dim sLinesAry(0) As String
        ' Nothing is returned when the file is missing or the stream cannot be read; the function
        ' has no declared type, so callers receive an Object holding a String array.
        bgEzFile_ReadFile = Nothing
        If bgEzFile_FileExist(sName) = True Then
            Dim linenumber As Integer
            Dim fs As New FileStream(sName, FileMode.Open, FileAccess.Read)
            If fs.CanRead Then
                ' Encoding.Default decodes with the system's default encoding, not Big5 as the
                ' list readers use.
                Dim sr As New StreamReader(fs, System.Text.Encoding.Default)
                Try
                    ' linenumber starts at -1 so the first ReDim Preserve gives a one-element
                    ' array, and the array then grows by one per line; a three-line file ends with
                    ' indexes 0 to 2.
                    linenumber = -1
                    While sr.Peek <> -1
                        linenumber = linenumber + 1
                        ReDim Preserve sLinesAry(linenumber)
                        sLinesAry(linenumber) = sr.ReadLine
                    End While
                    sr.Close()
                    bgEzFile_ReadFile = sLinesAry
                Finally
                    If Not (sr Is Nothing) Then sr.Dispose()
                End Try
            End If
        End If
    End Function

    ''' <summary>
    ''' 移動、複製檔案
    ''' </summary>
    ''' <param name="sFmName">來源檔案</param>
    ''' <param name="sToName">目的檔案</param>
    ''' <param name="bOverRide">是否複寫</param>
    ''' <returns></returns>
    Function bgEzFile_CopyFile(sFmName As String, sToName As String, bOverRide As Boolean) As Boolean
        bgEzFile_CopyFile = False
        ' Returns False without copying when the source is missing or the destination folder does
        ' not exist; a bare file name as sToName has an empty folder part, which Directory.Exists
        ' rejects.
        If bgEzFile_FileExist(sFmName) Then
            Dim strParent As String = System.IO.Path.GetDirectoryName(sToName)
            If System.IO.Directory.Exists(strParent) Then
                Dim myfile As New FileInfo(sFmName)
                ' With bOverRide False an existing target makes CopyTo throw to the caller; the
                ' source file is kept, so this routine only copies.
                myfile.CopyTo(sToName, bOverRide)
                myfile = Nothing
                bgEzFile_CopyFile = True
            Else
                bgEzFile_CopyFile = False
            End If
        Else
            bgEzFile_CopyFile = False
        End If
    End Function
    ''' <summary>
    ''' Read File to List
    ''' </summary>
    ''' <param name="sFname"></param>
    ''' <returns></returns>
    Function bgEzFile_ReadTxtFile(ByVal sFname As String) As List(Of String)
        ' A missing file yields an empty list rather than Nothing.
        Dim TxtLst As New List(Of String)
        Dim fa As FileInfo = New FileInfo(sFname)
        If fa.Exists Then
            ' Lines are decoded as Big5, matching bgEzFile_WriteTxtFile and
            ' bgEzFile_AppendTxtFile.
            Dim mySr As IO.StreamReader = New IO.StreamReader(sFname, System.Text.Encoding.GetEncoding("BIG5"))
            While mySr.Peek >= 0
                TxtLst.Add(mySr.ReadLine)
            End While
            mySr.Close()
        End If
        Return TxtLst
    End Function
    ''' <summary>
    ''' 寫文字檔
    ''' </summary>
    ''' <param name="sFname"></param>
    ''' <param name="Lst"></param>
    Sub bgEzFile_WriteTxtFile(ByVal sFname As String, ByVal Lst As List(Of String))
        Try
            Dim tempStr As String
            ' Append False replaces any existing content; if the path cannot be opened or written,
            ' the message box is the only signal and the caller is not told.
            Dim mySr As IO.StreamWriter = New IO.StreamWriter(sFname, False, System.Text.Encoding.GetEncoding("Big5"))
            For Each tempStr In Lst
                mySr.WriteLine(tempStr)
            Next
            mySr.Flush()
            mySr.Close()
        Catch ex As Exception
            MsgBox(sFname & " 路徑無法製作檔案 !!")
        End Try
    End Sub
    ''' <summary>
    ''' 寫文字檔
    ''' </summary>
    ''' <param name="sFname"></param>
    ''' <param name="Lst"></param>
    Sub bgEzFile_AppendTxtFile(ByVal sFname As String, ByVal Lst As List(Of String))
        Try
            Dim tempStr As String
            ' Append True adds lines after existing content and creates the file when it does not
            ' exist.
            Dim mySr As IO.StreamWriter = New IO.StreamWriter(sFname, True, System.Text.Encoding.GetEncoding("Big5"))
            For Each tempStr In Lst
                mySr.WriteLine(tempStr)
            Next
            mySr.Flush()
            mySr.Close()
        Catch ex As Exception
            MsgBox(sFname & " 路徑無法製作檔案 !!")
        End Try
    End Sub
    ''' <summary>
    ''' 刪除一個檔案
    ''' </summary>
    ''' <param name="sFile"></param>
    ''' <returns></returns>
    Function bgEzFile_DelFile(sFile As String) As Boolean
        bgEzFile_DelFile = False
        Dim Finfo As New FileInfo(sFile)
        ' True only when a file existed and was removed; a missing file returns False, and a
        ' failing Delete throws to the caller.
        If Finfo.Exists Then
            Finfo.Delete()
            bgEzFile_DelFile = True
        End If
    End Function
    ''' <summary>
    ''' 掠過設定(WCS)之路徑中所有檔案(含目錄)，將合於掠過字串條件之檔案名稱置於List中
    ''' </summary>
    ''' <param name="sDir"></param>
    ''' <param name="sExt">檔案之副檔名，不含"."，如要取得所有檔案，使用"*"</param>
    ''' <param name="bInCludePath">是否含有路徑</param>
    ''' <param name="bInCludeExt">是否含有副檔名</param>
    ''' <returns></returns>
    Function sgEzFile_FilesOfDir(ByVal sDir As String, ByVal sExt As String, bInCludePath As Boolean, bInCludeExt As Boolean) As String()
        Dim bAll As Boolean
        ' An extension of * or an empty string selects every file.
        If sExt = "*" Or sExt = "" Then
            bAll = True
        End If
        Dim sLst(0) As String
        Dim sExtTemp As String = ""
        ' The filter is made upper-case with a leading dot, so either dwg or .DWG matches a file
        ' whose Extension is .dwg, compared upper-cased below.
        If Mid(sExt, 1, 1) <> "." Then
            sExtTemp = UCase("." + sExt)
        Else
            sExtTemp = UCase(sExt)
        End If
        Dim dir As DirectoryInfo = New DirectoryInfo(sDir)
        ' GetFiles without arguments lists only files directly in sDir, not subfolders or their
        ' contents.
        Dim dfile As FileInfo() = dir.GetFiles()
        Dim i As Integer = 0
        For Each myfile As FileInfo In dfile
            If bAll Then
                i = i + 1
                ' i counts matches and the array is resized to exactly i elements; with no matches
                ' the result is the initial one-element array holding Nothing.
                ReDim Preserve sLst(i - 1)
                If bInCludePath Then
                    sLst(i - 1) = myfile.FullName
                Else
                    sLst(i - 1) = myfile.Name
                End If
                If Not bInCludeExt Then
                    ' Extension removal runs after the path choice, so with bInCludePath the
                    ' folder stays and only the last extension is cut.
                    sLst(i - 1) = sgEzFile_CutFileExtName(sLst(i - 1))
                End If
            Else
                If UCase(myfile.Extension) = sExtTemp Then
                    i = i + 1
                    ReDim Preserve sLst(i - 1)
                    If bInCludePath Then
                        sLst(i - 1) = myfile.FullName
                    Else
                        sLst(i - 1) = myfile.Name
                    End If
                    If Not bInCludeExt Then
                        sLst(i - 1) = sgEzFile_CutFileExtName(sLst(i - 1))
                    End If
                End If
            End If
        Next myfile
        Return sLst
    End Function
    ''' <summary>
    ''' 檢查目錄是否存在
    ''' </summary>
    ''' <returns></returns>
    Function bgEzFile_DirExist(ByVal sDir As String) As Boolean
        bgEzFile_DirExist = False
        Dim Dinfo As New DirectoryInfo(sDir)
        If Dinfo.Exists Then
            bgEzFile_DirExist = True
        Else
            bgEzFile_DirExist = False
        End If
        Dinfo = Nothing
    End Function
    ''' <summary>
    ''' 檢查檔案是否存在
    ''' </summary>
    ''' <returns></returns>
    Function bgEzFile_FileExist(ByVal sFile As String) As Boolean
        bgEzFile_FileExist = False
        ' Exists is False for a folder path, so only files pass.
        Dim Finfo As New FileInfo(sFile)
        If Finfo.Exists Then
            bgEzFile_FileExist = True
        Else
            bgEzFile_FileExist = False
        End If
        Finfo = Nothing
    End Function
    ''' <summary>
    ''' 從路徑、檔案名稱(ByVal sFname As String)，扣除副檔名及最後一點...，並傳回
    ''' </summary>
    ''' <param name="sFname"></param>
    ''' <returns></returns>
    Function sgEzFile_CutFileExtName(ByVal sFname As String) As String
        Dim i As Integer = 1
        Dim iLen As Integer = Len(sFname)
        Dim sReturn As String = ""

        ' Scans backwards from the last character, building the tail in sReturn; a backslash (92)
        ' or slash (47) reached before any dot means the final name has no extension, so the whole
        ' input is returned. Setting i to 1 makes Next step to 0 and ends the loop.
        For i = iLen To 1 Step -1
            If Asc(Mid(sFname, i, 1)) = 92 Or Asc(Mid(sFname, i, 1)) = 47 Then
                sReturn = sFname
                i = 1
            ElseIf Mid(sFname, i, 1) = "." Then
                ' Only the last dot counts: b.tar.gz gives b.tar, and .cfg gives an empty string.
                sReturn = Mid(sFname, 1, i - 1)
                i = 1
            Else
                ' With no dot and no separator the loop rebuilds the whole input, so readme stays
                ' readme; an empty input returns an empty string.
                sReturn = Mid(sFname, i, 1) & sReturn
            End If
        Next
        Return sReturn
    End Function
End Module
