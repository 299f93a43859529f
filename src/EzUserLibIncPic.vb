''' <summary>
''' Shows the preview picture of the library entry currently chosen in the shared module state. On
''' load it builds the category's .wmf path from the category number, page and clicked slot, and
''' shows the picture only if the file exists. The loaded image is released when the form closes.
''' </summary>
Public Class EzUserLibIncPic

    Private Sub EzUserLibIncPic_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        DispImage()
    End Sub

    Private Sub DispImage()
        Dim imgpath, imgpathwmf As String
        If igEzUserLibCurCatNum < 10 Then
            imgpath = sgEzUserLibPath & "\usrlib0" & CStr(igEzUserLibCurCatNum) & "\ezu0" & CStr(igEzUserLibCurCatNum) _
                & "-"
        Else
            imgpath = sgEzUserLibPath & "\usrlib" & CStr(igEzUserLibCurCatNum) & "\ezu" & CStr(igEzUserLibCurCatNum) _
                & "-"
        End If

        imgpathwmf = imgpath & CStr((igEzUserLibCurPage - 1) * iImageFunNum + igEzUserLibImage_Click_Now) & ".wmf"

        If bgEzFile_FileExist(imgpathwmf) Then
            PictureBox1.Image = System.Drawing.Image.FromFile(imgpathwmf)
        End If
    End Sub

    ''' <summary>
    ''' Image.FromFile keeps the file open while the picture lives, so it is released on close.
    ''' </summary>
    Private Sub EzUserLibIncPic_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        If PictureBox1.Image IsNot Nothing Then PictureBox1.Image.Dispose()
    End Sub

End Class
