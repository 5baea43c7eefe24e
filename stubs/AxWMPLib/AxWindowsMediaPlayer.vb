' Stand-in for the Windows Media Player ActiveX control, a renderer that can't be had here.
' It shows and sounds nothing: it reads the clip's real length with TagLibSharp and keeps
' time for it on a WinForms Timer, raising StatusChange when the URL is set, when playback starts
' and when it ends.
Public Class AxWindowsMediaPlayer
    Inherits Control
    Implements ComponentModel.ISupportInitialize

    Public Event StatusChange As EventHandler
    Public Event DoubleClickEvent(ByVal sender As Object, ByVal e As _WMPOCXEvents_DoubleClickEvent)

    Public Property OcxState As AxHost.State
    Public ReadOnly Property Ctlcontrols As New WMPControls
    Private ReadOnly Media As New WMPMedia
    Public ReadOnly Property settings As New WMPSettings
    Private _URL As String = ""
    Private Starting As Boolean
    Private ReadOnly Watch As New Stopwatch

    Public Sub New()
        AddHandler Ctlcontrols.Clock.Tick, AddressOf Clock_Tick
    End Sub

    ' Nothing while no media is loaded, as after the URL is cleared.
    Public ReadOnly Property currentMedia As WMPMedia
        Get
            Return If(_URL = "", Nothing, Media)
        End Get
    End Property

    ''' <summary>
    ''' Setting a file's path plays it; a file that can't be read plays nothing. "" stops.
    ''' </summary>
    Public Property URL As String
        Get
            Return _URL
        End Get
        Set(ByVal value As String)
            Ctlcontrols.stop()
            _URL = value
            Media.duration = 0
            Try
                Using clip = TagLib.File.Create(value)
                    Media.duration = clip.Properties.Duration.TotalSeconds
                End Using
            Catch ex As Exception
            End Try
            Starting = Media.duration > 0
            Ctlcontrols.Clock.Enabled = Starting
            RaiseEvent StatusChange(Me, EventArgs.Empty)
        End Set
    End Property

    ' The first tick starts the clock; the one that reaches the end stops it at the duration.
    Private Sub Clock_Tick(ByVal sender As Object, ByVal e As EventArgs)
        If Starting Then
            Starting = False
            Watch.Restart()
        Else
            Ctlcontrols.currentPosition = Math.Min(Watch.Elapsed.TotalSeconds, Media.duration)
            If Ctlcontrols.currentPosition < Media.duration Then Return
            Ctlcontrols.Clock.Stop()
        End If
        RaiseEvent StatusChange(Me, EventArgs.Empty)
    End Sub

    Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
        MyBase.OnDoubleClick(e)
        RaiseEvent DoubleClickEvent(Me, New _WMPOCXEvents_DoubleClickEvent)
    End Sub

    Public Sub BeginInit() Implements ComponentModel.ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ComponentModel.ISupportInitialize.EndInit
    End Sub
End Class

Public Class _WMPOCXEvents_DoubleClickEvent
    Inherits EventArgs
End Class

Public Class WMPControls
    Friend ReadOnly Clock As New Timer With {.Interval = 50}
    Public Property currentPosition As Double

    Public Sub [stop]()
        Clock.Stop()
        currentPosition = 0
    End Sub
End Class

Public Class WMPMedia
    Public Property duration As Double
End Class

Public Class WMPSettings
    Public Property volume As Integer
End Class
