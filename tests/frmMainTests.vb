Public Class frmMainTests
    Private Shared ReadOnly slozka As String = Path.GetDirectoryName(GetType(frmMain).Assembly.Location)

    'Runs the program's form as the program does and returns the text of the message box it shows.
    Private Shared Function spust() As String
        Dim frm As New frmMain(), zprava As String = Nothing, tiky As Integer
        Dim hlidac As New Timer With {.Interval = 50}
        AddHandler hlidac.Tick,
            Sub()
                tiky += 1
                For Each f As Form In Application.OpenForms
                    If f IsNot frm AndAlso f.Text = "CYRILOR" Then
                        zprava = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)
                        f.Close()
                        Return
                    End If
                Next
                If tiky > 1200 Then frm.Close()
            End Sub
        hlidac.Start()
        Application.Run(frm)
        hlidac.Dispose()
        Assert.True(frm.IsDisposed, "the program's window stays open")
        Return zprava
    End Function

    <Fact>
    Public Sub MissingFileIsReportedAndTheOthersStay()
        File.WriteAllText(Path.Combine(slozka, "ODESILATEL.DAT"), "odesilatel")
        File.WriteAllText(Path.Combine(slozka, "PACIENT.DAT"), "pacient")
        File.Delete(Path.Combine(slozka, "PARTNER.DAT"))
        Try
            Assert.Equal("Chybí soubory pro nahrání, spusťe program v prostředí WinVet", spust())
            Assert.True(File.Exists(Path.Combine(slozka, "ODESILATEL.DAT")))
            Assert.True(File.Exists(Path.Combine(slozka, "PACIENT.DAT")))
        Finally
            File.Delete(Path.Combine(slozka, "ODESILATEL.DAT"))
            File.Delete(Path.Combine(slozka, "PACIENT.DAT"))
        End Try
    End Sub
End Class
