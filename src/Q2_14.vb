' Grades page layout settings on the first sheet of the active workbook: the window view, the
' right header, the centre footer picture and its color adjustments. AfterClose shuts the Office
' instance down before the base class's own close step runs.
Imports Microsoft.Office.Interop
Imports System.IO
Imports System.Drawing.Imaging
Public Class Q2_14
    Inherits clsExcelQuest

    Public Overrides Sub AfterClose()
        _Excel.CloseOffice()
        MyBase.AfterClose()
    End Sub

    Protected Overrides Function Mark1() As Boolean
        Dim result As New clsResult()
        Try
            Dim sheet As Excel._Worksheet
            sheet = _Excel.App.ActiveWorkbook.Sheets(1)
            ' View belongs to the active window rather than the sheet, so whichever window is
            ' active at grading time is judged.
            result.AddResult(_Excel.App.ActiveWindow.View = Excel.XlWindowView.xlPageLayoutView)
        Catch ex As Exception
            result.AddResult(False)
        End Try
        Return result.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim result As New clsResult()
        Try
            Dim sheet As Excel._Worksheet
            sheet = _Excel.App.ActiveWorkbook.Sheets(1)
            ' &D is Excel's header code for the current date.
            result.AddResult(sheet.PageSetup.RightHeader = "&D")
            ' The path comparison with 花.gif in the study work folder is left to
            ' clsOfficeQuest.CompPathName.
            result.AddResult(clsOfficeQuest.CompPathName(sheet.PageSetup.CenterFooterPicture.Filename, Path.Combine(StudyWorkFolderPath, "花.gif")))
        Catch ex As Exception
            result.AddResult(False)
        End Try
        Return result.IsRight
    End Function


    Protected Overrides Function Mark3() As Boolean
        Dim result As New clsResult()
        Try
            Dim sheet As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            Dim pictures As New List(Of Excel.Graphic)
            pictures.Add(sheet.PageSetup.CenterFooterPicture)
            pictures.Add(sheet.PageSetup.LeftFooterPicture)
            pictures.Add(sheet.PageSetup.RightFooterPicture)
            Dim isPictureExists = False
            For Each pic As Excel.Graphic In pictures
                ' Brightness and Contrast are fractions scaled by 100 and rounded by CInt, so 0.6
                ' or 0.5999 both give 60; every footer slot holding a picture must pass, and with
                ' none isPictureExists stays False.
                If Not String.IsNullOrEmpty(pic.Filename) Then
                    result.AddResult(pic.ColorType = Office.Core.MsoPictureColorType.msoPictureGrayscale)
                    result.AddResult(CInt(pic.Brightness * 100) = 60)
                    result.AddResult(CInt(pic.Contrast * 100) = 40)
                    isPictureExists = True
                End If
            Next
            result.AddResult(isPictureExists)
        Catch ex As Exception
            result.AddResult(False)
        End Try
        Return result.IsRight
    End Function
End Class
