' Extracts a media file embedded in the assembly to disk and shows it in a borderless Form1 player
' placed and sized by the caller. ReleaseResourcesAtDLL is the public entry: it checks keys, calls
' WriteResourceFile to copy the manifest resource to a file of the same name, then configures
' Form1 and shows it modally. Form1 deletes the extracted file afterwards, using the path stored
' in its player's Tag.
Imports System.IO
Imports System.Reflection
Public Class MediaResourceLauncher

    Private Function GetEmbeddedResource(ByVal strname As String) As IO.Stream
        Return Assembly.GetExecutingAssembly().GetManifestResourceStream(strname)
    End Function

    ''' <summary>
    ''' Copies resource "MediaPlugin." plus File_Name byte by byte into File_Name, relative to the
    ''' current directory. Any exception shows a message box and returns False; if the resource is
    ''' missing, GetManifestResourceStream returns Nothing and ReadByte then throws.
    ''' </summary>
    Private Function WriteResourceFile(ByVal File_Name As String) As Boolean
        Dim buffer(0) As Byte
        Dim nextByte As Integer
        Try
            Using resfile As Stream = GetEmbeddedResource("MediaPlugin." & File_Name)
                Using fs As FileStream = File.Create(File_Name)
                    Do
                        nextByte = resfile.ReadByte
                        If nextByte = -1 Then Exit Do
                        buffer(0) = Convert.ToByte(nextByte)
                        fs.Write(buffer, 0, buffer.Length)
                    Loop
                    fs.Close()
                    fs.Dispose()
                End Using
                resfile.Close()
            End Using
        Catch ioex As System.IO.IOException
            MsgBox("Error: " & ioex.Message, MsgBoxStyle.Critical)
            Return False
        Catch ex As Exception
            MsgBox("Error: " & ex.Message, MsgBoxStyle.Critical)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Returns True only after the player form closes. A wrong keys value or a failed extraction
    ''' falls through and returns the default False. A PSX_type other than 0 or 1 leaves the form
    ''' and player at their designer sizes.
    ''' </summary>
    Public Function ReleaseResourcesAtDLL(ByVal whatfilename As String, ByVal WMPVol As Byte, ByVal WMPLeft As Integer, ByVal WMPTop As Integer, ByVal PSX_type As Byte, ByVal keys As String) As Boolean
        'mediatypes: 0 is Video, 1 is Audio.
        Select Case keys
            Case "Hmm... Seems you decompiled me lol ^^ |for PST.Net v0.03+"
                If WriteResourceFile(whatfilename) Then
                    Dim miniplayer As New Form1
                    With miniplayer
                        ' Tag 0 arms Form1's end-of-playback cleanup.
                        .Tag = 0
                        .FormBorderStyle = FormBorderStyle.None
                        ' Form1 deletes the file at this path when done.
                        .WMP.Tag = whatfilename
                        .WMP.settings.volume = WMPVol
                        .StartPosition = FormStartPosition.Manual
                        .Left = WMPLeft
                        .Top = WMPTop
                        Select Case PSX_type
                            'Videos: 480x272
                            Case 0
                                ' For video the form is one pixel smaller than the player in each
                                ' dimension, while for audio it is one pixel larger.
                                .Width = 479
                                .Height = 271
                                .WMP.Width = 480
                                .WMP.Height = 272
                                'Sounds/Audios: 889x500
                            Case 1
                                .Width = 890
                                .Height = 501
                                .WMP.Width = 889
                                .WMP.Height = 500
                        End Select
                        ' Setting URL after the layout is done starts playback in the sized,
                        ' positioned control.
                        .WMP.URL = whatfilename
                        ' ShowDialog blocks until Form1 hides itself after playback ends or a
                        ' double-click, and only then is the form closed.
                        .ShowDialog()
                        .Close()
                        Return True
                    End With
                End If
            Case Else
                MsgBox("MediaPlugin.dll for PST.Net v0.03+" & _
                vbCrLf & "Version: " & Assembly.GetExecutingAssembly.GetName.Version.ToString & vbCrLf & vbCrLf & _
                "Please get a correct version or go to download page to get latest main program and dlls.", MsgBoxStyle.Exclamation)
        End Select
    End Function

End Class
