' Reads the game's plain-text data files, where a bracketed header line such as [Size] is followed
' by its values one per line and [End] closes the file. Each public method opens the file it is
' given, skips lines until it finds a header it knows, and closes the reader at [End] or once it
' has its value. Tile entries pass through LoadTile, which opens the tile's own file under the map
' folder's tiles directory and loads its image from img.
Imports System.IO
Imports System.Drawing
Public Class cls_IO
    Public Function GetMapSize(ByVal inmap As String) As Point
        Dim myreader As New StreamReader(inmap)
        Dim line As String = ""
        ' The scan ends only at [Size] or [End], so the file needs one of them; when [End] comes
        ' first, the function falls through and returns the default Point (0, 0).
        Do Until line = "[Size]" Or line = "[End]"
            line = myreader.ReadLine()
        Loop
        Select Case line
            Case "[Size]"
                Dim mywidth As Integer = myreader.ReadLine()
                Dim myheight As Integer = myreader.ReadLine()
                Dim mymapsize As New Point(mywidth, myheight)
                myreader.Close()
                Return mymapsize
            Case "[End]"
                myreader.Close()
        End Select
    End Function

    Public Function GetTiles(ByVal inmap As String, ByVal inpath As String) As List(Of cls_tile)
        Dim returntiles As New List(Of cls_tile)
        Dim myreader As New StreamReader(inmap)
        Dim line As String = ""
        Dim curlayer As Integer = 0
        Do
            Do Until line = "[Tile]" Or line = "[Layer]" Or line = "[End]"
                line = myreader.ReadLine()
            Loop
            Select Case line
                Case "[Tile]"
                    ' Each handled case resets line to empty; otherwise the inner scan would stop
                    ' at once on the same header and the outer loop would repeat it forever.
                    line = ""
                    Dim mytile As String = myreader.ReadLine()
                    ' The arguments are read left to right, so the first line after the tile name
                    ' is X and the second Y, in tile units.
                    Dim mytilepos As New Point(myreader.ReadLine(), myreader.ReadLine())
                    returntiles.Add(LoadTile(inpath & "/tiles/" & mytile, mytilepos, curlayer, inpath))
                Case "[Layer]"
                    line = ""
                    ' The layer applies to every later [Tile] until the next [Layer], and tiles
                    ' before any [Layer] get 0; for example [Layer], 2, [Tile], a, 5, 1 gives tile
                    ' a at (5, 1) on layer 2.
                    curlayer = myreader.ReadLine()
                Case "[End]"
                    myreader.Close()
            End Select
        Loop Until line = "[End]"
        Return returntiles
    End Function

    Public Function GetBackgroundTile(ByVal inmap As String, ByVal inpath As String) As cls_tile
        ' Placeholder returned when the map has no [Background_Tile]: a blank 16 by 16 image, a
        ' black key colour and no collision.
        Dim returntile As New cls_tile(New Bitmap(16, 16), Color.Black, New Rectangle(0, 0, 16, 16), New Point(0, 0), 0, False)
        Dim myreader As New StreamReader(inmap)
        Dim line As String = ""
        Do Until line = "[Background_Tile]" Or line = "[End]"
            line = myreader.ReadLine()
        Loop
        Select Case line
            Case "[Background_Tile]"
                returntile = Me.LoadTile(inpath & "/tiles/" & myreader.ReadLine(), New Point(0, 0), 0, inpath)
                myreader.Close()
            Case "[End]"
                myreader.Close()
        End Select
        Return returntile
    End Function

    Private Function LoadTile(ByVal intile As String, ByVal inpos As Point, ByVal inlayer As Integer, ByVal inpath As String) As cls_tile
        Dim returntile As New cls_tile(New Bitmap(16, 16), Color.Black, New Rectangle(0, 0, 16, 16), New Point(0, 0), 0, False)
        Dim myreader As New StreamReader(intile)
        Dim line As String = ""
        Dim mytilesetpath As String = ""
        Dim mytilesetrectangle As Rectangle
        Dim mytransparency As Color
        Dim myr, myg, myb, myx, myy, myx2, myy2 As Integer
        Dim mycollision As Boolean = False
        Do
            Do Until line = "[Transparency]" Or line = "[Tileset]" Or line = "[Source]" Or line = "[Collision]" Or line = "[End]"
                line = myreader.ReadLine
            Loop
            Select Case line
                Case "[Transparency]"
                    line = ""
                    myr = myreader.ReadLine()
                    myg = myreader.ReadLine()
                    myb = myreader.ReadLine()
                    mytransparency = Color.FromArgb(myr, myg, myb)
                Case "[Tileset]"
                    line = ""
                    mytilesetpath = myreader.ReadLine()
                Case "[Source]"
                    line = ""
                    myx = myreader.ReadLine()
                    myy = myreader.ReadLine()
                    myx2 = myreader.ReadLine()
                    myy2 = myreader.ReadLine()
                    ' The third and fourth values are passed as the Rectangle's width and height,
                    ' not as a second corner; for example 32, 0, 16, 16 selects the 16 by 16 cell
                    ' at x 32.
                    mytilesetrectangle = New Rectangle(myx, myy, myx2, myy2)
                Case "[Collision]"
                    line = ""
                    mycollision = myreader.ReadLine()
                Case "[End]"
                    ' The tile is built only at [End], so the sections may come in any order, and
                    ' one that is left out keeps its default: an empty colour, an empty rectangle
                    ' or no collision.
                    returntile = New cls_tile(New Bitmap(inpath & "/img/" & mytilesetpath), mytransparency, mytilesetrectangle, inpos, inlayer, mycollision)
                    myreader.Close()
            End Select
        Loop Until line = "[End]"
        Return returntile
    End Function

    Public Function GetMapinfo(ByVal inpath As String) As cls_mapinfo
        Dim infoimg As String = ""
        Dim infoname As String = ""
        Dim infodesc As String = ""
        Dim line As String = ""
        Dim infostartlevel As String = ""
        Dim myreader As New StreamReader(inpath & "/info.cfg")
        Do
            Do Until line = "[Name]" Or line = "[Description]" Or line = "[Image]" Or line = "[Start]" Or line = "[End]"
                line = myreader.ReadLine()
            Loop
            Select Case line
                Case "[Name]"
                    line = ""
                    infoname = myreader.ReadLine()
                Case "[Description]"
                    line = ""
                    ' Every line up to [Description_End] is kept, each followed by a newline, so
                    ' the description can span several lines; the marker itself is left out.
                    Do Until line = "[Description_End]"
                        line = myreader.ReadLine()
                        If line <> "[Description_End]" Then infodesc = infodesc & line & vbNewLine
                    Loop
                    line = ""
                Case "[Image]"
                    line = ""
                    infoimg = inpath & "/" & myreader.ReadLine()
                Case "[Start]"
                    line = ""
                    infostartlevel = inpath & "/" & myreader.ReadLine()
                Case "[End]"
                    myreader.Close()
            End Select
        Loop Until line = "[End]"
        Return New cls_mapinfo(infoimg, infoname, infodesc, infostartlevel)
    End Function
End Class
