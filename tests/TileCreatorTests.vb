Imports System.Reflection
Imports VB_RPG_TileCreator

''' <summary>
''' The Tile Creator's jobs on its forms' default instances, as its handlers reach them; the
''' tileset is the game's 24-bit one.
''' </summary>
Public Class TileCreatorJobs
    Implements IDisposable

    Shared ReadOnly tileset As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "maps", "meadow", "img", "tileset.bmp")
    ''' <summary>
    ''' These are the My.Forms default instances, the same objects the forms' own handlers reach.
    ''' </summary>
    Private ReadOnly main As frm_main = VB_RPG_TileCreator.My.MyProject.Forms.frm_main
    Private ReadOnly tilesetwindow As frm_tileset = VB_RPG_TileCreator.My.MyProject.Forms.frm_tileset

    Private Shared Sub Raise(target As Control, handler As String, args As EventArgs)
        ' Invokes Control's protected OnMouseDown or OnClick through reflection. This raises the
        ' event to the attached handlers without a real mouse or a shown window.
        GetType(Control).GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {args})
    End Sub

    Private Sub ClickTileset(x As Integer, y As Integer)
        ' The tileset is set first so the handler has an image to pick a cell from.
        main.tile.tileset = tileset
        Raise(tilesetwindow.pic_tileset, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
    End Sub

    Private Sub ClickPreview(x As Integer, y As Integer)
        Raise(main.pic_preview, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' After disposal, the next access to a default instance builds a fresh form, so each test
        ' starts from a new state.
        main.Dispose()
        tilesetwindow.Dispose()
    End Sub

    <Fact>
    Public Sub Start_ColourAndSaveWaitForATileset()
        Assert.Equal("Tile Creator", main.Text)
        Assert.True(main.cmd_loadtileset.Enabled)
        ' Colour picking and saving stay off until a tileset is loaded.
        Assert.False(main.cmd_gettranscolor.Enabled)
        Assert.False(main.cmd_save.Enabled)
        Assert.Equal("Kollision", main.chk_collision.Text)
    End Sub

    <Fact>
    Public Sub LoadTileset_Draws32BitWithThe16PixelGrid()
        main.tile.tileset = tileset
        Dim drawn As Bitmap = main.tile.RenderTileSet
        Assert.Equal(Imaging.PixelFormat.Format32bppArgb, drawn.PixelFormat) ' libgdiplus paints no 24-bit one
        ' The grid line lies at x 16, the edge between the first two 16-pixel cells. The point
        ' (8,8) lies inside the first cell.
        Assert.Equal(Color.Black.ToArgb, drawn.GetPixel(16, 8).ToArgb)
        Assert.Equal(Color.FromArgb(&H40, &HA0, &H40).ToArgb, drawn.GetPixel(8, 8).ToArgb)
        ' The preview is the 16 by 16 tile scaled five times, to 80 by 80.
        Assert.Equal(New Size(80, 80), main.tile.RenderTile.Size)
    End Sub

    <Fact>
    Public Sub ClickInTileset_PicksTheCellUnderTheMouse()
        ' 37 \ 16 = 2 and 9 \ 16 = 0, so the click picks column 2 of row 0, whose rectangle starts
        ' at x 32.
        ClickTileset(37, 9)
        Assert.Equal(New Rectangle(32, 0, 16, 16), main.tile.srcrect)
        ' The picked cell is outlined in red in the tileset window, and the preview's centre shows
        ' that cell.
        Assert.Equal(Color.Red.ToArgb, CType(tilesetwindow.pic_tileset.Image, Bitmap).GetPixel(32, 8).ToArgb)
        Assert.Equal(Color.FromArgb(&H60, &H30, &HA0).ToArgb, CType(main.pic_preview.Image, Bitmap).GetPixel(40, 40).ToArgb)
    End Sub

    <Fact>
    Public Sub ColourButtonThenPreviewClick_MakesThatColourTransparent()
        ClickTileset(40, 8)
        ClickPreview(5, 5) ' without the button: nothing changes
        Assert.Equal(Color.Empty, main.tile.transparency)
        ' The button arms the next preview click to pick the transparent colour.
        Raise(main.cmd_gettranscolor, "OnClick", EventArgs.Empty)
        ClickPreview(5, 5)
        ' The colour under (5,5) becomes the transparent one and that pixel's alpha drops to 0,
        ' while the cell's other colour at the centre is kept.
        Assert.Equal(Color.Magenta.ToArgb, main.tile.transparency.ToArgb)
        Dim preview As Bitmap = main.pic_preview.Image
        Assert.Equal(0, preview.GetPixel(5, 5).A)
        Assert.Equal(Color.FromArgb(&H60, &H30, &HA0).ToArgb, preview.GetPixel(40, 40).ToArgb)
    End Sub

    <Fact>
    Public Sub SavedTile_LoadsInTheGameWithItsRectangleTransparencyAndCollision()
        ClickTileset(40, 8)
        Raise(main.cmd_gettranscolor, "OnClick", EventArgs.Empty)
        ClickPreview(5, 5)
        main.chk_collision.Checked = True
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(Path.Combine(folder, "tiles"))
        Directory.CreateDirectory(Path.Combine(folder, "img"))
        Try
            ' Save writes the config into tiles beside img, the layout GetTiles reads with folder
            ' as the map root. The test map then places the tile at (3,4).
            main.tile.Save(Path.Combine(folder, "tiles", "picked.cfg"))
            File.Copy(tileset, Path.Combine(folder, "img", "tileset.bmp"))
            File.WriteAllText(Path.Combine(folder, "test.map"), "[Tile]" & vbLf & "picked.cfg" & vbLf & "3" & vbLf & "4" & vbLf & "[End]" & vbLf)
            Dim loaded As VB_RPG_v2.cls_tile = New VB_RPG_v2.cls_IO().GetTiles(Path.Combine(folder, "test.map"), folder).Single()
            Assert.Equal(New Point(3, 4), loaded.position)
            Assert.True(loaded.collision)
            ' Rectangle, transparency and collision survive the round trip: the corner pixel is
            ' transparent and the centre keeps the cell's colour.
            Assert.Equal(0, loaded.img.GetPixel(0, 0).A)
            Assert.Equal(Color.FromArgb(&H60, &H30, &HA0).ToArgb, loaded.img.GetPixel(8, 8).ToArgb)
        Finally
            Directory.Delete(folder, True)
        End Try
    End Sub
End Class
