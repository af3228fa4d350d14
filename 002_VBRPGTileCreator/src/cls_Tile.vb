Imports System.IO

''' <summary>
''' One tile definition: the tileset file, the tile's source rectangle in it, the collision flag and
''' the colour drawn as transparent.
''' </summary>
Public Class cls_tile
    Public tileset As String
    Public srcrect As Rectangle
    Public collision As Boolean
    Public transparency As Color

    Public Function RenderTile() As Bitmap
        ' The 80x80 size matches pic_preview, so a 16x16 source tile is drawn five times enlarged.
        Dim target As New Bitmap(80, 80)
        Dim targetgraphics As Graphics = Graphics.FromImage(target)

        ' A 32-bit copy: libgdiplus turns the key colour of a bitmap loaded from a file white. The
        ' loaded one is disposed at once, so that the file is not kept locked.
        Dim loadedbitmap As New Bitmap(tileset)
        Dim tilesetbitmap As Bitmap = New Bitmap(loadedbitmap)
        loadedbitmap.Dispose()
        ' This runs before drawing, so pixels of this colour leave the target background showing.
        tilesetbitmap.MakeTransparent(transparency)

        targetgraphics.DrawImage(tilesetbitmap, New Rectangle(0, 0, 80, 80), srcrect, GraphicsUnit.Pixel)
        targetgraphics.Dispose()
        tilesetbitmap.Dispose()
        RenderTile = target
    End Function

    Public Function RenderTileSet() As Bitmap
        ' A 32-bit copy of the file, as libgdiplus paints no 24-bit bitmap in an AutoSize picture box.
        Dim loadedbitmap As New Bitmap(tileset)
        Dim targetbitmap As Bitmap = New Bitmap(loadedbitmap)
        loadedbitmap.Dispose()
        Dim targetgraphics As Graphics = Graphics.FromImage(targetbitmap)

        ' Grid lines fall every 16 pixels. With a width of 64, they are drawn at 0, 16, 32, 48 and
        ' 64.
        For i = 0 To targetbitmap.Width / 16
            targetgraphics.DrawLine(Pens.Black, New Point(i * 16, 0), New Point(i * 16, targetbitmap.Height))
        Next i

        For i = 0 To targetbitmap.Height / 16
            targetgraphics.DrawLine(Pens.Black, New Point(0, i * 16), New Point(targetbitmap.Width, i * 16))
        Next i

        ' The red frame is drawn after the grid, so grid lines never cover it.
        targetgraphics.DrawRectangle(Pens.Red, srcrect)
        targetgraphics.Dispose()

        RenderTileSet = targetbitmap
    End Function

    Public Sub Save(inname As String)
        Dim file As New StreamWriter(inname)
        file.AutoFlush = True

        ' Section order and one value per line form the file format.
        file.WriteLine("[Transparency]")
        file.WriteLine(transparency.R)
        file.WriteLine(transparency.G)
        file.WriteLine(transparency.B)
        file.WriteLine()
        file.WriteLine("[Tileset]")
        ' Only the file name is written, and the folder is dropped.
        file.WriteLine(Path.GetFileName(tileset))
        file.WriteLine()
        file.WriteLine("[Source]")
        file.WriteLine(srcrect.X)
        file.WriteLine(srcrect.Y)
        file.WriteLine(srcrect.Width)
        file.WriteLine(srcrect.Height)
        file.WriteLine()
        file.WriteLine("[Collision]")
        file.WriteLine(collision)
        file.WriteLine()
        file.WriteLine("[End]")
        file.Close()
    End Sub
End Class
