Namespace Global.Populous_Image_2_DAT
    Public Class Image2DatTests
        ''' <summary>
        ''' xUnit makes a new instance of the class for each test, so every test gets its own
        ''' temporary folder and an empty 128 x 128 map.
        ''' </summary>
        Private ReadOnly folder As String = Level.NewFolder()
        Private ReadOnly m As New TerrainMap(New Size(128, 128))

        Private Function Island() As String
            ' The level has heights only, with nothing after them, so the file is 32768 bytes
            ' long.
            Return Level.Write(Path.Combine(folder, "levl0001.dat"), AddressOf Level.Island)
        End Function

        <Fact>
        Public Sub OpenDatShowsLandOverWater()
            m.Load(Island(), TerrainMap.MapType.DAT)
            Dim preview = m.GenerateColorMap()
            Level.AssertLandOverRandomWater(preview)
        End Sub

        <Fact>
        Public Sub SaveDatFillsOnlyANewLevel()
            Dim source = Island()
            m.Load(source, TerrainMap.MapType.DAT)
            Dim created = Path.Combine(folder, "levl0002.dat")
            ' The existing level has 100 bytes of 7 after zero heights, so the check can tell
            ' bytes that were kept from a zero fill.
            Dim existing = Level.Write(Path.Combine(folder, "levl0003.dat"), Function(x, y) 0, 100)

            ' One path has no file and the other already exists; only the new file is expected to
            ' be padded, to &H2EE88 bytes.
            m.Save(created, TerrainMap.MapType.DAT)
            m.Save(existing, TerrainMap.MapType.DAT)

            Level.AssertFilledAndKept(source, created, &H2EE88, existing)
        End Sub

        <Fact>
        Public Sub CsvSavedIsOpenedAgain()
            Dim csv = Path.Combine(folder, "levl0001.csv")
            ' Ramp gives each cell its own height, from 1 up to 128 * 127 + 127 + 1 = 16384, so a
            ' swapped, shifted or dropped CSV value changes the bytes compared below.
            Dim source = Level.Write(Path.Combine(folder, "ramp.dat"), AddressOf Level.Ramp)
            m.Load(source, TerrainMap.MapType.DAT)
            m.Save(csv, TerrainMap.MapType.CSV)

            ' A fresh map is used, so nothing loaded into m can reach the result.
            Dim opened As New TerrainMap(New Size(128, 128))
            opened.Load(csv, TerrainMap.MapType.CSV)
            opened.Save(Path.Combine(folder, "fromcsv.dat"), TerrainMap.MapType.DAT)
            Assert.Equal(Level.Heights(source), Level.Heights(Path.Combine(folder, "fromcsv.dat")))
        End Sub

        <Fact>
        Public Sub BitmapSavedIsOpenedAgainWithHighGroundAt1020()
            Dim bmp = Path.Combine(folder, "levl0001.bmp")
            m.Load(Level.Write(Path.Combine(folder, "peak.dat"), AddressOf Level.Peak), TerrainMap.MapType.DAT)
            m.Save(bmp, TerrainMap.MapType.BITMAP)

            Dim opened As New TerrainMap(New Size(128, 128))
            opened.Load(bmp, TerrainMap.MapType.BITMAP)
            opened.Save(Path.Combine(folder, "frombmp.dat"), TerrainMap.MapType.DAT)
            ' The island's heights are multiples of 4 and come back unchanged; only the peak of
            ' 1021 is expected back as 1020.
            Dim expected = Level.Write(Path.Combine(folder, "expected.dat"), Function(x, y) If(x = 100 And y = 100, 1020, Level.Island(x, y)))
            Assert.Equal(Level.Heights(expected), Level.Heights(Path.Combine(folder, "frombmp.dat")))
        End Sub

        <Fact>
        Public Sub HeightMapIsGreyAQuarterOfTheHeightAndWhiteAbove1020()
            m.Load(Level.Write(Path.Combine(folder, "peak.dat"), AddressOf Level.Peak), TerrainMap.MapType.DAT)
            Dim heightMap = m.GenHeightMap()
            ' The height of 480 at (60, 70) gives grey 480 \ 4 = 120, and water at height 0 is
            ' black.
            Assert.Equal(Color.FromArgb(120, 120, 120).ToArgb(), heightMap.GetPixel(60, 70).ToArgb())
            Assert.Equal(Color.FromArgb(0, 0, 0).ToArgb(), heightMap.GetPixel(5, 5).ToArgb())
            Assert.Equal(Color.FromArgb(255, 255, 255).ToArgb(), heightMap.GetPixel(100, 100).ToArgb())
        End Sub

        <Fact>
        Public Sub LoadThrowsForAHeightAbove32767()
            ' Level.Write stores 40000 as an unsigned 16-bit value, and Load is expected to throw
            ' instead of reading it as a height.
            Assert.Throws(Of OverflowException)(Sub() m.Load(Level.Write(Path.Combine(folder, "high.dat"), Function(x, y) 40000), TerrainMap.MapType.DAT))
        End Sub
    End Class
End Namespace
