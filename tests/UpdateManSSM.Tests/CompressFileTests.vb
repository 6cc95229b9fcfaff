Imports SSCommon.CompressFile

Public Class CompressFileTests

    <Fact>
    Public Sub ServerLineGivesTheZipNameAndItsFolder()
        ' The line has the shape the server sends: a 38-character base, then NAME/NAME.zip, then
        ' CR LF.
        Dim line As String = "http://updates.example/staffnet/files/StaffSetup/StaffSetup.zip" & vbCrLf
        ' GetFileName does not strip the line break. That stripping is left to DownloadText.
        Assert.Equal("StaffSetup.zip" & vbCrLf, GetFileName(line))
        Assert.Equal("StaffSetup\", GetDirectoryName(Mid(line, 39)))
    End Sub

    <Fact>
    Public Sub DownloadAndUnzipAnswerFalseWhenTheyFail()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Directory.CreateDirectory(folder)
        Dim notZip As String = Path.Combine(folder, "NotZip.zip")
        File.WriteAllText(notZip, "not a zip")
        ' The download of a missing local file fails and reports False rather than throwing.
        Assert.False(DownloadText(New Uri(Path.Combine(folder, "Missing.zip")).AbsoluteUri & vbCrLf, Path.Combine(folder, "Missing.zip")))
        ' A file that is not a zip archive makes UnZipFile report False.
        Assert.False(UnZipFile(notZip, folder))
    End Sub

End Class
