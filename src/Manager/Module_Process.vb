''' <summary>
''' The helpers the manager's forms call: the notice and question boxes, title-bar dragging, memory
''' clean-up after a box closes, and the click region of the picture buttons.
''' </summary>
Module Module_Process
    Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, _
    ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    Private Declare Function ReleaseCapture Lib "user32" Alias "ReleaseCapture" () As Integer

    ' Windows only: &HA1 is WM_NCLBUTTONDOWN and &H2 is HTCAPTION, so the window is dragged as if
    ' its title bar were pressed.
    Public Sub ControlDrag(ByVal Handle As Integer)
        ReleaseCapture()
        SendMessage(Handle, &HA1, &H2, 0)
    End Sub

    ' Shows the notice over its owner. The message's lines are split at the two characters "\n".
    Public Sub ShowMessageBox(ByVal Owner As Form, ByVal Title As String, ByVal Message As String, ByVal Text As String, ByVal AutoClose As Boolean)
        Dim MessageBox As New Form_MessageBox
        Dim Lines() As String = Split(Message, "\n", 2)

        MessageBox.Text = Text
        MessageBox.Label_Title.Text = Title
        MessageBox.Description_Label1.Text = Lines(0)
        MessageBox.Description_Label2.Text = If(Lines.Length > 1, Lines(1), "")
        MessageBox.AutoCloseFlag = AutoClose
        MessageBox.Show(Owner)
    End Sub

    ' Asks modally and returns the answer; Flag is the answer when the box is closed otherwise.
    Public Function ShowQuestionBox(ByVal Title As String, ByVal Message As String, ByVal Flag As Boolean) As Boolean
        Dim QuestionBox As New Form_QuetionBox
        Dim Lines() As String = Split(Message, "\n", 2)

        QuestionBox.Label_Title.Text = Title
        QuestionBox.Description_Label1.Text = Lines(0)
        QuestionBox.Description_Label2.Text = If(Lines.Length > 1, Lines(1), "")
        QuestionBox.Result = Flag
        QuestionBox.ShowDialog()

        Return QuestionBox.Result
    End Function

    Public Sub ReduceMemory()
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

    ' The region of the image's opaque pixels, built from the runs of opaque pixels in each row.
    Public Function GetRegion(ByVal Image As Bitmap, ByVal Flag As Boolean) As Region
        Dim ImageRegion As New Region(Rectangle.Empty)

        For Y As Integer = 0 To Image.Height - 1
            Dim X As Integer = 0
            While X < Image.Width
                If Image.GetPixel(X, Y).A = 0 Then
                    X += 1
                Else
                    Dim Start As Integer = X
                    While X < Image.Width AndAlso Image.GetPixel(X, Y).A > 0
                        X += 1
                    End While
                    ImageRegion.Union(New Rectangle(Start, Y, X - Start, 1))
                End If
            End While
        Next

        Return ImageRegion
    End Function
End Module
