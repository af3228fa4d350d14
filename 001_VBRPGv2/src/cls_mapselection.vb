' Builds a map-selection screen. The constructor loads one map info for each subdirectory of the
' maps folder, and an integer index picks the current entry. Render draws a 336x240 picture: the
' background image, a headline with the map name between arrows, the preview image on the left,
' and the description centred in the space that is left. ChangeSelection moves the index but keeps
' it inside the list, and SelectedMap builds a map from the chosen entry. The position helpers
' measure text on throwaway bitmaps so the layout uses the same font as the drawing.
Imports System.Drawing
Imports System.Drawing.Text

Public Class cls_mapselection
    Dim list_mapinfos As New List(Of cls_mapinfo)
    Dim inputoutput As New cls_IO
    ''' <summary>
    ''' Index into list_mapinfos. Every accessor reads list_mapinfos(selected), so with no map
    ''' directories list_mapinfos(0) throws.
    ''' </summary>
    Dim selected As Integer = 0
    Dim backcolor As Color = Color.Black
    Dim uibrush As Brush = Brushes.White
    Dim uifont As New Font("Fixedsys Excelsior 3.01", 12)

    Public Sub New()

        Dim paths() As String
        ' Each subdirectory of maps becomes one entry, in the order GetDirectories returns them.
        paths = System.IO.Directory.GetDirectories(Application.StartupPath & "/maps/")

        For Each Thispath As String In paths
            list_mapinfos.Add(inputoutput.GetMapinfo(Thispath))
        Next


    End Sub

    Function Render() As Bitmap
        Dim TempMap As New Bitmap(336, 240)
        Dim g As Graphics = Graphics.FromImage(TempMap)
        g.Clear(backcolor)
        Using background As New Bitmap(Application.StartupPath & "/img/BG_Charselection.bmp")
            g.DrawImageUnscaled(background, New Point(0, 0))
        End Using

        g.DrawString(Headline, uifont, uibrush, HeadlinePos)
        g.DrawImageUnscaled(PreviewImage(), PreviewImagePos())
        g.DrawString(Description(), uifont, uibrush, DescriptionPos())
        g.Dispose()


        Return TempMap
    End Function

    Public Sub ChangeSelection(ByVal inselection As Integer)
        ' The step is applied only if the result stays within 0..Count-1. With 3 maps and selected
        ' at 2, a step of +1 is ignored rather than clamped.
        If selected + inselection >= 0 And (selected + inselection <= list_mapinfos.Count - 1) Then
            selected = selected + inselection
        End If

    End Sub

    Public Function SelectedMap() As cls_map
        ' A new cls_map is built from the entry's StartMap on every call.
        Return New cls_map(list_mapinfos(selected).StartMap)
    End Function

    Private Function Headline() As String
        Dim temp As String = ""
        ' An arrow appears only where a neighbouring map exists. Two spaces replace a missing
        ' arrow, so the string keeps the same length as with both arrows.
        If selected <> 0 Then
            temp = temp + "< "
        Else
            temp = temp + "  "
        End If

        temp = temp + list_mapinfos(selected).Name


        If selected <> list_mapinfos.Count - 1 Then
            temp = temp + " >"
        Else
            temp = temp + "  "

        End If


        Return temp
    End Function

    Private Function HeadlinePos() As Point
        Dim TempMap As New Bitmap(336, 240)
        Dim g As Graphics = Graphics.FromImage(TempMap)

        ' Always measured with both arrows, which is the same length of text Headline produces, so
        ' the name does not move when the selection changes.
        Dim stringx As Integer = g.MeasureString("< " & list_mapinfos(selected).Name & " >", uifont).Width
        g.Dispose()
        TempMap.Dispose()

        ' Centres the text on the 336-pixel width, 4 pixels from the top. A 200-pixel string
        ' starts at x = 68.
        Return New Point((336 - stringx) / 2, 4)

    End Function
    Private Function PreviewImage() As Bitmap
        Return list_mapinfos(selected).Image
    End Function
    Private Function PreviewImagePos() As Point
        ' The preview sits 8 pixels from the left and is centred on the 240-pixel height. A
        ' 160-pixel-high image lands at y = 40.
        Return New Point(8, (240 - PreviewImage.Height) / 2)
    End Function
    Private Function Description() As String

        Return list_mapinfos(selected).Description
    End Function
    Private Function DescriptionPos() As Point
        Dim TempMap As New Bitmap(336, 240)
        Dim g As Graphics = Graphics.FromImage(TempMap)

        Dim stringx As Integer = g.MeasureString(Description, uifont).Width
        Dim stringy As Integer = g.MeasureString(Description, uifont).Height
        g.Dispose()
        TempMap.Dispose()

        ' Centres the description in the area that starts 16 pixels past the preview width. With a
        ' 160-wide preview and 100-wide text, x = 176 + (160 - 100) / 2 = 206. y centres the text
        ' height on 240.
        Return New Point(16 + PreviewImage.Width + ((336 - (16 + PreviewImage.Width)) - stringx) / 2, (240 - stringy) / 2)
    End Function

End Class
