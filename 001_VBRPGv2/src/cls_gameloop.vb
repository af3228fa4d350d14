Public Class cls_gameloop
    Private isrunning As Boolean
    Private controls As New cls_controls
    Private rendering As cls_rendering
    Private currentmap As cls_map
    Private mapselection As New cls_mapselection
    ''' <summary>
    ''' 1 is the map selection menu and 0 is the running game.
    ''' </summary>
    Private menu As Integer = 1 'used for switching menu/game
    'characters
    Private player As cls_char
    'threading
    Private thr_loop As New Threading.Thread(AddressOf LoopEvents)
    'controls
    Private mainform As Form

    Public Sub New(ByVal sender As Form)
        mainform = sender
        ' A 336 by 240 render area holds 21 by 15 tiles of 16 pixels.
        rendering = New cls_rendering(mainform, New Point(336, 240), 60)
        player = New cls_char(New Bitmap(Application.StartupPath & "/chars/w_flamme_01.bmp"), New Point(0, 0)) 'hardcoded just for testing
    End Sub

    Public Sub StartLoop()
        isrunning = True
        thr_loop.Start()
    End Sub

    Public Sub StopLoop()
        isrunning = False
        ' Waits for the loop's last frame, so that none is handed to a closed form.
        thr_loop.Join()
    End Sub

    Public Sub Input(ByVal inkey As System.Windows.Forms.KeyEventArgs, ByVal down As Boolean)
        If down Then
            controls.KeyDown(inkey)
        Else
            controls.KeyUp(inkey)
        End If
        ' Checked after every key event, whether it was a press or a release.
        If controls.Screenshot Then rendering.SaveScreenshot() 'f2 scrshot

        Select Case menu
            Case 1 'Main
                ' This runs on releases too; HorizontalSelection returns 0 when neither left nor
                ' right is held.
                mapselection.ChangeSelection(controls.HorizontalSelection)
                If controls.MakeSelection = True Then 'start map
                    currentmap = mapselection.SelectedMap
                    rendering.SetMap(currentmap)
                    ' currentmap is set before menu becomes 0 because the loop thread uses it as
                    ' soon as it sees menu = 0.
                    menu = 0
                End If
        End Select
    End Sub

    Private Sub LoopEvents()
        Do While isrunning
            If menu = 0 Then 'game menu
                ' Collision is only tested while the player is idle; a blocked move only turns the
                ' player to face that way. The keys are read once, as the form thread may change them.
                Dim movement As Integer = controls.Movement
                If (movement <> -1 And player.IsMoving = False And Not player.Collision(currentmap, movement)) Then
                    player.StartMovement(movement)
                ElseIf (movement <> -1 And player.IsMoving = False And player.Collision(currentmap, movement))
                    player.ChangeDirection(movement) 'test if facing the right dir. when running collides, player turnes
                End If
            End If

            'animation
            player.Animation(Now)

            'rendering part
            rendering.Render(player, menu, mapselection, Now)

            GC.Collect() 'collect to save memory
        Loop
    End Sub
End Class
