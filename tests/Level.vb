''' <summary>
''' Levels made for the tests: 128 x 128 little-endian heights, x outer and y inner, then the rest.
''' </summary>
Module Level
    ''' <summary>
    ''' Water all round, with a block of land whose height rises by 4 with x, from 400 to 556.
    ''' </summary>
    Function Island(x As Integer, y As Integer) As Integer
        If x >= 40 And x < 80 And y >= 50 And y < 90 Then Return 400 + 4 * (x - 40)
        Return 0
    End Function

    ''' <summary>
    ''' The island with a peak of 1021 at (100, 100), too high for a bitmap to hold.
    ''' </summary>
    Function Peak(x As Integer, y As Integer) As Integer
        If x = 100 And y = 100 Then Return 1021
        Return Island(x, y)
    End Function

    ''' <summary>
    ''' The island's preview: green 255 - 480 \ 4 at (60, 70), and random blue water at (5, 5).
    ''' </summary>
    Sub AssertLandOverRandomWater(preview As Bitmap)
        Assert.Equal(Color.FromArgb(0, 255 - 480 \ 4, 0).ToArgb(), preview.GetPixel(60, 70).ToArgb())
        Assert.Equal(0, preview.GetPixel(5, 5).G)
        Assert.InRange(preview.GetPixel(5, 5).B, 100, 254)
    End Sub

    ''' <summary>
    ''' After a Save of source's heights: the new file has them and zeros up to createdLength, and
    ''' the existing one has them and still its rest of 7s.
    ''' </summary>
    Sub AssertFilledAndKept(source As String, created As String, createdLength As Long, existing As String)
        Assert.Equal(createdLength, New FileInfo(created).Length)
        Assert.All(File.ReadAllBytes(created).Skip(32768), Sub(b) Assert.Equal(0, b))
        Assert.Equal(Level.Heights(source), Level.Heights(created))
        Assert.Equal(Level.Heights(source), Level.Heights(existing))
        Assert.All(File.ReadAllBytes(existing).Skip(32768), Sub(b) Assert.Equal(7, b))
    End Sub

    ''' <summary>
    ''' A different height in every cell, (0, 0) included.
    ''' </summary>
    Function Ramp(x As Integer, y As Integer) As Integer
        Return 128 * x + y + 1
    End Function

    Function NewFolder() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    End Function

    ''' <summary>
    ''' Writes a level whose rest is restLength bytes of 7, so that a test can tell it from a fill.
    ''' </summary>
    Function Write(filepath As String, height As Func(Of Integer, Integer, Integer), Optional restLength As Integer = 0) As String
        Using w As New BinaryWriter(File.Create(filepath))
            For x = 0 To 127
                For y = 0 To 127
                    w.Write(CUShort(height(x, y)))
                Next
            Next
            For i = 1 To restLength
                w.Write(CByte(7))
            Next
        End Using
        Return filepath
    End Function

    Function Heights(filepath As String) As Byte()
        Return File.ReadAllBytes(filepath).Take(32768).ToArray()
    End Function
End Module
