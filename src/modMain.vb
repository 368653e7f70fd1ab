''' <summary>Starts the program: shows the main window.</summary>
Module modMain

    Public Sub Main()
        System.Windows.Forms.Application.EnableVisualStyles()
        System.Windows.Forms.Application.Run(New frmMain())
    End Sub

End Module
