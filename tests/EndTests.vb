''' <summary>
''' A message box, Shift+F1 and F1 as a user meets them, on a copy of the program of its own on a display of its own
''' (F1 ends the program, so not the one the other tests share).
''' </summary>
Public Class EndTests
    Private mstrDisplay As String

    Private Function fncRun(strCmd As String, strArgs As String, Optional strDir As String = Nothing) As Diagnostics.Process
        Dim psi As New Diagnostics.ProcessStartInfo(strCmd, strArgs) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        If strDir IsNot Nothing Then psi.WorkingDirectory = strDir
        If mstrDisplay IsNot Nothing Then psi.EnvironmentVariables("DISPLAY") = mstrDisplay
        Return Diagnostics.Process.Start(psi)
    End Function

    Private Function fncXdotool(strArgs As String) As String
        Using p As Diagnostics.Process = fncRun("xdotool", strArgs)
            Dim strOut As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return strOut.Trim()
        End Using
    End Function

    ''' <summary>Waits for the top window named strName (the print-range screen's is " ") and gives it the keyboard.</summary>
    Private Function fncFocus(Optional strName As String = " ") As String
        ' A search that meets a window as it goes away stops with BadWindow and finds nothing: it is run again.
        Dim strWin As String = ""
        For intTry As Integer = 1 To 10
            strWin = fncXdotool("search --sync --maxdepth 1 --onlyvisible --name ""^" & strName & "$""").Split(CChar(vbLf))(0)
            If strWin <> "" Then Exit For
        Next
        fncXdotool("windowfocus --sync " & strWin)
        Return strWin
    End Function

    <Fact>
    Public Sub Message_box_and_operator_change_then_F1_ends_the_program_cleanly_and_saves_the_operator()
        Dim strDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "H0806MTA_EndTests")
        If IO.Directory.Exists(strDir) Then IO.Directory.Delete(strDir, True)
        IO.Directory.CreateDirectory(IO.Path.Combine(strDir, "INI"))
        Dim strBin As String = AppDomain.CurrentDomain.BaseDirectory
        For Each strFile As String In IO.Directory.GetFiles(strBin, "*.dll").Concat({IO.Path.Combine(strBin, "H0806MTA.exe"), IO.Path.Combine(strBin, "INI", "初期設定.xml")})
            IO.File.Copy(strFile, strFile.Replace(strBin, strDir & "/"))
        Next

        Using xvfb As Diagnostics.Process = fncRun("Xvfb", "-displayfd 1 -screen 0 1280x1024x24")
            mstrDisplay = ":" & xvfb.StandardOutput.ReadLine().Trim()
            Using p As Diagnostics.Process = fncRun("mono", "H0806MTA.exe", strDir)
                Try
                    ' A supplier range with no supplier: F8 stops with a message box, answered with OK.
                    Dim strWin As String = fncFocus()
                    Threading.Thread.Sleep(1000)
                    fncXdotool("mousemove --window " & strWin & " 240 302 click 1")
                    fncXdotool("key ctrl+a")
                    fncXdotool("type 500")
                    fncXdotool("key Tab ctrl+a")
                    fncXdotool("type 600")
                    fncXdotool("key Tab F8")
                    fncFocus("H0806MTA")
                    fncXdotool("key Return")
                    ' The user clicks back into the screen (the 仕入先 From box, at 220,293 in the definition).
                    fncXdotool("mousemove --window " & fncFocus() & " 240 302 click 1")
                    fncXdotool("key shift+F1")
                    Threading.Thread.Sleep(2000)
                    fncXdotool("type 42")
                    fncXdotool("key Return")
                    fncFocus()
                    fncXdotool("key F1")
                    Assert.True(p.WaitForExit(30000))
                    Assert.Equal(0, p.ExitCode)
                Finally
                    If Not p.HasExited Then p.Kill()
                    xvfb.Kill()
                End Try
            End Using
        End Using
        Dim strIni As String = IO.File.ReadAllText(IO.Path.Combine(strDir, "INI", "初期設定.xml"), Text.Encoding.GetEncoding("Shift_JIS"))
        Assert.Contains("<Xml担当者>00042</Xml担当者>", strIni)
    End Sub
End Class
