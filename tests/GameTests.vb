Imports VB_RPG_v2

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The game's jobs, run as the program itself: mono starts VBRPGv2.exe from the test's output
''' folder (its data is copied there), xdotool presses the keys, and F2 hands back each frame.
''' </summary>
Public Class GameJobs
    Implements IDisposable

    ''' <summary>
    ''' The test output folder, which holds VBRPGv2.exe, its maps and chars; F2 screenshots also
    ''' land here, so Frame and Dispose scan it for JPEGs.
    ''' </summary>
    Shared ReadOnly folder As String = AppDomain.CurrentDomain.BaseDirectory
    Private game As Process
    ''' <summary>
    ''' The window id that xdotool search prints. It stays empty until StartGame finds the window,
    ''' and every Press targets it.
    ''' </summary>
    Private window As String

    Private Sub StartGame()
        ' The path is quoted so that a folder name with spaces still reaches mono as one argument.
        game = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(folder, "VBRPGv2.exe") & """") With {.UseShellExecute = False})
        Dim until As Date = Now.AddSeconds(20)
        ' Polls every 200 ms for up to 20 seconds for a visible window titled exactly RPG, since
        ' the pattern is anchored at both ends. Trim strips xdotool's trailing newline, so an
        ' empty result still means the window was not found yet.
        Do While window = "" And Now < until
            Threading.Thread.Sleep(200)
            window = Xdotool("search --onlyvisible --name ^RPG$").Trim()
        Loop
        ' Fails the test at once when no window appeared, instead of sending keys to nothing.
        Assert.NotEqual("", window)
    End Sub

    Private Shared Function Xdotool(args As String) As String
        Dim p = Process.Start(New ProcessStartInfo("xdotool", args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' Standard output is read to the end before WaitForExit, so a child blocked on a full pipe
        ' cannot hang the wait.
        Dim output As String = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return output
    End Function

    ''' <summary>Holds the key briefly, as a person does, then gives the game time to act.</summary>
    Private Sub Press(key As String)
        ' One xdotool call focuses the window, holds the key for 80 ms and then sleeps half a
        ' second. Each Press therefore takes about 0.58 s, and the game has handled the key before
        ' the next step runs.
        Xdotool("windowfocus " & window & " keydown " & key & " sleep 0.08 keyup " & key & " sleep 0.5")
    End Sub

    ''' <summary>Presses F2 and reads the JPEG that it saves, which is then removed.</summary>
    Private Function Frame() As Bitmap
        Press("F2")
        ' Waits up to five seconds and rescans the folder every 100 ms, because the game writes
        ' the JPEG some time after the key is pressed.
        Dim until As Date = Now.AddSeconds(5)
        Do
            For Each shot In Directory.GetFiles(folder, "*.jpg")
                ' Reading a half-written file fails. The filter swallows that failure only while
                ' time remains, so after the deadline the real error surfaces.
                Try
                    ' The bytes are copied into memory first, so the Bitmap keeps no lock on the
                    ' file and it can be deleted. Deleting it stops the next Frame from reading
                    ' this shot again.
                    Dim result As New Bitmap(New MemoryStream(File.ReadAllBytes(shot)))
                    File.Delete(shot)
                    Return result
                Catch ex As Exception When Now < until
                End Try
            Next
            Threading.Thread.Sleep(100)
        Loop While Now < until
        ' Reached only when no readable JPEG appeared within the five seconds.
        Throw New TimeoutException("F2 saved no frame")
    End Function

    Private Shared Sub AssertColour(hex As String, actual As Color)
        Dim expected As Color = ColorTranslator.FromHtml(hex)
        ' Each channel may differ by up to 39, because JPEG compression shifts colours. For
        ' example, #203050 is (32,48,80), and a read of (50,60,70) passes. CInt keeps the
        ' subtraction out of Byte, where a negative result would overflow.
        Assert.True(Math.Abs(CInt(expected.R) - actual.R) < 40 And Math.Abs(CInt(expected.G) - actual.G) < 40 And Math.Abs(CInt(expected.B) - actual.B) < 40, hex & " expected, got " & actual.ToString())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs after every test. It kills a game that is still running and waits so the game
        ' releases its files, then removes leftover JPEGs so the next test's Frame and Single see
        ' only its own shots. Tests run one at a time because they share this folder and the
        ' display.
        If game IsNot Nothing AndAlso Not game.HasExited Then game.Kill() : game.WaitForExit()
        For Each shot In Directory.GetFiles(folder, "*.jpg")
            File.Delete(shot)
        Next
    End Sub

    <Fact>
    Public Sub Start_OpensTheMenuWithBackgroundAndPreview()
        StartGame()
        ' xdotool reports the window size, and the captured frame must match it at 336 by 240.
        Assert.Contains("Geometry: 336x240", Xdotool("getwindowgeometry " & window))
        Dim menu As Bitmap = Frame()
        Assert.Equal(New Size(336, 240), menu.Size)
        ' Two sample points, expected to show the menu background's colour and the preview's
        ' colour.
        AssertColour("#203050", menu.GetPixel(300, 220))
        AssertColour("#40a040", menu.GetPixel(50, 120))
    End Sub

    <Fact>
    Public Sub Browse_LeftAndRightChangeTheMapAndStopAtEitherEnd()
        ' Builds a second map called second by copying every file of meadow and keeping each
        ' file's path relative to meadow. For example, maps/meadow/img/tileset.bmp becomes
        ' maps/second/img/tileset.bmp.
        Dim second As String = Path.Combine(folder, "maps", "second")
        For Each source In Directory.GetFiles(Path.Combine(folder, "maps", "meadow"), "*", SearchOption.AllDirectories)
            Dim target As String = second & source.Substring(Path.Combine(folder, "maps", "meadow").Length)
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            File.Copy(source, target)
        Next
        ' A solid yellow 64 by 64 preview.bmp is written into the copy, so its preview looks
        ' unlike meadow's at the sample point.
        Dim preview As New Bitmap(64, 64)
        Graphics.FromImage(preview).Clear(Color.Yellow)
        preview.Save(Path.Combine(second, "preview.bmp"), Imaging.ImageFormat.Bmp)
        Try
            StartGame()
            ' The test expects meadow first and the copy second. Left at the first map keeps the
            ' sampled colour, Right must move the red channel by more than 100, and a further
            ' Right at the last map keeps the new colour.
            Dim first As Color = Frame().GetPixel(40, 120)
            Press("Left")
            AssertColour(ColorTranslator.ToHtml(first), Frame().GetPixel(40, 120))
            Press("Right")
            Dim other As Color = Frame().GetPixel(40, 120)
            Assert.True(Math.Abs(CInt(first.R) - other.R) > 100, "Right changed no map")
            Press("Right")
            AssertColour(ColorTranslator.ToHtml(other), Frame().GetPixel(40, 120))
        Finally
            ' The copy is removed even when the test fails, so later tests see only meadow.
            Directory.Delete(second, True)
        End Try
    End Sub

    <Fact>
    Public Sub Enter_DrawsTheStartMapAroundThePlayer()
        ' Pixels step 16 per tile from the player's pixel (168,120), the middle of the 336 by 240
        ' frame. Tile (1,0) falls at x 184, (2,0) at x 200 and (0,2) at y 152, while x 150 lies 18
        ' pixels left, in column -1, outside the map.
        StartGame()
        Press("Return")
        Dim map As Bitmap = Frame()
        AssertColour("#d03030", map.GetPixel(168, 120)) ' the player, facing up
        AssertColour("#40a040", map.GetPixel(184, 120)) ' the background tile at (1,0)
        AssertColour("#808080", map.GetPixel(200, 120)) ' the rock at (2,0), layer 0
        AssertColour("#6030a0", map.GetPixel(168, 152)) ' the roof at (0,2), layer 1
        AssertColour("#000000", map.GetPixel(150, 120)) ' outside the map
    End Sub

    <Fact>
    Public Sub Walk_ArrowsMoveOneTileAndABlockedStepOnlyTurns()
        StartGame()
        Press("Return")
        Press("Left") ' the map's edge
        Dim frame1 As Bitmap = Frame()
        ' A Left step from (0,0) would leave the map, so the player only turns. Its colour changes
        ' while the rock still sits 32 pixels to the right, at x 200.
        AssertColour("#e08020", frame1.GetPixel(168, 120))
        AssertColour("#808080", frame1.GetPixel(200, 120))
        Press("Right")
        Press("Right") ' the rock at (2,0)
        ' The first Right walks to (1,0), and the second runs into the rock at (2,0), which now
        ' shows one tile right, at x 184.
        Dim frame2 As Bitmap = Frame()
        AssertColour("#d0c020", frame2.GetPixel(168, 120))
        AssertColour("#808080", frame2.GetPixel(184, 120))
        Press("Down")
        Press("Down") ' under the roof at (1,2), which covers the player
        ' The two Down presses take the player from (1,0) to (1,2). The roof is drawn over the
        ' player at the centre, and the rock at (2,0) lies one tile right and two up, at (184,88).
        Dim frame3 As Bitmap = Frame()
        AssertColour("#6030a0", frame3.GetPixel(168, 120))
        AssertColour("#808080", frame3.GetPixel(184, 88))
        ' Right pressed and released while Down stays held: the walk goes on down.
        Xdotool("windowfocus " & window & " keydown Down sleep 0.05 keydown Right sleep 0.05 keyup Right sleep 0.6 keyup Down sleep 0.5")
        ' The centre must now show this colour rather than the roof's, proving the player kept
        ' walking down past the roof even though Right was briefly held.
        AssertColour("#3050d0", Frame().GetPixel(168, 120))
    End Sub

    <Fact>
    Public Sub F2_SavesTheFrameAsJpegNamedByDateAndTime()
        StartGame()
        Press("F2")
        ' An extra half second lets the JPEG finish writing. Single fails unless exactly one shot
        ' exists.
        Threading.Thread.Sleep(500)
        Dim shot As String = Path.GetFileName(Directory.GetFiles(folder, "*.jpg").Single())
        ' The date parts are not zero-padded, so month 3 appears as _3_ rather than _03_. Three
        ' groups of digits follow the day.
        Assert.Matches("^" & Now.Year & "_" & Now.Month & "_" & Now.Day & "_\d+_\d+_\d+\.jpg$", shot)
        ' RawFormat is compared by the format's Guid, so this checks that the file really decodes
        ' as JPEG, not just that it has the extension.
        Assert.Equal(Imaging.ImageFormat.Jpeg, New Bitmap(New MemoryStream(File.ReadAllBytes(Path.Combine(folder, shot)))).RawFormat)
    End Sub

    <Fact>
    Public Sub Escape_StopsTheLoopAndEndsTheProgram()
        StartGame()
        ' Return enters the map first, so Escape is pressed during play. The process must then
        ' exit by itself within five seconds with exit code 0.
        Press("Return")
        Press("Escape")
        Assert.True(game.WaitForExit(5000))
        Assert.Equal(0, game.ExitCode)
    End Sub
End Class

''' <summary>
''' The rules under those jobs: the map files' sections, the walk and collision.
''' </summary>
Public Class GameRules
    ''' <summary>
    ''' The game's sample map folder and a character sheet, both copied into the test output folder.
    ''' </summary>
    Shared ReadOnly meadow As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "maps", "meadow")
    Shared ReadOnly sheet As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "chars", "w_flamme_01.bmp")

    <Fact>
    Public Sub MapFiles_SectionsInAnyOrderWithTheirDefaults()
        ' In the description each line ends with vbNewLine, the last one included, and StartMap
        ' joins the folder and file name with a slash.
        Dim info As cls_mapinfo = New cls_IO().GetMapinfo(meadow)
        Assert.Equal("Meadow", info.Name)
        Assert.Equal("A small meadow" & vbNewLine & "with rocks and a roof." & vbNewLine, info.Description)
        Assert.Equal(meadow & "/start.map", info.StartMap)

        ' A random temp folder with tiles and img subfolders, the layout the loader reads. It is
        ' deleted in Finally.
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(Path.Combine(folder, "tiles"))
        Directory.CreateDirectory(Path.Combine(folder, "img"))
        File.Copy(Path.Combine(meadow, "img", "tileset.bmp"), Path.Combine(folder, "img", "tileset.bmp"))
        ' A tile config whose [Source] is the 16 by 16 rectangle at (16,0) in the tileset named
        ' under [Tileset]. Nothing in it sets collision, and the test expects collision off.
        File.WriteAllText(Path.Combine(folder, "tiles", "rock.cfg"), "[Source]" & vbLf & "16" & vbLf & "0" & vbLf & "16" & vbLf & "16" & vbLf & "[Tileset]" & vbLf & "tileset.bmp" & vbLf & "[End]" & vbLf)
        ' Sections come in a mixed order. Each [Tile] gives a config file followed by x and y, and
        ' [Layer] 1 applies only to tiles after it, so the first tile stays on layer 0. [Size]
        ' gives width 7 and height 5.
        File.WriteAllText(Path.Combine(folder, "test.map"), "[Tile]" & vbLf & "rock.cfg" & vbLf & "1" & vbLf & "2" & vbLf & "[Layer]" & vbLf & "1" & vbLf & "[Tile]" & vbLf & "rock.cfg" & vbLf & "3" & vbLf & "4" & vbLf & "[Size]" & vbLf & "7" & vbLf & "5" & vbLf & "[End]" & vbLf)
        Try
            Dim map As New cls_map(Path.Combine(folder, "test.map"))
            Assert.Equal(7, map.width)
            Assert.Equal(5, map.height)
            Assert.Equal(0, map.list_tiles(0).GetLayer)
            Assert.Equal(New Point(3, 4), map.list_tiles(1).position)
            Assert.Equal(1, map.list_tiles(1).GetLayer)
            Assert.False(map.list_tiles(1).collision)
            ' The rock's pixel is cut from the tileset through the source rectangle.
            Assert.Equal(Color.FromArgb(128, 128, 128).ToArgb, map.list_tiles(1).img.GetPixel(8, 8).ToArgb)
            Assert.Equal(0, map.backgroundtile.img.GetPixel(8, 8).A) ' no [Background_Tile]: a blank tile
        Finally
            Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub Animation_A64PixelSheetMoves16PixelsIn4StepsOf80ms()
        Dim player As New cls_char(New Bitmap(sheet), New Point(0, 0))
        Dim start As Date = Now
        ' Direction 3 makes Y grow.
        player.StartMovement(3)
        ' Movement advances by elapsed time, 16 pixels in 4 steps of 4, one step per 80 ms. The
        ' call at start makes the first step and the one at 79 ms makes none. The calls at 80, 160
        ' and 240 ms make the other three, ending at (0,16).
        player.Animation(start)
        Assert.Equal(New Point(0, 4), player.position)
        Assert.Equal(Color.FromArgb(&H18, &H28, &H80).ToArgb, player.img.GetPixel(8, 8).ToArgb) ' a walking column
        Assert.Equal(0, player.img.GetPixel(0, 0).A) ' the sheet's top-left colour is transparent
        player.Animation(start.AddMilliseconds(79))
        Assert.Equal(New Point(0, 4), player.position)
        For stepnumber As Integer = 1 To 3
            player.Animation(start.AddMilliseconds(80 * stepnumber))
        Next
        Assert.Equal(New Point(0, 16), player.position)
        Assert.False(player.IsMoving)
        Assert.Equal(Color.FromArgb(&H30, &H50, &HD0).ToArgb, player.img.GetPixel(8, 8).ToArgb) ' idle again
    End Sub

    <Fact>
    Public Sub Frames_EachShownFrameIsDisposedWhenTheNextReplacesIt()
        Dim poster As New Form
        ' Reading Handle creates the form's native window now, before the renderer receives the
        ' form.
        Dim handle As IntPtr = poster.Handle
        Dim rendering As New cls_rendering(poster, New Point(336, 240), 60)
        rendering.SetMap(New cls_map(meadow & "/start.map"))
        Dim player As New cls_char(New Bitmap(sheet), New Point(0, 0))
        ' Render hands its frame to frm_main's default instance. DoEvents lets pending window
        ' messages run, so pic_output holds the frame before it is read.
        rendering.Render(player, 0, Nothing, Now)
        Application.DoEvents()
        Dim first As Image = VB_RPG_v2.My.MyProject.Forms.frm_main.pic_output.Image
        Assert.Equal(336, first.Width)
        rendering.Render(player, 0, Nothing, Now.AddSeconds(1))
        Application.DoEvents()
        ' A disposed System.Drawing Image throws ArgumentException when its size is read, so this
        ' shows that the second Render disposed the first frame.
        Assert.Throws(Of ArgumentException)(Function() first.Width)
        poster.Dispose()
    End Sub

    <Fact>
    Public Sub Collision_TilesWithTheFlagAndTheMapsEdgesBlock()
        Dim texture As New Bitmap(sheet)
        Dim map As New cls_map(meadow & "/start.map")
        Dim nextToRock As New cls_char(texture, New Point(1, 0))
        ' From (1,0), direction 2 runs into the rock at (2,0) and direction 0 runs into the top
        ' edge, while direction 3 is open.
        Assert.True(nextToRock.Collision(map, 2))
        Assert.False(nextToRock.Collision(map, 3))
        Assert.True(nextToRock.Collision(map, 0))
        Assert.False(New cls_char(texture, New Point(0, 1)).Collision(map, 3)) ' the roof has no collision
        ' A character at (width, height), past the last column and row, is blocked in directions 2
        ' and 3 but not in 1.
        Dim corner As New cls_char(texture, New Point(map.width, map.height))
        Assert.True(corner.Collision(map, 2))
        Assert.True(corner.Collision(map, 3))
        Assert.False(corner.Collision(map, 1))
    End Sub
End Class
