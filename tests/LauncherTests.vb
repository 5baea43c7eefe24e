Imports System.Reflection
Imports MediaPlugin

' One class, so that xUnit runs these WinForms tests one at a time.
Public Class LauncherTests
    ' The host program's key, handed in on every call.
    Const HostKey As String = "Hmm... Seems you decompiled me lol ^^ |for PST.Net v0.03+"

    ' Calls the plug-in as the host does. A WinForms Timer, started first, ticks inside the modal
    ' loop and hands each window that is up (Form1 or a message box) to act, which may close it.
    Private Shared Function Launch(ByVal name As String, ByVal psx As Byte, ByVal key As String, ByVal act As Action(Of Form)) As Boolean
        ' Each 300 ms tick hands every visible form to act again, so act can run several times on
        ' one window until it is closed or hidden.
        Dim clock As New Timer With {.Interval = 300}
        ' ToArray takes a copy of the open forms first, because act may close one, and closing a
        ' form while OpenForms is being enumerated would change that collection.
        AddHandler clock.Tick, Sub() Array.ForEach(Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible).ToArray(), act)
        clock.Start()
        Try
            ' The fixed 80, 100 and 120 are checked in the placement test, where they come back as
            ' volume 80 and location (100, 120).
            Return New MediaResourceLauncher().ReleaseResourcesAtDLL(name, 80, 100, 120, psx, key)
        Finally
            ' The timer is disposed in Finally so it stops even when the call throws, and none of
            ' its ticks reach the windows of a later test.
            clock.Dispose()
        End Try
    End Function

    ' What a message box says, as Mono's MessageBoxForm keeps it.
    Private Shared Function Said(ByVal box As Form) As String
        ' GetField returns Nothing on a runtime whose message box has no such field, and GetValue
        ' then throws.
        Return box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)
    End Function

    Private Shared Function Player(ByVal window As Form) As AxWMPLib.AxWindowsMediaPlayer
        ' The player is taken to be the window's first control, and the result is narrowed to the
        ' player type without a check.
        Return window.Controls(0)
    End Function

    <Fact>
    Public Sub Plays_the_clip_then_deletes_it_hides_and_returns_True()
        Dim window As Form = Nothing, written As Byte() = Nothing
        Dim watch = Stopwatch.StartNew()
        Assert.True(Launch("intro.mp4", 0, HostKey, Sub(f)
                                                      window = f
                                                      ' The bytes are read while the window is still up,
                                                      ' so the written clip is caught before the plug-in
                                                      ' deletes it.
                                                      written = IO.File.ReadAllBytes("intro.mp4")
                                                  End Sub))
        ' The clip lasts one second, so an earlier return would mean the stub's clock never ran to
        ' the end.
        Assert.True(watch.Elapsed.TotalSeconds >= 1, "returned before the one-second clip ended")
        Assert.Equal(IO.File.ReadAllBytes(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../src/intro.mp4")), written)
        Assert.False(window.Visible)
        Assert.False(IO.File.Exists("intro.mp4"))
    End Sub

    <Fact>
    Public Sub A_wrong_key_shows_the_notice_writes_nothing_and_returns_False()
        Dim notice As String = Nothing
        Assert.False(Launch("intro.mp4", 0, "wrong key", Sub(f)
                                                            notice = Said(f)
                                                            f.Close()
                                                        End Sub))
        Assert.Contains("MediaPlugin.dll", notice)
        Assert.Contains("Version: " & GetType(MediaResourceLauncher).Assembly.GetName().Version.ToString(), notice)
        Assert.Contains("Please get a correct version", notice)
        Assert.False(IO.File.Exists("intro.mp4"))
    End Sub

    <Fact>
    Public Sub A_double_click_stops_the_player_and_hides_the_window_early()
        Dim window As Form = Nothing, shown As AxWMPLib.AxWindowsMediaPlayer = Nothing
        Dim watch = Stopwatch.StartNew()
        Assert.True(Launch("intro.mp4", 0, HostKey, Sub(f)
                                                      window = f
                                                      shown = Player(f)
                                                      ' OnDoubleClick is protected, so reflection calls
                                                      ' it, and the stub's override raises
                                                      ' DoubleClickEvent just as a real double click
                                                      ' would.
                                                      GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(shown, {EventArgs.Empty})
                                                  End Sub))
        Assert.True(watch.Elapsed.TotalSeconds < 1)
        Assert.False(window.Visible)
        ' The position reads 0 only after WMPControls.stop has reset it, which shows the player
        ' was stopped and not just hidden.
        Assert.Equal(0, shown.Ctlcontrols.currentPosition)
    End Sub

    <Fact>
    Public Sub Closing_the_window_early_removes_the_file_and_returns_True()
        Dim watch = Stopwatch.StartNew()
        ' The window closes on the first tick, about 300 ms in, which is well inside the clip's
        ' one second.
        Assert.True(Launch("intro.mp4", 0, HostKey, Sub(f) f.Close()))
        Assert.True(watch.Elapsed.TotalSeconds < 1)
        Assert.False(IO.File.Exists("intro.mp4"))
    End Sub

    <Fact>
    Public Sub A_name_the_DLL_lacks_shows_the_error_opens_no_window_and_returns_False()
        Dim errorText As String = Nothing, opened As Boolean
        Assert.False(Launch("missing.mp4", 0, HostKey, Sub(f)
                                                         ' Any Form1 that appears means a window was opened,
                                                         ' and every other visible form is taken to be the
                                                         ' error box.
                                                         If TypeOf f Is Form1 Then opened = True Else errorText = Said(f)
                                                         f.Close()
                                                     End Sub))
        Assert.StartsWith("Error: ", errorText)
        Assert.False(opened)
        ' File.Delete does nothing when the file is absent, so this only clears a file the call
        ' may have left behind.
        IO.File.Delete("missing.mp4")
    End Sub

    <Fact>
    Public Sub The_window_takes_the_asked_place_volume_and_the_size_of_its_type()
        ' This Form1 gives the designer sizes, which type 7, having no size of its own, is
        ' expected to keep.
        Dim own As New Form1
        Dim sizes As New Dictionary(Of Byte, Size()) From {
            {0, {New Size(479, 271), New Size(480, 272)}},
            {1, {New Size(890, 501), New Size(889, 500)}},
            {7, {own.ClientSize, own.Controls(0).Size}}}
        For Each kind In sizes
            Dim seen As Object() = Nothing
            Launch("intro.mp4", kind.Key, HostKey, Sub(f)
                                                     seen = {f.Location, f.FormBorderStyle, Player(f).settings.volume, f.ClientSize, Player(f).Size}
                                                     f.Close()
                                                 End Sub)
            ' Each pair is the client size, then the player size: for type 0 the player is one
            ' pixel larger each way, and for type 1 it is one pixel smaller.
            Assert.Equal({New Point(100, 120), FormBorderStyle.None, 80, kind.Value(0), kind.Value(1)}, seen)
        Next
    End Sub
End Class
