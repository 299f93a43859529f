Module EzAuth
    ''' <summary>The program's folder, from ez.ini's networkpath or localpath.</summary>
    Public sgEzCadAuth_AppPath As String
End Module
