''' <summary>
''' Flips a checked state on each click, shows the selected or unselected checkbox image from
''' Resource_UI, then raises Change. Setting Checked from code updates the image but raises no
''' Change event.
''' </summary>
Public Class Control_Check

    Public Event Change(ByVal sender As Object)

    <System.ComponentModel.Description("선택된 상태인지 여부를 설정합니다.")> _
    Public Property Checked As Boolean
        Get
            Return _Checked
        End Get
        Set(value As Boolean)
            _Checked = value

            If value Then
                Me.BackgroundImage = Resource_UI.체크박스_선택
            Else
                Me.BackgroundImage = Resource_UI.체크박스
            End If
        End Set
    End Property
    Private _Checked As Boolean
    Private _Image As Image

    Private Sub Control_Check_Click(sender As Object, e As EventArgs) Handles Me.Click
        _Checked = Not _Checked

        If _Checked Then
            Me.BackgroundImage = Resource_UI.체크박스_선택
        Else
            Me.BackgroundImage = Resource_UI.체크박스
        End If

        RaiseEvent Change(Me)
    End Sub

End Class
