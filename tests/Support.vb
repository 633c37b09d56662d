Imports System.Reflection
Imports System.Net
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Answers every message box that the code under test shows, with the first of its buttons named
''' in Answers ("OK", "Cancel", "Yes", "No"; else its first button), and keeps their texts. Other
''' modal forms go to OnDialog.
''' </summary>
Public NotInheritable Class MessageBoxes
    Implements IDisposable

    Public ReadOnly Shown As New List(Of String)
    Private ReadOnly answers As String()
    Private ReadOnly answered As New HashSet(Of Form)
    Private WithEvents watch As New System.Windows.Forms.Timer With {.Interval = 20}

    Public Sub New(ParamArray answers As String())
        Me.answers = answers
        watch.Start()
    End Sub

    ''' <summary>Called once for each other modal form that opens, e.g. to read and close it.</summary>
    Public OnDialog As Action(Of Form)

    Private Sub Answer(sender As Object, e As EventArgs) Handles watch.Tick
        For Each box As Form In Application.OpenForms.Cast(Of Form).ToList
            If box.GetType.Name <> "MessageBoxForm" Then
                If box.Modal AndAlso box.Visible AndAlso OnDialog IsNot Nothing AndAlso answered.Add(box) Then OnDialog(box)
            ElseIf answered.Add(box) Then
                Shown.Add(CStr(box.GetType.GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(box)))
                Dim buttons As List(Of Button) = box.Controls.OfType(Of Button).ToList
                Dim choice As Button = answers.Select(Function(a) buttons.Find(Function(b) b.Text = a)).FirstOrDefault(Function(b) b IsNot Nothing)
                If choice Is Nothing Then choice = buttons(0)
                choice.PerformClick()
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        watch.Stop()
        watch.Dispose()
    End Sub
End Class

''' <summary>A folder of its own under the system's temporary folder, deleted at the end.</summary>
Public Class TempFolder
    Implements IDisposable

    Public ReadOnly Path As String = IO.Path.Combine(IO.Path.GetTempPath, "snowball-test-" & Guid.NewGuid.ToString("N")) & IO.Path.DirectorySeparatorChar

    Public Sub New()
        Directory.CreateDirectory(Path)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(Path) Then Directory.Delete(Path, True)
    End Sub
End Class

''' <summary>Serves fixed answers on 127.0.0.1, one a path, for the download tests.</summary>
Public Class TestWebServer
    Implements IDisposable

    Public ReadOnly Url As String
    Private ReadOnly listener As New HttpListener
    Private ReadOnly pages As New Dictionary(Of String, String)

    Public Sub New()
        ' Mono posts WebClient's DownloadStringCompleted to the thread that made the process's first
        ' control, which need not be this test's thread, and that never pumps it. With no Windows Forms
        ' context here, the event is raised on the thread pool instead.
        WindowsFormsSynchronizationContext.AutoInstall = False
        SynchronizationContext.SetSynchronizationContext(Nothing)
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Url = "http://127.0.0.1:" & CType(probe.LocalEndpoint, IPEndPoint).Port & "/"
        probe.Stop()
        listener.Prefixes.Add(Url)
        listener.Start()
        Dim serving As New Thread(AddressOf Serve) With {.IsBackground = True}
        serving.Start()
    End Sub

    ''' <summary>Serves Text at Url &amp; PathName; Nothing as Text answers 403 Forbidden.</summary>
    Public Sub Add(PathName As String, Text As String)
        SyncLock pages
            pages(PathName) = Text
        End SyncLock
    End Sub

    Private Sub Serve()
        Try
            Do
                Dim context As HttpListenerContext = listener.GetContext
                Dim text As String = Nothing
                SyncLock pages
                    pages.TryGetValue(context.Request.Url.AbsolutePath.TrimStart("/"c), text)
                End SyncLock
                If text Is Nothing Then
                    context.Response.StatusCode = 403
                Else
                    Dim body As Byte() = Encoding.UTF8.GetBytes(text)
                    context.Response.OutputStream.Write(body, 0, body.Length)
                End If
                context.Response.Close()
            Loop
        Catch
            ' The listener was stopped.
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        WindowsFormsSynchronizationContext.AutoInstall = True
        listener.Close()
    End Sub
End Class

Public Module Products
    ''' <summary>
    ''' What Application.ProductName gives inside the code of T's assembly: with no program of its
    ''' own started, as in these tests, Mono names the product of the calling assembly.
    ''' </summary>
    Public Function ProductOf(T As Type) As String
        Return CType(Attribute.GetCustomAttribute(T.Assembly, GetType(AssemblyProductAttribute)), AssemblyProductAttribute).Product
    End Function
End Module
