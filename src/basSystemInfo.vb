''' <summary>
''' 実行中のOSの情報. basFile.pGetPath2AppData が Windows XP かどうかを見るために使う.
''' </summary>
Module basSystemInfo

    Public Enum eOsVersion
        ''' <summary>
        ''' Windows XP 以外(Windows Vista 以降、Windows 以外を含む)
        ''' </summary>
        other = 0
        winXP = 1
    End Enum

    Public Structure pinfOs
        Public OSver As eOsVersion
    End Structure

    ''' <summary>
    ''' OSのバージョンを取得する
    ''' </summary>
    Public Function pGetOSVersionInfo(ByRef rinfOs As pinfOs) As eRetCode
        ' Windows XP is NT 5.1 (5.2 for its x64 edition).
        With System.Environment.OSVersion
            If .Platform = PlatformID.Win32NT AndAlso .Version.Major = 5 AndAlso .Version.Minor >= 1 Then
                rinfOs.OSver = eOsVersion.winXP
            Else
                rinfOs.OSver = eOsVersion.other
            End If
        End With
        Return eRetCode.ok
    End Function

End Module
