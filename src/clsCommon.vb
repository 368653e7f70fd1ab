Namespace Global.Allevo.Office

    ''' <summary>Registry and clipboard helpers.</summary>
    Public Class clsCommon

        ''' <summary>A value under the current user's key, or Nothing when absent.</summary>
        Public Shared Function GetRegValue(ByVal keyPath As String, ByVal valueName As String) As Object
            Using key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(keyPath)
                If key Is Nothing Then Return Nothing
                Return key.GetValue(valueName)
            End Using
        End Function

        ''' <summary>Clears the clipboard.</summary>
        Public Shared Sub ClipboadClear()
            System.Windows.Forms.Clipboard.Clear()
        End Sub

    End Class

End Namespace
