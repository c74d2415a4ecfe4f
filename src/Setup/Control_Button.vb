''' <summary>
''' Swaps the control's background image among four caller-supplied images as the mouse presses,
''' hovers, leaves and releases over either the control or its text label, and re-raises clicks as
''' ControlClick. While Lock is set, every mouse and click handler returns early and the background
''' is cleared. Clearing Lock restores the leave image. Setting ControlText also shows the label
''' only when the text is non-empty.
''' </summary>
<System.ComponentModel.Description("스킨에 역할에 따른 버튼 요소 컨트롤을 지원합니다.")> _
Public Class Control_Button


    Public Event ControlClick(ByVal sender As Object)

    <System.ComponentModel.Description("컨트롤에서 마우스 버튼을 눌렀을때의 이미지를 설정합니다.")> _
    Public Property DownImage As Image
    <System.ComponentModel.Description("컨트롤에서 마우스 버튼을 올렸을때의 이미지를 설정합니다.")> _
    Public Property OverImage As Image
    <System.ComponentModel.Description("컨트롤에서 마우스 버튼이 떠났을때의 이미지를 설정합니다.")> _
    Public Property LeaveImage As Image
    <System.ComponentModel.Description("컨트롤에서 마우스 버튼을 떼었을때의 이미지를 설정합니다.")> _
    Public Property UpImage As Image
    <System.ComponentModel.Description("컨트롤에 표시할 텍스트를 설정합니다.")> _
    Public Property ControlText As String
        Get
            Return _ControlText
        End Get
        Set(value As String)
            _ControlText = value

            ' Len returns 0 for Nothing as well as for an empty string, so both hide the label.
            If Len(value) > 0 Then
                Label_Text.Visible = True
            Else
                Label_Text.Visible = False
            End If

            Label_Text.Text = value
        End Set
    End Property
    Private _ControlText As String
    <System.ComponentModel.Description("컨트롤 클릭 잠금을 설정합니다.")> _
    Public Property Lock As Boolean
        Get
            Return _Lock
        End Get
        Set(value As Boolean)
            _Lock = value

            If value = True Then
                Me.BackgroundImage = Nothing
            Else
                ' Unlocking shows the leave image, the same resting state that MouseLeave sets.
                Me.BackgroundImage = _LeaveImage
            End If
        End Set
    End Property
    Private _Lock As Boolean

    ''' <summary>
    ''' Each handler also covers Label_Text, so presses and hovers over the label change the image
    ''' as well.
    ''' </summary>
    Private Sub Control_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown, Label_Text.MouseDown
        If _Lock Then Exit Sub

        Me.BackgroundImage = _DownImage
    End Sub

    Private Sub Control_MouseHover(sender As Object, e As EventArgs) Handles Me.MouseHover, Label_Text.MouseHover
        If _Lock Then Exit Sub

        Me.BackgroundImage = _OverImage
    End Sub

    Private Sub Control_MouseLeave(sender As Object, e As EventArgs) Handles Me.MouseLeave, Label_Text.MouseLeave
        If _Lock Then Exit Sub

        Me.BackgroundImage = _LeaveImage
    End Sub

    Private Sub Control_MouseUp(sender As Object, e As MouseEventArgs) Handles Me.MouseUp, Label_Text.MouseUp
        If _Lock Then Exit Sub

        Me.BackgroundImage = _UpImage
    End Sub

    Private Sub Control_Click(sender As Object, e As EventArgs) Handles Me.Click, Label_Text.Click
        If _Lock Then Exit Sub

        ' Passes the control itself as sender, even when the click landed on the label.
        RaiseEvent ControlClick(Me)
    End Sub


End Class
