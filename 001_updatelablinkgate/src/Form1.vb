Imports System.IO

Public Class Form1

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Public Sub Download()

        Dim directoryName As String = My.Application.Info.DirectoryPath
        Dim destinationFile As String = directoryName & "\lablinkgate.exe"


        Dim fileURL As String = My.Settings.UpdateUrl
        Dim myFileName As String

        ' Get the name of the file from the FileURL
        myFileName = My.Computer.FileSystem.GetName(fileURL)
        Dim myDestinationFile As String = directoryName & "\" & myFileName
        Try
            ' The new program is downloaded beside the old one, which is replaced only once the
            ' download has succeeded, so a failed update leaves the working program in place.
            My.Computer.Network.DownloadFile(fileURL, myDestinationFile & ".new", "", "", False, 100000, True)
            If System.IO.File.Exists(destinationFile) = True Then
                System.IO.File.Delete(destinationFile)
            End If
            System.IO.File.Move(myDestinationFile & ".new", myDestinationFile)

            MsgBox("ปรับปรุงโปรแกรมสำเร็จ  ระบบจะปิดโปรแกรม กรุณาเข้าใช้งานใหม่", MsgBoxStyle.Information, "ผลการอัปเดต")
            End
        Catch ex As Exception
            MsgBox("ปรับปรุงโปรแกรมไม่สำเร็จ  กรุณาเข้าใช้งานใหม่", MsgBoxStyle.Critical, "ผลการอัปเดต")
        End Try

    End Sub

    Private Sub ButtonX1_Click(sender As Object, e As EventArgs) Handles ButtonX1.Click
        Download()
    End Sub


End Class
