''' <summary>
''' Main window that creates and starts the game loop when it loads. It forwards key presses and
''' releases to the loop as down and up input, and stops the loop when the window closes.
''' </summary>
Public Class frm_main
    Dim gameloop As cls_gameloop
    Private Sub frm_main_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        gameloop.StopLoop()
    End Sub

    Private Sub frm_main_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        gameloop.Input(e, True)
    End Sub
    Private Sub frm_main_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        gameloop.Input(e, False)
    End Sub

    Private Sub frm_main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Makes sure the form is created before the loop starts, since the loop renders into this
        ' form.
        Me.CreateControl()
        gameloop = New cls_gameloop(Me)
        gameloop.StartLoop()

        Me.CenterToScreen() ' Fenster auf dem Desktop zentrieren

    End Sub

End Class
