' Represents a walking character drawn from a sprite sheet whose 16-pixel columns are animation
' frames, column 0 being the idle pose, and whose rows are the four facing directions. Its map
' cell is pos, in tiles, and offset holds the pixels already walked toward the next cell. The
' caller starts a step with StartMovement after testing Collision, then calls Animation with the
' current time until IsMoving turns false.
Imports System.Drawing
Public Class cls_char
    Private texture As Bitmap
    Private movementperframe As Integer
    Private frames As Integer
    Private animindex As Integer = 0
    Private nexttime As Date = Now
    Private animdelay As Integer = 0
    Private pos As Point
    Private offset As Point
    Private dir As Integer
    Private moving As Boolean
    Public ReadOnly Property position As Point
        Get
            ' Pixel position for drawing: tile (2, 1) with offset (4, 0) gives (36, 16).
            Return New Point(pos.X * 16 + offset.X, pos.Y * 16 + offset.Y)
        End Get
    End Property

    Public ReadOnly Property img As Bitmap
        Get
            Dim mybitmap As New Bitmap(16, 16)
            Dim g As Graphics = Graphics.FromImage(mybitmap)
            ' Picks column animindex and row dir; a new bitmap is built on every read.
            Dim sourcerec As Rectangle = New Rectangle(animindex * 16, dir * 16, 16, 16)
            Dim destrec As Rectangle = New Rectangle(0, 0, 16, 16)
            g.DrawImage(texture, destrec, sourcerec, GraphicsUnit.Pixel)
            g.Dispose()
            Return mybitmap
        End Get
    End Property

    Public ReadOnly Property IsMoving As Boolean
        Get
            Return moving
        End Get
    End Property

    Public Sub New(ByVal intexture As Bitmap, ByVal inpos As Point)
        ' A 32-bit copy: libgdiplus turns the key colour of a bitmap loaded from a file white.
        texture = New Bitmap(intexture)
        texture.MakeTransparent(texture.GetPixel(0, 0))
        ' Example: a sheet 64 pixels wide gives 4 columns, 4 pixels per step, 3 walking frames and
        ' 80 ms between steps, so one tile takes four steps, about 320 ms.
        frames = texture.Width / 16
        movementperframe = 16 / frames
        frames = frames - 1 'minus idle animframe
        animdelay = 240 / frames
        pos = inpos
    End Sub
    Public Sub StartMovement(ByVal indir As Integer)
        dir = indir
        moving = True
    End Sub
    Public Sub ChangeDirection(ByVal indir As Integer)
        dir = indir
    End Sub
    ''' <summary>
    ''' While moving, takes one step of movementperframe pixels every animdelay ms, cycling the
    ''' walking columns 1 to frames; a whole tile ends the move on the next tile, idle again.
    ''' </summary>
    Public Sub Animation(ByVal intime As Date)
        If moving And intime >= nexttime Then
            offset = NewOffset(dir)
            animindex = animindex Mod frames + 1
            nexttime = intime.AddMilliseconds(animdelay)
            ' Only one axis moves during a step, so the sum is that axis' offset; >= catches
            ' overshoot, as an 80-pixel sheet gives 3 pixels per step and reaches 18 after six
            ' steps before snapping to the next cell.
            If Math.Abs(offset.X + offset.Y) >= 16 Then
                pos = NewPos(dir)
                offset = New Point(0, 0)
                animindex = 0
                moving = False
            End If
        End If
    End Sub
    Public Function Collision(ByVal inmap As cls_map, ByVal indir As Integer)
        Dim nextpos As Point = NewPos(indir)
        Dim iscollision As Boolean = False
        For index As Integer = 0 To inmap.list_tiles.Count - 1
            Dim item As cls_tile = inmap.list_tiles(index) 'tiles layout
            If nextpos = item.position And item.collision = True Then iscollision = True : Exit For
            item = Nothing
        Next
        ' Cells outside the map also block; the test is strict, so X equal to width or Y equal to
        ' height still passes.
        If nextpos.X < 0 Or nextpos.Y < 0 Or nextpos.X > inmap.width Or nextpos.Y > inmap.height Then iscollision = True
        Return iscollision
    End Function
    ''' <summary>
    ''' Direction codes are 0 up, 1 left, 2 right and 3 down; any other code matches no case and
    ''' returns the default Point (0, 0).
    ''' </summary>
    Private Function NewPos(ByVal indir As Integer) As Point
        Select Case indir
            Case 0
                Return New Point(pos.X, pos.Y - 1)
            Case 1
                Return New Point(pos.X - 1, pos.Y)
            Case 2
                Return New Point(pos.X + 1, pos.Y)
            Case 3
                Return New Point(pos.X, pos.Y + 1)
        End Select
    End Function
    Private Function NewOffset(ByVal indir As Integer) As Point
        Select Case indir
            Case 0
                Return New Point(offset.X, offset.Y - movementperframe)
            Case 1
                Return New Point(offset.X - movementperframe, offset.Y)
            Case 2
                Return New Point(offset.X + movementperframe, offset.Y)
            Case 3
                Return New Point(offset.X, offset.Y + movementperframe)
        End Select
    End Function
End Class
