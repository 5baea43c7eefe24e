''' <summary>
''' Plays a media file in the WMP control and deletes that file once playback ends, on double-click
''' stop, or on closing. The form's Tag gates end-of-playback handling so it runs once, and WMP.Tag
''' holds the path to delete.
''' </summary>
Public Class Form1

    Private Sub WMP_DoubleClickEvent(ByVal sender As Object, ByVal e As AxWMPLib._WMPOCXEvents_DoubleClickEvent) Handles WMP.DoubleClickEvent
        WMP.Ctlcontrols.stop()
        Me.Hide()
    End Sub

    Private Sub WMP_StatusChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WMP.StatusChange
        ' Playback counts as finished when the position equals the media duration; setting Tag to
        ' 1 keeps later status changes from repeating the cleanup.
        If Me.Tag = 0 AndAlso WMP.URL <> "" AndAlso (WMP.Ctlcontrols.currentPosition = WMP.currentMedia.duration) Then
            Me.Tag = 1
            WMP.Visible = False
            On Error GoTo Hell
Hell:
            If IO.File.Exists(WMP.Tag) Then
                WMP.URL = ""
                Kill(WMP.Tag)
                Me.Hide()
            End If
        End If
    End Sub

    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If IO.File.Exists(WMP.Tag) Then
            WMP.URL = ""
            Kill(WMP.Tag)
        End If
    End Sub
End Class
