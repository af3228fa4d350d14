Public Class frm_tileset

    Public Sub New()
        InitializeComponent()
        ' This is attached after InitializeComponent, because pic_tileset is Nothing before then.
        AddHandler pic_tileset.MouseDown, AddressOf pic_tileset_MouseDown
    End Sub

End Class
