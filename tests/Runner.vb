Imports System.IO
Imports System.Net
Imports System.Reflection

''' <summary>
''' Runs every test, closes the modal windows the program opens, serves tiles on 127.0.0.1.
''' </summary>
Module Runner
    ''' <summary>
    ''' Lets GetF, SetF and CallM reach the private and shared members of forms under test.
    ''' </summary>
    Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic
    ''' <summary>
    ''' Three folders above the build output directory.
    ''' </summary>
    Public DataDir As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../data"))
    ''' <summary>Handlers for the next modal forms, in order; message boxes are answered OK/Yes.</summary>
    Public Handlers As New Queue(Of Action(Of Form))
    Public Messages As New List(Of String)
    Public HandlerError As Exception
    ''' <summary>
    ''' Forms already dealt with, so a form that is still open on a later tick is not handled twice.
    ''' </summary>
    Private Handled As New HashSet(Of Form)
    ''' <summary>Tile requests seen, "z/x/y"; FailTile is answered 404.</summary>
    Public TileRequests As New List(Of String)
    Public FailTile As String = ""

    Function Main(ByVal args() As String) As Integer
        ' This is a Windows Forms timer, so its ticks run inside any message loop on this thread,
        ' including a modal window's; that is how modal windows opened by the tested code get
        ' answered.
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, AddressOf CloseModals
        t.Start()
        ' Set only in the process that Job04 starts; that process skips the tile server and the
        ' tests and just loads the photos given on the command line.
        If Environment.GetEnvironmentVariable("PICMAP_TEST_CHILD") = "1" Then Return CommandLineChild()
        ' The tests use a cache folder of their own, emptied first, so tile downloads reach the
        ' local server and show up in TileRequests.
        clsTileMapService.CacheFolder = Path.Combine(Path.GetTempPath(), "picMapTests")
        ClearTileCache()
        StartTileServer()
        Dim passed As Integer = 0, failed As Integer = 0
        For Each m As MethodInfo In GetType(Tests).GetMethods(BindingFlags.Public Or BindingFlags.Static)
            ' Reset so that the queued handlers, messages or failing tile of one test cannot leak
            ' into the next.
            Handlers.Clear() : Messages.Clear() : HandlerError = Nothing : TileRequests.Clear() : FailTile = ""
            Try
                m.Invoke(Nothing, Nothing)
                ' Errors in handlers are only recorded while inside the modal loop, so they are
                ' raised here to fail the test.
                If HandlerError IsNot Nothing Then Throw HandlerError
                passed += 1
                Console.WriteLine("PASS " & m.Name)
            Catch ex As Exception
                failed += 1
                ' Prefers the handler's error, then unwraps what MethodInfo.Invoke wrapped around
                ' the test's own exception.
                Dim e As Exception = If(HandlerError, If(TypeOf ex Is TargetInvocationException, ex.InnerException, ex))
                Console.WriteLine("FAIL " & m.Name & ": " & e.Message)
            End Try
            ' Copied to a list first because disposing forms changes OpenForms.
            For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                f.Dispose()
            Next
        Next
        Console.WriteLine(passed & " passed, " & failed & " failed")
        Return If(failed = 0, 0, 1)
    End Function

    ''' <summary>Job 4: started with photo files on the command line, as a file association does.</summary>
    Private Function CommandLineChild() As Integer
        Dim f As New Form1
        f.Show()
        Dim until As Date = Now.AddSeconds(20)
        ' Waits at most 20 seconds for the first message box, which is the load summary.
        Do While Messages.Count = 0 AndAlso Now < until
            Pump(100)
        Loop
        Console.WriteLine(GetF(f, "pictureFileNum") & " " & String.Join("|", Messages))
        Return If(GetF(f, "pictureFileNum") = 3, 0, 1)
    End Function

    Private Sub CloseModals(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
            If f.Modal AndAlso f.Visible AndAlso Not Handled.Contains(f) Then
                Handled.Add(f)
                ' Message boxes are answered OK or Yes without taking a handler from the queue,
                ' and their text is kept for the checks.
                If f.GetType.Name = "MessageBoxForm" Then
                    Messages.Add(GetF(f, "msgbox_text"))
                    ClickButton(f, "OK", "Yes")
                ElseIf Handlers.Count > 0 Then
                    Try
                        Handlers.Dequeue()(f)
                    Catch ex As Exception
                        ' Only the first error is kept; closing the form lets the code that opened
                        ' it continue.
                        If HandlerError Is Nothing Then HandlerError = ex
                        f.Close()
                    End Try
                Else
                    ' A modal window with no queued handler fails the test instead of blocking it.
                    If HandlerError Is Nothing Then HandlerError = New Exception("unexpected window " & f.Text)
                    f.Close()
                End If
            End If
        Next
    End Sub

    Sub ClickButton(ByVal f As Control, ParamArray texts() As String)
        For Each c As Control In f.Controls
            ' Only direct children are searched, and the first button whose text is in texts is
            ' clicked.
            If TypeOf c Is Button AndAlso texts.Contains(c.Text) Then CType(c, Button).PerformClick() : Return
        Next
    End Sub

    Sub Pump(ByVal ms As Integer)
        Dim until As Date = Now.AddMilliseconds(ms)
        Do While Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    Function GetF(ByVal o As Object, ByVal name As String) As Object
        Return o.GetType.GetField(name, Flags).GetValue(o)
    End Function

    Sub SetF(ByVal o As Object, ByVal name As String, ByVal value As Object)
        o.GetType.GetField(name, Flags).SetValue(o, value)
    End Sub

    Function CallM(ByVal o As Object, ByVal name As String, ParamArray args() As Object) As Object
        Return o.GetType.GetMethod(name, Flags).Invoke(o, args)
    End Function

    Function Ctl(ByVal f As Form, ByVal name As String) As Control
        ' Searches nested controls; a missing name throws on the empty result.
        Return f.Controls.Find(name, True)(0)
    End Function

    Sub ClearTileCache()
        If Directory.Exists(clsTileMapService.CacheFolder) Then Directory.Delete(clsTileMapService.CacheFolder, True)
    End Sub

    Sub Check(ByVal ok As Boolean, ByVal what As String)
        If Not ok Then Throw New Exception(what)
    End Sub

    ''' <summary>Tile colour that tells the tile apart from its neighbours.</summary>
    Function TileColor(ByVal z As Integer, ByVal x As Integer, ByVal y As Integer) As Color
        ' z, x and y each drive one channel, so neighbouring tiles differ; 10/909/403 gives (97,
        ' 225, 200).
        Return Color.FromArgb(255, (x * 37) Mod 256, (y * 59) Mod 256, (z * 20) Mod 256)
    End Function

    Private Sub StartTileServer()
        ' A random port in 18000–18999 makes a clash between parallel runs less likely.
        Dim port As Integer = 18000 + New Random().Next(1000)
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Environment.SetEnvironmentVariable("PICMAP_TILE_SERVER", "http://127.0.0.1:" & port)
        Dim th As New Threading.Thread(
            Sub()
                Do
                    Dim ctx As HttpListenerContext = listener.GetContext()
                    Dim p() As String = ctx.Request.Url.AbsolutePath.Split("/"c)
                    ' Takes the last three path segments, whatever map folder comes before them,
                    ' so .../10/909/403.png becomes 10/909/403.
                    Dim zxy As String = p(p.Length - 3) & "/" & p(p.Length - 2) & "/" & Path.GetFileNameWithoutExtension(p(p.Length - 1))
                    ' Locked because the tests read and clear the list from the main thread.
                    SyncLock TileRequests
                        TileRequests.Add(zxy)
                    End SyncLock
                    If zxy = FailTile Then
                        ctx.Response.StatusCode = 404
                    Else
                        Dim n() As String = zxy.Split("/"c)
                        Using bmp As New Bitmap(256, 256), g As Graphics = Graphics.FromImage(bmp), ms As New MemoryStream
                            ' One solid colour per tile lets a test tell which tile painted a
                            ' given pixel.
                            g.Clear(TileColor(n(0), n(1), n(2)))
                            bmp.Save(ms, Imaging.ImageFormat.Png)
                            ctx.Response.OutputStream.Write(ms.ToArray, 0, ms.Length)
                        End Using
                    End If
                    ctx.Response.Close()
                Loop
            End Sub) With {.IsBackground = True}
        ' Set as a background thread, so the endless loop does not keep the process alive after
        ' Main returns.
        th.Start()
    End Sub
End Module
