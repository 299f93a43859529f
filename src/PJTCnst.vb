Module PJTCnst
    ''' <summary>Thumbnails on one page of the user library, as every other path counts them.</summary>
    Public Const iImageFunNum As Integer = 50
    ''' <summary>The folder mark that the program's paths use.</summary>
    Public Const sFolderM1 As String = "\"
End Module
