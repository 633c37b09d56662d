' Stand-in for SharePodLib, which talks to a connected iPod. No device is rebuilt here: a
' "connected device" is a folder laid out like an iPod's drive (iPod_Control\iTunes\iTunesDB and
' the songs under iPod_Control\Music). The folders come from the environment variable
' SHAREPODLIB_DEVICES, several separated by the path separator (":" here, ";" on Windows).
Namespace SharePodLib

    Public Enum IPodLoadAction
        DoNotLoadInitially
    End Enum

    Public Class SharePodLib
        Public Const DevicesVariable As String = "SHAREPODLIB_DEVICES"

        ''' <summary>One file system for each folder named by SHAREPODLIB_DEVICES.</summary>
        Public Shared ReadOnly Property RegisteredFileSystems As List(Of FileSystem)
            Get
                Dim result As New List(Of FileSystem)
                Dim folders As String = Environment.GetEnvironmentVariable(DevicesVariable)
                If folders IsNot Nothing Then
                    For Each folder As String In folders.Split(Path.PathSeparator)
                        If folder.Length > 0 Then result.Add(New FileSystem(folder))
                    Next
                End If
                Return result
            End Get
        End Property
    End Class

    Public Class FileSystem
        ''' <summary>The device folder's path, ending in a separator.</summary>
        Public ReadOnly Property DriveLetter As String

        Friend Sub New(ByVal Folder As String)
            DriveLetter = Folder.TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        End Sub

        Public Sub CopyFileFromDevice(ByVal Source As String, ByVal Destination As String)
            File.Copy(Source, Destination)
        End Sub
    End Class

    Public Class IPod
        Public ReadOnly Property FileSystem As FileSystem

        Private Sub New(ByVal FileSystem As FileSystem)
            Me.FileSystem = FileSystem
        End Sub

        ''' <summary>Every registered folder that holds an iPod_Control folder.</summary>
        Public Shared Function GetAllConnectedIPods(ByVal LoadAction As IPodLoadAction) As List(Of IPod)
            Dim result As New List(Of IPod)
            For Each fs As FileSystem In SharePodLib.RegisteredFileSystems
                If Directory.Exists(Path.Combine(fs.DriveLetter, "iPod_Control")) Then result.Add(New IPod(fs))
            Next
            Return result
        End Function
    End Class

End Namespace
