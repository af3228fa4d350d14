' Read-only holder for a map's menu entry: its image, name, description and start map path, as
' read from info.cfg.
Imports System.Drawing
Public Class cls_mapinfo
    Private img As Bitmap
    Private mapname As String
    Private desc As String
    Private startlvl As String

    Public ReadOnly Property Image As Bitmap
        Get
            Return img
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            Return mapname
        End Get
    End Property

    Public ReadOnly Property Description As String
        Get
            Return desc
        End Get
    End Property

    Public ReadOnly Property StartMap As String
        Get
            Return startlvl
        End Get
    End Property

    Public Sub New(ByVal inimage As String, ByVal inname As String, ByVal indesc As String, ByVal instartlvl As String)
        ' The image is loaded from its path here at construction, so the file must exist before
        ' the info is created.
        img = New Bitmap(inimage)
        mapname = inname
        desc = indesc
        startlvl = instartlvl
    End Sub
End Class
