''' <summary>
''' Small and large images of file types for list views: one image per extension, drawn as a
''' page with the extension written on it, added the first time the extension is asked for.
''' </summary>
Public Class claFileIcons

    ''' <summary>
    ''' Keys are the normalised extensions; each maps to one index that serves both image lists.
    ''' </summary>
    Private ReadOnly _Index As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)

    Public ReadOnly Property SmallImageList As New ImageList With {.ImageSize = New Size(16, 16), .ColorDepth = ColorDepth.Depth32Bit}
    Public ReadOnly Property LargeImageList As New ImageList With {.ImageSize = New Size(32, 32), .ColorDepth = ColorDepth.Depth32Bit}

    Public Function GetIndexOfSmallImage(ByVal p_Extension As String) As Integer
        Return f_Index(p_Extension)
    End Function

    Public Function GetIndexOfLargeImage(ByVal p_Extension As String) As Integer
        Return f_Index(p_Extension)
    End Function

    Private Function f_Index(ByVal p_Extension As String) As Integer
        ' Trims, drops leading dots and upper-cases, so ".pdf " and "PDF" share one image.
        Dim l_Ext As String = If(p_Extension, "").Trim().TrimStart("."c).ToUpperInvariant()
        Dim l_Index As Integer
        If _Index.TryGetValue(l_Ext, l_Index) Then Return l_Index
        SmallImageList.Images.Add(f_Dessiner(16, l_Ext))
        LargeImageList.Images.Add(f_Dessiner(32, l_Ext))
        ' Each new extension adds one image to each list in the same call, so the index taken from
        ' the small list also points to the same extension in the large list.
        l_Index = SmallImageList.Images.Count - 1
        _Index(l_Ext) = l_Index
        Return l_Index
    End Function

    Private Shared Function f_Dessiner(ByVal p_Taille As Integer, ByVal p_Ext As String) As Bitmap
        Dim l_Image As New Bitmap(p_Taille, p_Taille)
        Using g As Graphics = Graphics.FromImage(l_Image)
            ' For 32 pixels: x 4, width 23, height 31, leaving 4 pixels blank on each side.
            Dim l_Page As New Rectangle(p_Taille \ 8, 0, p_Taille * 3 \ 4 - 1, p_Taille - 1)
            g.FillRectangle(Brushes.White, l_Page)
            g.DrawRectangle(Pens.Gray, l_Page)
            If p_Ext <> "" Then
                ' Size is a fifth of the image (6.4 px at 32), at least 4 px (3.2 at 16).
                Using l_Police As New Font(FontFamily.GenericSansSerif, Math.Max(4.0F, p_Taille / 5.0F), GraphicsUnit.Pixel)
                    ' Only three letters fit, so "DOCX" shows "DOC".
                    g.DrawString(p_Ext.Substring(0, Math.Min(3, p_Ext.Length)), l_Police, Brushes.DarkBlue, New RectangleF(0, p_Taille / 3.0F, p_Taille, p_Taille / 2.0F),
                                 New StringFormat With {.Alignment = StringAlignment.Center})
                End Using
            End If
        End Using
        Return l_Image
    End Function

End Class
