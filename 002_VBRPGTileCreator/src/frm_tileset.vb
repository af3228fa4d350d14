Public Class frm_tileset

    Public Sub New()
        InitializeComponent()
        ' This is attached after InitializeComponent, because pic_tileset is Nothing before then.
        AddHandler pic_tileset.MouseDown, AddressOf pic_tileset_MouseDown
    End Sub

    Private Sub pic_tileset_MouseDown(sender As Object, e As MouseEventArgs)
        ' Picks the 16x16 cell under the mouse; the red frame and the preview follow it.
        frm_main.tile.srcrect = New Rectangle((e.X \ 16) * 16, (e.Y \ 16) * 16, 16, 16)
        pic_tileset.Image = frm_main.tile.RenderTileSet
        frm_main.pic_preview.Image = frm_main.tile.RenderTile
    End Sub

End Class
