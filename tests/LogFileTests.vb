''' <summary>
''' Exercises LogFile.WriteLog against the real log file in Application.UserAppDataPath, named after
''' the product of the LogFile assembly, with an _old file beside it. The first test checks the
''' layout of an entry and the move of a large log. The second checks that an entry is shown through
''' the MessageBoxes capture, even when the log cannot be opened.
''' </summary>
Public Class LogFileTests

    <Fact>
    Public Sub WritesEntriesAndMovesABigLogToOld()
        Dim logPath As String = Path.Combine(Application.UserAppDataPath, ProductOf(GetType(LogFile)) & ".log")
        Dim oldPath As String = Path.Combine(Application.UserAppDataPath, ProductOf(GetType(LogFile)) & "_old.log")
        ' Both files are removed first, so the contents checked below come only from this test.
        File.Delete(logPath)
        File.Delete(oldPath)

        LogFile.WriteLog("Tests.Module", "first entry", False, False)
        LogFile.WriteLog("Tests.Module", "went wrong", True, False)
        Dim text As String = File.ReadAllText(logPath)
        Assert.Contains("Module:    Tests.Module", text)
        Assert.Contains("Message:   first entry", text)
        Assert.Contains("** ERROR ** Date/Time:", text)
        ' Splitting on the marker and skipping the first piece leaves one piece per marker, so
        ' exactly one error entry was written.
        Assert.Single(text.Split({"** ERROR **"}, StringSplitOptions.None).Skip(1))

        ' The extra 50,001 characters make the log large enough that the next write moves it to
        ' the _old file and starts a new one.
        File.AppendAllText(logPath, New String("x"c, 50001))
        LogFile.WriteLog("Tests.Module", "after the move", False, False)
        Assert.Contains("went wrong", File.ReadAllText(oldPath))
        Assert.DoesNotContain("went wrong", File.ReadAllText(logPath))
        Assert.Contains("after the move", File.ReadAllText(logPath))
    End Sub

    <Fact>
    Public Sub ShowsTheEntryInAMessageBoxWhenAsked()
        Using boxes As New MessageBoxes("OK")
            LogFile.WriteLog("Tests.Module", "shown to the user", True, True)
            Assert.Contains("Message:   shown to the user", boxes.Shown.Single)

            ' A log that another program holds open is passed over, and the entry still shown.
            Dim logPath As String = Path.Combine(Application.UserAppDataPath, ProductOf(GetType(LogFile)) & ".log")
            ' FileShare.None stops WriteLog from opening the log while this stream is open.
            Using held As New FileStream(logPath, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.None)
                LogFile.WriteLog("Tests.Module", "while the log is held", True, True)
            End Using
            ' Last is used because the first entry was shown as well.
            Assert.Contains("Message:   while the log is held", boxes.Shown.Last)
        End Using
    End Sub

End Class
