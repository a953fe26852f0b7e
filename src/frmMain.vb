''' <summary>
''' On load the form draws a random number into raz and starts a 1 ms timer. The first tick runs
''' procedura once. It checks that three .DAT files exist beside the executable and uploads each
''' over FTP with SSL, naming each remote file with raz and an underscore. It then asks the server
''' for each file's size and deletes the local files only if every size matches. The form closes in
''' every outcome.
''' </summary>
Public Class frmMain
    Public raz As String
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Every remote name in ftp starts with raz, so all three uploads from one run share one
        ' number.
        raz = razitko()
        budik.Interval = 1
        budik.Start()
    End Sub

    Sub procedura()
        On Error Resume Next
        Dim app As String, file As System.IO.FileInfo
        ' The timer is stopped and disposed on the first tick, so procedura does not run again.
        budik.Enabled = False
        budik.Stop()
        budik.Dispose()
        Dim neuspech As String = "Soubory nebyly nahrány. Zkontrolujte připojení k internetu." & vbCrLf & vbCrLf & "Technická podpora pro CYRILOR:" & vbCrLf & "email: podpora@helpdesk.example" & vbCrLf & "tel.: 555 000 111"
        Dim velikOdes, velikPac, velikPatr, nahranoOdes, nahranoPac, nahranoPatr As Long
        app = GetAppPath()
        Dim s1, s2, s3 As String
        s1 = app & "\ODESILATEL.DAT"
        s2 = app & "\PACIENT.DAT"
        s3 = app & "\PARTNER.DAT"
        ' If any one file is missing, the run ends before anything is uploaded.
        If System.IO.File.Exists(s1) = False Or System.IO.File.Exists(s2) = False Or System.IO.File.Exists(s3) = False Then
            MsgBox("Chybí soubory pro nahrání, spusťe program v prostředí WinVet", vbOKOnly, "CYRILOR")
            Me.Close()
            Exit Sub
        End If
        ftp("ODESILATEL.DAT", True)
        ftp("PACIENT.DAT", True)
        ftp("PARTNER.DAT", True)
        file = My.Computer.FileSystem.GetFileInfo(s1)
        velikOdes = file.Length
        file = My.Computer.FileSystem.GetFileInfo(s2)
        velikPac = file.Length
        file = My.Computer.FileSystem.GetFileInfo(s3)
        velikPatr = file.Length
        ' A failed size query returns -1, which can never equal a file length, so it falls into
        ' the failure branch.
        nahranoOdes = CLng(ftp("ODESILATEL.DAT", False))
        nahranoPac = CLng(ftp("PACIENT.DAT", False))
        nahranoPatr = CLng(ftp("PARTNER.DAT", False))
        ' The matching sizes are the only proof of success, because upload errors are skipped
        ' silently.
        If nahranoOdes <> velikOdes Or nahranoPac <> velikPac Or nahranoPatr <> velikPatr Then
            MsgBox(neuspech, vbOKOnly, "CYRILOR")
            Me.Close()
        Else
            IO.File.Delete(s1)
            IO.File.Delete(s2)
            IO.File.Delete(s3)
            MsgBox("ÚSPĚCH! Soubory byly nahrány.", vbOKOnly, "CYRILOR")
            Me.Close()
        End If
    End Sub

    Function ftp(ByVal soubor As String, ByVal upload As Boolean)
        On Error Resume Next
        ' On Error Resume Next skips failing lines and leaves this -1 in place. Upload calls
        ' always return it, and the caller ignores that.
        ftp = -1
        ' For example, if raz is 123456 and soubor is PACIENT.DAT, the URI is the ftpServer
        ' setting followed by 123456_PACIENT.DAT.
        Dim uri As String = My.Settings.ftpServer & raz & "_" & soubor, username As String = "YOUR_FTP_USERNAME", password As String = "YOUR_FTP_PASSWORD", app As String
        app = GetAppPath()
        Dim Rqst As System.Net.FtpWebRequest = Net.WebRequest.Create(uri)
        Rqst.Credentials = New Net.NetworkCredential(username, password)
        Rqst.UsePassive = True
        Rqst.KeepAlive = True
        Rqst.EnableSsl = True
        If upload = True Then
            Rqst.Method = Net.WebRequestMethods.Ftp.UploadFile
            Dim bFile As Byte() = IO.File.ReadAllBytes(app & "\" & soubor)
            Dim upStream As IO.Stream = Rqst.GetRequestStream()
            upStream.Write(bFile, 0, bFile.Length)
            upStream.Close()
            upStream.Dispose()
        Else
            Rqst.Method = Net.WebRequestMethods.Ftp.GetFileSize
            Dim response As System.Net.FtpWebResponse = Rqst.GetResponse
            Dim rStream As System.IO.Stream = response.GetResponseStream
            ftp = response.ContentLength
            rStream.Close()
            rStream.Dispose()
            response.Close()
        End If
    End Function

    Public Function GetAppPath() As String
        Dim intPos As Integer
        Dim strAppPath As String
        strAppPath = Reflection.Assembly.GetExecutingAssembly.Location
        intPos = strAppPath.Length - 1
        ' The loop walks back to the last separator and cuts before it. For example, C:\App\x.exe
        ' gives C:\App, with no trailing separator, so callers add "\".
        While strAppPath.Substring(intPos, 1) <> IO.Path.DirectorySeparatorChar
            intPos = intPos - 1
        End While
        strAppPath = strAppPath.Substring(0, intPos)
        GetAppPath = strAppPath

    End Function

    Public Sub Delay(ByVal dblSecs As Double)
        Const TICK As Double = 1.1574074074074073E-05
        Dim dblWaitTil As Date
        ' The loop waits dblSecs plus TICK seconds. DoEvents keeps the window processing messages
        ' while it waits.
        dblWaitTil = Now.AddSeconds(TICK).AddSeconds(dblSecs)
        Do Until Now > dblWaitTil
            Application.DoEvents()
        Loop
    End Sub

    Public Function razitko()
        Dim x As Random = New Random
        ' Next excludes its upper bound, so raz falls between 10000 and 999998.
        razitko = x.Next(10000, 999999)
    End Function

    ''' <summary>
    ''' With Interval 1, this fires as soon as the message loop runs after Load.
    ''' </summary>
    Private Sub budik_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles budik.Tick
        procedura()
    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click
    End Sub
End Class
