' Draws frames for a form, at most frequency times per second. For the game view, Render draws the
' background tiles, then the layer 0 tiles, the player and the layer 1 tiles, offset so the player
' stays at a fixed spot on screen. For the menu it draws the map-selection screen instead. It then
' overlays the frame and tick counters and posts the bitmap to the form's thread. Calls that come
' before the next frame time only count a tick. SetMap must be called before the game view is
' drawn, and renderresult keeps the last frame for SaveScreenshot.
Imports System.Drawing

Public Class cls_rendering
    ''' <summary>
    ''' BeginInvoke uses this to queue ApplyBitmap on the thread that owns outform, where control
    ''' properties are set.
    ''' </summary>
    Private Delegate Sub ApplyDelegate(ByVal inframe As Bitmap)

    Dim resolution As Point
    Dim frequency As Integer ' Max. FPS
    ''' <summary>
    ''' Earliest time the next frame may be drawn. It starts at Date's default value, so the first
    ''' call renders.
    ''' </summary>
    Dim nexttime As Date

    Dim backcolor As Color = Color.Black
    Dim uibrush As Brush = Brushes.White
    Dim uifont As New Font("Fixedsys Excelsior 3.01", 8)
    Dim currentmap As cls_map
    Dim renderresult As Bitmap

    Dim outform As Form

    Dim currentfpssec As Integer
    Dim currentfps As Integer
    Dim maxfps As Integer

    Dim currentticksec As Integer
    Dim currentticks As Integer
    Dim maxticks As Integer
    Dim showticks As Boolean = True
    Public Sub Render(ByVal inplayer As cls_char, ByVal inmenu As Integer, ByVal inmapselection As cls_mapselection, ByVal intime As Date)


        ' Calls that come before nexttime only advance the tick counter, which is what caps the
        ' frame rate.
        If intime >= nexttime Then


            Dim FrameResult As New Bitmap(resolution.X, resolution.Y)

            Dim g As Graphics = Graphics.FromImage(FrameResult)


            g.Clear(backcolor)
            Dim i As Integer


            Select Case inmenu
                Case 0 'Spiel
                    ' The bounds are inclusive, so width+1 by height+1 background tiles are drawn.
                    ' A tile at grid x lands at x*16 - player.X + 160, which puts the player's
                    ' pixel position at screen (160, 112). For example, a player at X = 320 puts
                    ' grid column 20 at x = 160.
                    For x = 0 To currentmap.width
                        For y = 0 To currentmap.height
                            g.DrawImageUnscaled(currentmap.backgroundtile.img, (x * 16) - inplayer.position.X + 160, (y * 16) - inplayer.position.Y + 112)


                        Next y
                    Next x

                    Dim mapTile As cls_tile
                    ' Layer 0 tiles go under the player and layer 1 tiles go over it. Tiles with
                    ' any other layer value are not drawn.
                    For i = 0 To currentmap.list_tiles.Count - 1
                        mapTile = currentmap.list_tiles(i)
                        If mapTile.GetLayer = 0 Then
                            g.DrawImageUnscaled(mapTile.img, (mapTile.position.X * 16) - inplayer.position.X + 160, (mapTile.position.Y * 16) - inplayer.position.Y + 112)

                        End If


                    Next i
                    ' The Using block disposes whatever img returns once it has been drawn.
                    Using playerimg As Bitmap = inplayer.img
                        ' Drawn at (160, 112), the same point the tile offsets centre on the
                        ' player.
                        g.DrawImageUnscaled(playerimg, New Point(10 * 16, 7 * 16))
                    End Using

                    For i = 0 To currentmap.list_tiles.Count - 1
                        mapTile = currentmap.list_tiles(i)
                        If mapTile.GetLayer = 1 Then
                            g.DrawImageUnscaled(mapTile.img, (mapTile.position.X * 16) - inplayer.position.X + 160, (mapTile.position.Y * 16) - inplayer.position.Y + 112)

                        End If


                    Next i

                Case 1 ' Menü
                    ' The map-selection screen is rendered into a new bitmap each time, and it is
                    ' disposed here once it has been copied in.
                    Using menuimg As Bitmap = inmapselection.Render
                        g.DrawImageUnscaled(menuimg, New Point(0, 0))
                    End Using

            End Select

            ' FPS_Counter is called only here, so it counts rendered frames. Tick_Counter is
            ' called here and on every skipped call, so it counts every call to Render.
            If showticks = True Then g.DrawString(FPS_Counter.ToString & " FPS, " & Tick_Counter.ToString & " Ticks", uifont, uibrush, New Point(0, 0))
            g.Dispose()

            ' The same bitmap is kept for screenshots and handed to the form, and ApplyBitmap
            ' disposes it once a newer frame replaces it.
            renderresult = FrameResult
            outform.BeginInvoke(New ApplyDelegate(AddressOf ApplyBitmap), FrameResult)
            ' The next frame is due 1000/frequency ms after this call. At 30, CInt(33.33) gives 33
            ' ms.
            nexttime = intime.AddMilliseconds(CInt(1000 / frequency))
        Else
            Tick_Counter()
        End If
    End Sub


    Public Sub SetMap(ByVal inmap As cls_map)
        currentmap = inmap

    End Sub
    Public Sub SaveScreenshot()


        ' The file name is built from the current date and time parts without padding and saved as
        ' a JPEG beside the executable. Two shots taken in the same second share a name.
        renderresult.Save(Application.StartupPath & "/" & Now.Year & "_" & Now.Month & "_" & Now.Day & "_" & Now.Hour & "_" & Now.Minute & "_" & Now.Second & ".jpg", System.Drawing.Imaging.ImageFormat.Jpeg)
    End Sub
    Private Function FPS_Counter() As Integer
        ' Counts calls within the current wall-clock second. When the second changes, it returns
        ' the previous second's total. For example, 30 calls during second 5 make the calls in
        ' second 6 return 30.
        If currentfpssec = Now.Second Then
            currentfps = currentfps + 1
        Else
            maxfps = currentfps
            currentfpssec = Now.Second
            currentfps = 1
        End If

        Return maxfps

    End Function
    ''' <summary>
    ''' Counts per second in the same way as FPS_Counter, using its own fields.
    ''' </summary>
    Public Function Tick_Counter() As Integer
        If currentticksec = Now.Second Then
            currentticks = currentticks + 1
        Else
            maxticks = currentticks
            currentticksec = Now.Second
            currentticks = 1

        End If

        Return maxticks

    End Function


    ''' <summary>
    ''' Shows each frame in turn and disposes the one that it replaces.
    ''' </summary>
    Private Sub ApplyBitmap(ByVal inframe As Bitmap)
        Dim previousframe As Image = frm_main.pic_output.Image
        frm_main.pic_output.Image = inframe
        If previousframe IsNot Nothing Then previousframe.Dispose()
    End Sub
    ''' <summary>
    ''' Stores the target form, the frame size and the frame cap. Render also needs SetMap before it
    ''' draws the game view.
    ''' </summary>
    Public Sub New(ByVal inoutform As Form, ByVal inresolution As Point, ByVal infrequency As Integer)
        outform = inoutform
        resolution = inresolution
        frequency = infrequency


    End Sub

End Class
