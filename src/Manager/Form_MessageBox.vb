''' <summary>
''' Shows a pop-up notice and closes it on any of several user actions or on a timer. On Load it
''' moves the title label onto the title bar image, plays the alert sound and, if AutoCloseFlag is
''' set, starts a seven-second timer whose Tick closes the form. Every close path ends in Close:
''' timer, Enter or Escape, mouse-up on the close icon, and the OK picture or link. FormClosing then
''' calls ReduceMemory and disposes the form. The close icon and OK picture swap images to show
''' hover and press states.
''' </summary>
Public Class Form_MessageBox
    ''' <summary>
    ''' Read only in Load, so it must be set before the form is shown. Clearing it afterwards does
    ''' not stop a timer that is already running. Defaults to True.
    ''' </summary>
    Public AutoCloseFlag As Boolean = True
    '------------------------------------------------------------------------------------------------------------------------
    Private Sub MiniMessageBox_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Runs whichever way the form was closed, because every close path goes through Close.
        ReduceMemory()
        Dispose()
    End Sub
    '------------------------------------------------------------------------------------------------------------------------
    Private Sub MiniMessageBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' The designer sets KeyPreview to True, so these keys reach the form even when a child
        ' control has focus.
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Escape Then Me.Close()
    End Sub
    '------------------------------------------------------------------------------------------------------------------------
    Private Sub MiniMessageBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' With the title bar as its parent, the label's Transparent BackColor shows the title bar
        ' image behind the text. Its Location (4, 7) is now measured from the picture box.
        Label_Title.Parent = PictureBox_Title
        My.Computer.Audio.Play(Resource_Messenger.효과음_알림, AudioPlayMode.Background)
        ' Stopping the timer before setting Interval discards any earlier countdown. The 7000 ms
        ' interval means the first Tick, and so Close, comes seven seconds after Load.
        If AutoCloseFlag Then
            Timer.Stop()
            Timer.Interval = 7000
            Timer.Start()
        End If
    End Sub
    '------------------------------------------------------------------------------------------------------------------------
    Private Sub Timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer.Tick
        Me.Close()
    End Sub
    '------------------------------------------------------------------------------------------------------------------------
    Private Sub PictureBox_Close_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_Close.MouseDown
        ' The icon shows 닫기3 while pressed, 닫기2 on hover and 닫기1 otherwise.
        PictureBox_Close.Image = Resource_Messenger.닫기3
    End Sub
    '------------------------------------------------------------------------------------------------------------------------
    Private Sub PictureBox_Close_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox_Close.MouseHover
        PictureBox_Close.Image = Resource_Messenger.닫기2
    End Sub
    '------------------------------------------------------------------------------------------------------------------------
    Private Sub PictureBox_Close_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox_Close.MouseLeave
        PictureBox_Close.Image = Resource_Messenger.닫기1
    End Sub
    '------------------------------------------------------------------------------------------------------------------------
    Private Sub PictureBox_Close_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_Close.MouseUp
        ' The form closes on mouse-up rather than on Click. The normal image is restored first.
        PictureBox_Close.Image = Resource_Messenger.닫기1
        Me.Close()
    End Sub
    '------------------------------------------------------------------------------------------------------------------------
    Private Sub Label_Title_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label_Title.MouseMove
        ' Runs on every left-button move event over the label, so dragging the title text moves
        ' the window too.
        If e.Button = Windows.Forms.MouseButtons.Left Then ControlDrag(Me.Handle)
    End Sub
    '------------------------------------------------------------------------------------------------------------------------
    Private Sub PictureBox_Title_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_Title.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then ControlDrag(Me.Handle)
    End Sub
    '------------------------------------------------------------------------------------------------------------------------
    Private Sub PictureBox_Icon_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub
    '------------------------------------------------------------------------------------------------------------------------
    Private Sub Ok_Button_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ok_Button.MouseHover
        Ok_Button.Image = Resource_Messenger.확인_흐림
    End Sub
    '------------------------------------------------------------------------------------------------------------------------
    Private Sub Ok_Button_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ok_Button.MouseLeave
        Ok_Button.Image = Resource_Messenger.확인
    End Sub
    '------------------------------------------------------------------------------------------------------------------------
    Private Sub PictureBox_Ok_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Ok_Button.Click
        Me.Close()
    End Sub
    '------------------------------------------------------------------------------------------------------------------------
    Private Sub LinkLabel_Ok_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel_Ok.LinkClicked
        ' Hands the event to the OK picture handler, so the link and the picture close the form
        ' the same way.
        PictureBox_Ok_Click(sender, e)
    End Sub
End Class
