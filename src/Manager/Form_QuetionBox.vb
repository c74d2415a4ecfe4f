''' <summary>
''' Modal yes/no prompt whose only output is the public Result flag, set just before each Close
''' call: True from Enter or either OK control, False from Escape, either cancel control or the
''' close box. Load moves the title label onto the title image, sets the two image buttons' regions
''' and starts the alert sound. Holding the left button on the title bar or title label starts a
''' window drag. The form disposes itself while closing, so each instance shows one prompt, and
''' callers read Result afterwards.
''' </summary>
Public Class Form_QuetionBox
    ''' <summary>
    ''' Starts False, so a close that bypasses the handlers below counts as a cancel.
    ''' </summary>
    Public Result As Boolean = False

    ''' <summary>
    ''' Every close path passes through here.
    ''' </summary>
    Private Sub MiniQuetionBox_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ReduceMemory()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' The designer turns KeyPreview on, so Enter and Escape reach this handler even when a link
    ''' label has focus.
    ''' </summary>
    Private Sub MiniQuetionBox_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Enter Then
            Result = True
            Me.Close()
        ElseIf e.KeyCode = Keys.Escape Then
            Result = False
            Me.Close()
        End If
    End Sub

    Private Sub Label_Title_MouseMove(sender As Object, e As MouseEventArgs) Handles Label_Title.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then ControlDrag(Me.Handle)
    End Sub

    Private Sub PictureBox_Title_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox_Title.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then ControlDrag(Me.Handle)
    End Sub

    Private Sub MiniQuetionBox_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The label is transparent, so parenting it to the title image lets that image show
        ' through. The title image sits at (0,0), so the label's (4,7) position stays where it
        ' was.
        Label_Title.Parent = PictureBox_Title
        ' Regions are set once from the normal images, and the hover images swapped in later keep
        ' the same region.
        Ok_Button.Region = GetRegion(Ok_Button.Image, False)
        Close_Button.Region = GetRegion(Close_Button.Image, False)
        ' Background mode returns at once, so the sound does not delay the dialog.
        My.Computer.Audio.Play(Resource_Messenger.효과음_알림, AudioPlayMode.Background)
    End Sub

    Private Sub PictureBox_Ok_Click(sender As Object, e As EventArgs) Handles Ok_Button.Click
        Result = True
        Me.Close()
    End Sub

    Private Sub PictureBox_Cancel_Click(sender As Object, e As EventArgs) Handles Close_Button.Click
        Result = False
        Me.Close()
    End Sub
    Private Sub Ok_Button_MouseHover(sender As Object, e As EventArgs) Handles Ok_Button.MouseHover
        Ok_Button.Image = Resource_Messenger.확인_흐림
    End Sub

    Private Sub Ok_Button_MouseLeave(sender As Object, e As EventArgs) Handles Ok_Button.MouseLeave
        Ok_Button.Image = Resource_Messenger.확인
    End Sub

    Private Sub Close_Button_MouseHover(sender As Object, e As EventArgs) Handles Close_Button.MouseHover
        Close_Button.Image = Resource_Messenger.취소_흐림
    End Sub

    Private Sub Close_Button_MouseLeave(sender As Object, e As EventArgs) Handles Close_Button.MouseLeave
        Close_Button.Image = Resource_Messenger.취소
    End Sub

    ''' <summary>
    ''' Shows the pressed image, and MouseUp restores the normal one and closes.
    ''' </summary>
    Private Sub PictureBox_Close_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox_Close.MouseDown
        PictureBox_Close.Image = Resource_Messenger.닫기3
    End Sub

    Private Sub PictureBox_Close_MouseHover(sender As Object, e As EventArgs) Handles PictureBox_Close.MouseHover
        PictureBox_Close.Image = Resource_Messenger.닫기2
    End Sub

    Private Sub PictureBox_Close_MouseLeave(sender As Object, e As EventArgs) Handles PictureBox_Close.MouseLeave
        PictureBox_Close.Image = Resource_Messenger.닫기1
    End Sub

    Private Sub PictureBox_Close_MouseUp(sender As Object, e As MouseEventArgs) Handles PictureBox_Close.MouseUp
        PictureBox_Close.Image = Resource_Messenger.닫기1
        Me.Result = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Calls the image button's handler so both ways of confirming set Result the same way.
    ''' </summary>
    Private Sub LinkLabel_Ok_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel_Ok.LinkClicked
        PictureBox_Ok_Click(sender, e)
    End Sub

    Private Sub LinkLabel_Cancel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel_Cancel.LinkClicked
        PictureBox_Cancel_Click(sender, e)
    End Sub

    Private Sub PictureBox_Icon_DoubleClick(sender As Object, e As EventArgs)
        Me.Result = False
        Me.Close()
    End Sub
End Class
