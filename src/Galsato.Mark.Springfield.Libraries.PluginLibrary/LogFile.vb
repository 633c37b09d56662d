Imports System
Imports System.IO
Imports System.Text
Imports System.Windows.Forms

''' <summary>
''' Provides some utility methods to write
''' entries to the application log file
''' </summary>
''' <remarks></remarks>
Public Class LogFile

    ''' <summary>
    ''' Writes one entry to a log file in the per-user application data folder and can also show it
    ''' in a message box. Errors while writing are not passed to the caller.
    ''' </summary>
    Public Shared Sub WriteLog(ByVal Location As String, ByVal LogText As String, ByVal IsError As Boolean, ByVal DisplayMessageBox As Boolean)

        Dim LogPath As String = Application.UserAppDataPath + "\" + Application.ProductName + ".log"
        Dim Log As StreamWriter = Nothing

        If File.Exists(LogPath) Then
            Try
                Dim fi As New System.IO.FileInfo(LogPath)
                ' Past 50000 bytes the log is renamed to the "_old" file, replacing any earlier
                ' one, so at most two log files exist. If the rename fails the current log keeps
                ' growing.
                If fi.Length > 50000 Then
                    Dim oldLogPath As String = Application.UserAppDataPath + "\" + Application.ProductName + "_old.log"
                    If File.Exists(oldLogPath) Then File.Delete(oldLogPath)
                    File.Move(LogPath, oldLogPath)
                End If
            Catch
            End Try
        End If

        Try

            Dim sb As New StringBuilder()

            sb.Append("Date/Time: " & DateTime.Now.ToShortDateString & ":" & DateTime.Now.ToShortTimeString & vbCrLf)
            sb.Append("Module:    " & Location & vbCrLf)
            sb.Append("Message:   " & LogText & vbCrLf)

            If DisplayMessageBox Then
                If IsError Then
                    MessageBox.Show(sb.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                Else
                    MessageBox.Show(sb.ToString, "Message", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                End If
            End If

            ' Append mode creates the file if it is missing, including just after a rotation.
            ' Opened here, so a log that is locked or denied is passed over like a failed write.
            Log = New StreamWriter(LogPath, True)

            ' A blank line separates each entry from the one before it.
            Log.WriteLine()

            If IsError Then Log.Write("** ERROR ** ")

            Log.WriteLine(sb.ToString)

        Catch
        Finally
            ' Closing in Finally releases the file even when a write throws.
            If Log IsNot Nothing Then Log.Close()
        End Try

    End Sub

    ' Alternate signature to simply set a value via code and easily comment out the writing of the
    ' debug log entries for Release so that performance is not hampered by disk writes
    Public Shared Sub WriteDebugLog(ByVal LogText As String)

    End Sub

End Class
