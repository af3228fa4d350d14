' Loads one map from its file: the tile list, the background tile and the size, each read by a
' separate pass of cls_IO over the file, with the file's folder as the base for tiles and images.
Imports System.IO
Public Class cls_map
    Private inputoutput As New cls_IO
    Private size As Point
    Private mappath As String
    Public backgroundtile As cls_tile
    Public list_tiles As New List(Of cls_tile)

    Public ReadOnly Property width As Integer
        Get
            Return size.X
        End Get
    End Property

    Public ReadOnly Property height As Integer
        Get
            Return size.Y
        End Get
    End Property

    Public Sub New(ByVal inmap As String)
        mappath = Path.GetDirectoryName(inmap)
        list_tiles = inputoutput.GetTiles(inmap, mappath)
        backgroundtile = inputoutput.GetBackgroundTile(inmap, mappath)
        size = inputoutput.GetMapSize(inmap)
    End Sub
End Class
