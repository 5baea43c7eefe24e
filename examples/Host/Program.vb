' Does the host program's part: hands its six arguments to the plug-in and prints what comes back.
Module Program
    Sub Main(ByVal args As String())
        Console.WriteLine(New MediaPlugin.MediaResourceLauncher().ReleaseResourcesAtDLL(args(0), args(1), args(2), args(3), args(4), args(5)))
    End Sub
End Module
