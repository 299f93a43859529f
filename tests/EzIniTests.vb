Imports ClassLibrary1

Public Class EzIniTests
    <Fact>
    Public Sub SettingsComeFromEzIniOnTheSupportPath()
        ' The # line is ignored, leading spaces are trimmed, and keys match whatever their case,
        ' as EZUSERLIB_40LAY shows.
        Session.Load("# userlibpath=wrong" & vbLf &
                     "userlibpath=%DIR%\lib" & vbLf & "  ezdatabase_path=%DIR%\db" & vbLf &
                     "userlibtotcatnum=55" & vbLf & "ezuserlib_layctr=1" & vbLf & "ezuserlib_laymod=2" & vbLf &
                     "ezuserlib_inssca=3" & vbLf & "ezuserlib_05lay=WALL" & vbLf & "EZUSERLIB_40LAY=DOOR" & vbLf &
                     "network=1" & vbLf & "networkpath=\\server\ez" & vbLf & "localpath=C:\ez")
        Assert.Equal(Dir & "\lib", sgEzUserLibPath)
        Assert.Equal(Dir & "\db", sgEzDataBasePath)
        ' 55 is held to 40; further down, -3 becomes 0.
        Assert.Equal(40, igEzUserLibTotCatNum)
        Assert.True(bgEzUserLibInsLayCtr)
        ' A flag value of 1 reads as true and 2 as false.
        Assert.False(bgEzUserLibInsLayMod)
        Assert.Equal(3, igEzUserLibInsSca)
        Assert.Equal("WALL", sgEzUserLibInsLayer_Default(5))
        Assert.Equal("DOOR", sgEzUserLibInsLayer_Default(40))
        ' With network=1, both sEzApr and EzAuth's path take networkpath. With network=0 below,
        ' sEzApr takes localpath instead.
        Assert.Equal("\\server\ez", sEzApr)
        Assert.Equal("\\server\ez", EzAuth.sgEzCadAuth_AppPath)
        Assert.Equal("C:\ez", sEzAprU)

        Session.Load("network=0" & vbLf & "networkpath=\\server\ez" & vbLf & "localpath=C:\ez" & vbLf & "userlibtotcatnum=-3")
        Assert.Equal("C:\ez", sEzApr)
        Assert.Equal(0, igEzUserLibTotCatNum)
    End Sub
End Class
