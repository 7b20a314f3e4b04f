Namespace Global.Jalmetro.Zip

    ''' <summary>
    ''' SharpZipLib's FastZip under the name the callers use.
    ''' </summary>
    Public Class FastZip
        Inherits ICSharpCode.SharpZipLib.Zip.FastZip
    End Class

End Namespace

Namespace Global.Jalmetro.Shell

    Public Class File

        ''' <summary>
        ''' False for an empty name or one holding a character Windows refuses in file names.
        ''' </summary>
        Public Shared Function IsValidName(ByVal Name As String) As Boolean
            If String.IsNullOrEmpty(Name) Then Return False
            Return Name.IndexOfAny("\/:*?""<>|".ToCharArray()) < 0
        End Function

    End Class

End Namespace

Namespace Global.Jalmetro.Os

    Public Class Audio

        ''' <summary>
        ''' Plays a .wav file, in the background when Async is set, else until it ends.
        ''' </summary>
        Public Shared Sub PlayWav(ByVal Path As String, ByVal Async As Boolean)
            Dim player As New System.Media.SoundPlayer(Path)
            If Async Then
                player.Play()
            Else
                player.PlaySync()
                player.Dispose()
            End If
        End Sub

    End Class

End Namespace

Namespace Global.Jalmetro.Drawing

    Public Class Graphics

        ''' <summary>
        ''' The image in the file scaled to Width by Height. The file is read whole, so it is not
        ''' left locked.
        ''' </summary>
        Public Shared Function CreateThumbnail(ByVal Path As String, ByVal Width As Integer, ByVal Height As Integer) As System.Drawing.Bitmap
            Dim thumbnail As New System.Drawing.Bitmap(Width, Height)
            Using stream As New IO.MemoryStream(IO.File.ReadAllBytes(Path)), source As System.Drawing.Image = System.Drawing.Image.FromStream(stream), g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(thumbnail)
                g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
                g.DrawImage(source, 0, 0, Width, Height)
            End Using
            Return thumbnail
        End Function

    End Class

End Namespace
