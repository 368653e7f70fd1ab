Namespace Global.Allevo.Office

    ''' <summary>Base of clsMos: facts about the machine the program runs on.</summary>
    Public Class clsMosBase

        ''' <summary>True on Windows XP (NT 5.1 and 5.2).</summary>
        Public Shared Function IsWinXP() As Boolean
            Dim os As OperatingSystem = Environment.OSVersion
            Return os.Platform = PlatformID.Win32NT AndAlso os.Version.Major = 5 AndAlso os.Version.Minor >= 1
        End Function

    End Class

End Namespace
