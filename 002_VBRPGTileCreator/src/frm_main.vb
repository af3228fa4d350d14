''' <summary>
''' Main window of the tile editor: it holds the one tile object that the tileset window also reads
''' and changes, and feeds it from buttons and mouse clicks. Loading a tileset renders both the
''' gridded sheet and the preview, then enables colour picking and saving. Picking a transparency
''' colour takes two steps: the button arms a mode, and the next click on the preview reads the
''' colour.
''' </summary>
Public Class frm_main

    Public tile As New cls_tile
    Dim transparencymode As Boolean = False

    Private Sub cmd_loadtileset_Click(sender As Object, e As EventArgs) Handles cmd_loadtileset.Click
        If (dlg_opentileset.ShowDialog = Windows.Forms.DialogResult.OK) Then
            tile.tileset = dlg_opentileset.FileName
            frm_tileset.pic_tileset.Image = tile.RenderTileSet
            ' The client area is matched to the picture box so the whole gridded sheet shows.
            frm_tileset.ClientSize = frm_tileset.pic_tileset.Size
            pic_preview.Image = tile.RenderTile
            cmd_gettranscolor.Enabled = True
            cmd_save.Enabled = True

            frm_tileset.Show()
        End If
    End Sub

    Private Sub cmd_gettranscolor_Click(sender As Object, e As EventArgs) Handles cmd_gettranscolor.Click
        transparencymode = True
        Cursor = Cursors.Cross
    End Sub

    Private Sub pic_preview_MouseDown(sender As Object, e As MouseEventArgs) Handles pic_preview.MouseDown
        If (transparencymode = True) Then
            ' The colour is read from a fresh 80x80 render, so the click coordinates index that
            ' bitmap's pixels.
            tile.transparency = tile.RenderTile.GetPixel(e.X, e.Y)
            transparencymode = False
            Me.Cursor = Cursors.Default
            pic_preview.Image = tile.RenderTile
        End If
    End Sub

    Private Sub cmd_save_Click(sender As Object, e As EventArgs) Handles cmd_save.Click
        If (dlg_savetile.ShowDialog = Windows.Forms.DialogResult.OK) Then
            tile.Save(dlg_savetile.FileName)
            MsgBox("Erfolgreich gespeichert!")
        End If
    End Sub

    Private Sub chk_collision_CheckedChanged(sender As Object, e As EventArgs) Handles chk_collision.CheckedChanged
        ' Only stored here; it reaches disk when Save runs.
        tile.collision = chk_collision.Checked
    End Sub

End Class
