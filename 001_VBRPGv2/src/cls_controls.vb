''' <summary>
''' Keeps the held state of the arrow keys, Enter and Escape from the form's key events and turns it
''' into queries the game asks each frame: a movement direction, menu steps, a selection and a
''' one-shot screenshot request. KeyDown and KeyUp must both be forwarded, since a key counts as
''' held from its press until its release; the direction code follows the latest arrow pressed.
''' </summary>
Public Class cls_controls
    Private uppressed As Boolean
    Private downpressed As Boolean
    Private leftpressed As Boolean
    Private rightpressed As Boolean
    Private enterpressed As Boolean
    Private escapepressed As Boolean
    ''' <summary>
    ''' Set by the latest arrow pressed; when that one is released, an arrow still held takes over.
    ''' </summary>
    Private dir As Integer
    Private scrpending As Boolean

    ''' <summary>
    ''' Returns the direction code of the latest arrow pressed, or -1 when no arrow is held; dir
    ''' itself keeps its last value.
    ''' </summary>
    Public Function Movement() As Integer
        If uppressed = True Or downpressed = True Or leftpressed = True Or rightpressed = True Then 'filter pressed
            Return dir
        Else
            Return -1
        End If
    End Function

    Public Function HorizontalSelection() As Integer
        ' With left and right both held, left wins; up wins the same way in VerticalSelection.
        If leftpressed Then
            Return -1
        ElseIf rightpressed
            Return 1
        Else
            Return 0
        End If
    End Function

    Public Function VerticalSelection() As Integer
        If uppressed Then
            Return -1
        ElseIf downpressed
            Return 1
        Else
            Return 0
        End If
    End Function

    Public Function MakeSelection() As Boolean
        Return enterpressed
    End Function

    Public Function Screenshot() As Boolean
        ' F2 only sets a flag; the first read after it returns True and clears it, so each press
        ' yields one screenshot.
        If scrpending Then 
            scrpending = False 
            Return True
        End If
        Return False
    End Function

    Public Sub KeyDown(ByVal inkey As System.Windows.Forms.KeyEventArgs)
        ' KeyData includes the modifier keys, so an arrow pressed together with Shift, Ctrl or Alt
        ' matches no case here.
        Select Case inkey.KeyData
            Case Windows.Forms.Keys.Up
                Up(True)
            Case Windows.Forms.Keys.Down
                Down(True)
            Case Windows.Forms.Keys.Left
                Left(True)
            Case Windows.Forms.Keys.Right
                Right(True)
            Case Windows.Forms.Keys.Enter
                Enter(True)
            Case Windows.Forms.Keys.Escape
                Escape(True)
            Case Windows.Forms.Keys.F2
                scrpending = True
        End Select
    End Sub

    Public Sub KeyUp(ByVal inkey As System.Windows.Forms.KeyEventArgs)
        Select Case inkey.KeyData
            Case Windows.Forms.Keys.Up
                Up(False)
            Case Windows.Forms.Keys.Down
                Down(False)
            Case Windows.Forms.Keys.Left
                Left(False)
            Case Windows.Forms.Keys.Right
                Right(False)
            Case Windows.Forms.Keys.Enter
                Enter(False)
            Case Windows.Forms.Keys.Escape
                Escape(False)
        End Select
        ' Indexed by the direction codes: 0 up, 1 left, 2 right, 3 down.
        Dim held() As Boolean = {uppressed, leftpressed, rightpressed, downpressed}
        Dim stillheld As Integer = Array.IndexOf(held, True)
        ' Example: Right is held (dir 2), Up is pressed (dir 0), then Up is released; held is
        ' {False, False, True, False}, so dir returns to 2. With no arrow left, dir stays as it
        ' was.
        If Not held(dir) And stillheld <> -1 Then dir = stillheld
    End Sub

    Private Sub Up(ByVal ispressed As Boolean)
        If ispressed = True Then
            uppressed = True
            dir = 0
        Else
            uppressed = False
        End If
    End Sub

    Private Sub Down(ByVal ispressed As Boolean)
        If ispressed = True Then
            downpressed = True
            dir = 3
        Else
            downpressed = False
        End If
    End Sub

    Private Sub Left(ByVal ispressed As Boolean)
        If ispressed = True Then
            leftpressed = True
            dir = 1
        Else
            leftpressed = False
        End If
    End Sub

    Private Sub Right(ByVal ispressed As Boolean)
        If ispressed = True Then
            rightpressed = True
            dir = 2
        Else
            rightpressed = False
        End If
    End Sub

    Private Sub Enter(ByVal ispressed As Boolean)
        If ispressed = True Then
            enterpressed = True
        Else
            enterpressed = False
        End If
    End Sub

    Private Sub Escape(ByVal ispressed As Boolean)
        If ispressed = True Then
            escapepressed = True
            ' Pressing Escape closes the main form right away.
            frm_main.Close()
        Else
            escapepressed = False
        End If
    End Sub
End Class
