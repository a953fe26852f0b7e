''' <summary>
''' These tests drive frmMain end to end. Each test writes data files from soubory next to the
''' program's assembly, runs the form through spust, and checks the message box text and which files
''' remain. volnyPort must run before the form: it picks a loopback port and points the program's
''' ftpServer setting at it. The upload test starts a Python FTP server on that port and accepts
''' only that server's certificate. The failure test calls volnyPort but starts no server.
''' </summary>
Public Class frmMainTests
    Private Shared ReadOnly slozka As String = Path.GetDirectoryName(GetType(frmMain).Assembly.Location)
    ''' <summary>
    ''' The upload test compares each uploaded file with the UTF-8 bytes of these values, so the
    ''' non-ASCII letters also check the encoding.
    ''' </summary>
    Private Shared ReadOnly soubory As New Dictionary(Of String, String) From {
        {"ODESILATEL.DAT", "odesílatel"}, {"PACIENT.DAT", "pacient Alík"}, {"PARTNER.DAT", "partner č. 3, Brno"}}

    'Runs the program's form as the program does and returns the text of the message box it shows.
    Private Shared Function spust(frm As frmMain) As String
        Dim zprava As String = Nothing, tiky As Integer
        ' Ticks run on the UI thread inside the message loop of Application.Run, so the handler
        ' can read and close forms directly.
        Dim hlidac As New Timer With {.Interval = 50}
        AddHandler hlidac.Tick,
            Sub()
                tiky += 1
                For Each f As Form In Application.OpenForms
                    If f IsNot frm AndAlso f.Text = "CYRILOR" Then
                        ' Reads the private field msgbox_text by reflection; if that field is
                        ' absent, GetField returns Nothing and this line throws.
                        zprava = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)
                        f.Close()
                        Return
                    End If
                Next
                ' 1200 ticks at 50 ms is a 60-second timeout; zprava then stays Nothing, so the
                ' caller's Equal fails.
                If tiky > 1200 Then frm.Close()
            End Sub
        hlidac.Start()
        ' Blocks until frm closes, so the program must close its own window after the message box
        ' goes.
        Application.Run(frm)
        hlidac.Dispose()
        Assert.True(frm.IsDisposed, "the program's window stays open")
        Return zprava
    End Function

    Private Shared Sub zapis(ParamArray jmena As String())
        For Each jmeno In jmena
            File.WriteAllText(Path.Combine(slozka, jmeno), soubory(jmeno))
        Next
    End Sub

    Private Shared Function volnyPort() As Integer
        ' Port 0 lets the OS pick a free port; the listener is stopped so the FTP server can bind
        ' that port.
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        volnyPort = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
        Global.ftpcyrilor.My.MySettings.Default("ftpServer") = "ftp://localhost:" & volnyPort & "/"
    End Function

    <Fact>
    Public Sub MissingFileIsReportedAndTheOthersStay()
        zapis("ODESILATEL.DAT", "PACIENT.DAT")
        ' Only PARTNER.DAT is missing, so the test shows that one absent file is enough for the
        ' error.
        File.Delete(Path.Combine(slozka, "PARTNER.DAT"))
        Try
            Assert.Equal("Chybí soubory pro nahrání, spusťe program v prostředí WinVet", spust(New frmMain()))
            Assert.True(File.Exists(Path.Combine(slozka, "ODESILATEL.DAT")))
            Assert.True(File.Exists(Path.Combine(slozka, "PACIENT.DAT")))
        Finally
            File.Delete(Path.Combine(slozka, "ODESILATEL.DAT"))
            File.Delete(Path.Combine(slozka, "PACIENT.DAT"))
        End Try
    End Sub

    <Fact>
    Public Sub UploadSendsTheThreeFilesAndDeletesThem()
        Dim server As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(server)
        Dim port = volnyPort()
        Dim stub = Process.Start(New ProcessStartInfo("/usr/bin/python3", "ftpserver.py " & port & " " & server) With {
            .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory, .UseShellExecute = False})
        Try
            ' Waits up to 100 × 100 ms, that is 10 seconds, for the server to accept connections.
            For i = 1 To 100
                Try
                    Using New Net.Sockets.TcpClient("127.0.0.1", port)
                    End Using
                    Exit For
                Catch ex As Net.Sockets.SocketException
                    Threading.Thread.Sleep(100)
                End Try
            Next
            'Trusts the stand-in's certificate, made for localhost, and no other.
            Dim certifikat As String = New Security.Cryptography.X509Certificates.X509Certificate(server & ".pem").GetCertHashString()
            ' This callback is process-wide, so the Finally block resets it to Nothing.
            Net.ServicePointManager.ServerCertificateValidationCallback =
                Function(s, c, r, chyby) chyby = Net.Security.SslPolicyErrors.RemoteCertificateChainErrors AndAlso c.GetCertHashString() = certifikat
            zapis(soubory.Keys.ToArray())
            Dim frm As New frmMain()
            Assert.Equal("ÚSPĚCH! Soubory byly nahrány.", spust(frm))
            For Each soubor In soubory
                ' Each upload is named with frm.raz, an underscore, then the original file name.
                Assert.Equal(Text.Encoding.UTF8.GetBytes(soubor.Value), File.ReadAllBytes(Path.Combine(server, frm.raz & "_" & soubor.Key)))
                Assert.False(File.Exists(Path.Combine(slozka, soubor.Key)))
            Next
        Finally
            stub.Kill()
            Net.ServicePointManager.ServerCertificateValidationCallback = Nothing
            Directory.Delete(server, True)
            File.Delete(server & ".pem")
        End Try
    End Sub

    <Fact>
    Public Sub FailedUploadShowsTheSupportContacts()
        volnyPort()
        zapis(soubory.Keys.ToArray())
        Assert.Contains("Technická podpora pro CYRILOR:" & vbCrLf & "email: podpora@helpdesk.example", spust(New frmMain()))
        For Each soubor In soubory.Keys
            ' After a failed upload every file must still exist, so nothing is deleted before it
            ' is sent.
            Assert.True(File.Exists(Path.Combine(slozka, soubor)), soubor & " is lost")
            File.Delete(Path.Combine(slozka, soubor))
        Next
    End Sub
End Class
