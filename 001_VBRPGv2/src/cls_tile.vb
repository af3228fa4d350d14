' Holds one map tile. The constructor copies a rectangle of a source image into the tile's own
' bitmap, makes one colour transparent, and stores the grid position, draw layer and collision
' flag. All of these are exposed read-only.
Imports System.Drawing

Public Class cls_tile

    Private pos As Point
    Private texture As Bitmap
    Private layer As Integer
    Private col As Boolean


    Public ReadOnly Property position() As Point
        Get
            Return pos
        End Get
    End Property

    Public ReadOnly Property img() As Bitmap
        Get
            Return texture
        End Get
    End Property


    Public ReadOnly Property collision() As Boolean
        Get
            Return col
        End Get
    End Property


    Private Function cutbitmap(inbitmap As Bitmap, inrect As Rectangle, insize As Point)

        Dim newBitmap = New Bitmap(insize.X, insize.Y)
        Dim graph As Graphics = Graphics.FromImage(newBitmap)
        ' Copies inrect from the source into a bitmap of insize at (0,0). The constructor passes
        ' inrect.Size, so pixels copy one to one.
        graph.DrawImage(inbitmap, New Rectangle(0, 0, insize.X, insize.Y), inrect, GraphicsUnit.Pixel)

        Return newBitmap

    End Function


    Public Function GetLayer() As Integer
        Return layer
    End Function

    Sub New(ByVal inbitmap As Bitmap, ByVal intransparency As Color, ByVal inrect As Rectangle, ByVal inpos As Point, ByVal inlayer As Integer, ByVal incollision As Boolean)

        texture = cutbitmap(inbitmap, inrect, inrect.Size)
        ' Applied to the copy, so the source image keeps its colours.
        texture.MakeTransparent(intransparency)
        pos = inpos

        ' The renderer draws layer 0 beneath the player and layer 1 above it.
        layer = inlayer
        col = incollision

    End Sub

End Class
