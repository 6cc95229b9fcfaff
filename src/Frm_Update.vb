Imports SSCommon.CompressFile
Imports TordeVio.SSData
Imports System.IO
Imports System.Net

Public Class Frm_Update

    Private FileToUpdate As String

    Private Sub Frm_Update_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label2.Text = "Retrieving Files:"
        Try
            ' The check fails when the arguments are empty or do not start with "/c"; both lead to
            ' the error message and exit, so the timer only starts for a "/c" argument.
            If Not Microsoft.VisualBasic.Left(Command(), 2) = "/c" Or Command() = String.Empty Then
                MsgBox("There was an error retrieving the file." & Environment.NewLine & _
                       "Contact Staffnet Administrator and try again.", MsgBoxStyle.Exclamation)
                Application.Exit()
            Else
                ' Everything after the first three characters ("/c" plus one separator) is taken
                ' as the file to request. For example, "/c abc.zip" (length 10) gives Mid(…, 4,
                ' 7), which is "abc.zip".
                FileToUpdate = Mid(Command(), 4, Len(Command()) - 3)
                ' The download runs from the timer tick rather than here, so the form and its
                ' label are shown before the blocking web request starts.
                Timer1.Start()
            End If
        Catch ex As Exception
            MsgBox("There was an error retrieving the file." & Environment.NewLine & _
                   "Contact Staffnet Administrator and try again.", MsgBoxStyle.Exclamation)
            Application.Exit()
        End Try
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            ' Stopping first makes the tick handler run only once per start, even though its work
            ' takes longer than the interval.
            Timer1.Stop()
            Dim loHTTP As HttpWebRequest
            loHTTP = WebRequest.Create("http://updates.example/getfile?file=" & FileToUpdate)
            loHTTP.Method() = "GET"
            ' The timeout is in milliseconds, so the request waits ten seconds before throwing
            ' into the outer Catch.
            loHTTP.Timeout() = 10000

            Dim loWebResponse As HttpWebResponse = CType(loHTTP.GetResponse(), HttpWebResponse)

            Dim loWebStream As Stream = loWebResponse.GetResponseStream()

            Dim loResponseStream As New System.IO.StreamReader(loWebStream)

            Dim lsResponse As String
            Dim lsFileName As String
            Dim fileDirectory As String
            ' The Finally block closes the reader and the response even if reading fails. The
            ' exception still goes to the outer Catch.
            Try
                lsResponse = loResponseStream.ReadToEnd()
            Finally
                loResponseStream.Close()
                loWebResponse.Close()
            End Try
            Me.Label2.Text = "Writing Staff Setup Files..."
            ' DoEvents lets the new label text paint before the synchronous file work below.
            Application.DoEvents()
            lsFileName = GetFileName(lsResponse)
            ' The last two characters of the extracted name are dropped before it is used as the
            ' local file name.
            lsFileName = Microsoft.VisualBasic.Left(lsFileName, Len(lsFileName) - 2)
            ' The first 38 characters of the response are discarded. The directory name is then
            ' taken from the remainder.
            fileDirectory = Microsoft.VisualBasic.Right(lsResponse, Len(lsResponse) - 38)
            fileDirectory = GetDirectoryName(fileDirectory)

            If lsResponse <> String.Empty Then

                ' Every later path is built under Data\Help beneath the application folder, so
                ' this folder must exist before the download writes into it.
                If Not Directory.Exists(Application.StartupPath & "\Data\Help\" & fileDirectory) Then Directory.CreateDirectory(Application.StartupPath & "\Data\Help\" & fileDirectory)

                If DownloadText(lsResponse, Application.StartupPath & "\Data\Help\" & fileDirectory & lsFileName) Then
                    Me.Label2.Text = "Unzipping Staff Setup..."
                    Application.DoEvents()
                    ' The archive is extracted into the same folder it was saved to, and the XML
                    ' list read below is expected there.
                    If UnZipFile(Application.StartupPath & "\Data\Help\" & fileDirectory & lsFileName, Application.StartupPath & "\Data\Help\" & fileDirectory) Then
                        Me.Label2.Text = "Reading Staff Setup Files..."
                        Application.DoEvents()

                        Dim setupData As New TordeVio.SSData

                        ' The table is given its two string columns before the read so that the
                        ' XML values go into the named columns.
                        Dim dtUpdate As New DataTable(STAFF_SETUP_LINES_TABLE)
                        Dim fromCol As New DataColumn(STAFF_SETUP_LINES_FROM_SETUP)
                        Dim toCol As New DataColumn(STAFF_SETUP_LINES_TO_SETUP)

                        fromCol.DataType = GetType(String)
                        toCol.DataType = GetType(String)

                        dtUpdate.Columns.Add(fromCol)
                        dtUpdate.Columns.Add(toCol)

                        setupData.ReadTableFromXMLFile(dtUpdate, Application.StartupPath & "\Data\Help\" & fileDirectory & "\" & STAFF_SETUP_LINES_TABLE & ".xml", STAFF_SETUP_LINES_TABLE)

                        ' An empty list counts as a failed update, and the application exits
                        ' without copying anything.
                        If dtUpdate.Rows.Count <> 0 Then

                            For Each row As DataRow In dtUpdate.Rows
                                Try
                                    ' The target is the startup path, then the row's destination,
                                    ' then its file name. The source is the same file name inside
                                    ' the extracted folder. An existing target is deleted first
                                    ' because File.Copy without the overwrite flag throws when the
                                    ' target exists.
                                    If File.Exists(Application.StartupPath & row(STAFF_SETUP_LINES_TO_SETUP) & row(STAFF_SETUP_LINES_FROM_SETUP)) Then
                                        File.Delete(Application.StartupPath & row(STAFF_SETUP_LINES_TO_SETUP) & row(STAFF_SETUP_LINES_FROM_SETUP))
                                    End If
                                    File.Copy(Application.StartupPath & "\Data\Help\" & fileDirectory & row(STAFF_SETUP_LINES_FROM_SETUP), _
                                              Application.StartupPath & row(STAFF_SETUP_LINES_TO_SETUP) & row(STAFF_SETUP_LINES_FROM_SETUP))
                                Catch
                                    MsgBox("There was an error updating the Staff Setup files." & Chr(13) & _
                                           "Contact Staffnet Administrator and try again.", MsgBoxStyle.Exclamation)
                                    Application.Exit()
                                    ' Return stops the loop at the first row that fails, so
                                    ' earlier rows remain copied and later ones are skipped.
                                    Return
                                End Try
                            Next

                        Else
                            MsgBox("There was an error updating the Staff Setup files." & Chr(13) & _
                                   "Contact Staffnet Administrator and try again.", MsgBoxStyle.Information)
                            Application.Exit()
                            Exit Sub
                        End If


                        ' This point is reached only after every row has been copied.
                        Me.Label2.Text = "Staff Setup is Updated. You may now Close this window."
                        MsgBox("Staff Setup is Updated.", MsgBoxStyle.Information)
                        Application.Exit()

                    Else
                        MsgBox("There was an error updating the Staff Setup files." & Chr(13) & _
                               "Contact Staffnet Administrator and try again.", MsgBoxStyle.Information)
                        Application.Exit()
                    End If
                Else
                    MsgBox("There was an error updating the Staff Setup files." & Chr(13) & _
                           "Contact Staffnet Administrator and try again.", MsgBoxStyle.Information)
                    Application.Exit()
                End If

            Else
                ' Unlike the other failure branches, this one shows the message without calling
                ' Application.Exit.
                MsgBox("There was an error updating the Staff Setup files." & Chr(13) & _
                       "Contact Staffnet Administrator and try again.", MsgBoxStyle.Information)
            End If
        Catch

            ' Web, parsing and file errors not caught above all end here with the same message and
            ' no exit call.
            MsgBox("There was an error updating the Staff Setup files." & Chr(13) & _
                   "Contact Staffnet Administrator and try again.", MsgBoxStyle.Information)

        End Try
    End Sub

End Class
