Namespace Global.Populous_Terrain_Converter
    Public Class TerrainConverterTests
        Private ReadOnly folder As String = Level.NewFolder()
        Private ReadOnly m As New TerrainMap(New Size(128, 128))

        Private Function Island() As String
            ' The 32768 bytes of heights are followed by 100 bytes of 7, so the tests can see
            ' whether a Save keeps those bytes or zeroes them.
            Return Level.Write(Path.Combine(folder, "levl0001.dat"), AddressOf Level.Island, 100)
        End Function

        <Fact>
        Public Sub OpenDatShowsLandOverWater()
            ' Load and Save here return a Boolean, True on success; the last test shows Load
            ' returning False instead of throwing.
            Assert.True(m.Load(Island(), TerrainMap.MapType.Dat, False))
            Dim preview = m.GenerateColorMap(Nothing, False)
            Level.AssertLandOverRandomWater(preview)
        End Sub

        <Fact>
        Public Sub SaveDatFillsANewLevelAndKeepsTheRestOfAnExistingOne()
            Dim source = Island()
            m.Load(source, TerrainMap.MapType.Dat, False)
            Dim created = Path.Combine(folder, "levl0002.dat")
            Dim existing = Level.Write(Path.Combine(folder, "levl0003.dat"), Function(x, y) 0, 100)

            ' Both Saves pass False as the last argument: the new file is padded with zeros to
            ' 192137 bytes, and the existing file keeps its 7s.
            Assert.True(m.Save(created, TerrainMap.MapType.Dat, False, False))
            Assert.True(m.Save(existing, TerrainMap.MapType.Dat, False, False))

            Level.AssertFilledAndKept(source, created, 192137, existing)
        End Sub

        <Fact>
        Public Sub DeleteAllObjectsKeepsTheHeightsAndZeroesTheRest()
            Dim levelFile = Island()
            Dim before = Level.Heights(levelFile)
            m.Load(levelFile, TerrainMap.MapType.Dat, False)
            ' Saving over the loaded file with the last argument True keeps the 32768 height
            ' bytes, zeroes every byte after them and makes the file 192137 bytes long.
            m.Save(levelFile, TerrainMap.MapType.Dat, False, True)

            Assert.Equal(192137, New FileInfo(levelFile).Length)
            Assert.Equal(before, Level.Heights(levelFile))
            Assert.All(File.ReadAllBytes(levelFile).Skip(32768), Sub(b) Assert.Equal(0, b))
        End Sub

        <Fact>
        Public Sub CsvSavedIsOpenedAgain()
            Dim csv = Path.Combine(folder, "levl0001.csv")
            ' Ramp's heights are all distinct, from 1 at (0, 0) up to 16384, so any misplaced or
            ' lost CSV value shows in the compared bytes.
            Dim source = Level.Write(Path.Combine(folder, "ramp.dat"), AddressOf Level.Ramp)
            m.Load(source, TerrainMap.MapType.Dat, False)
            Assert.True(m.Save(csv, TerrainMap.MapType.CSV, False, False))

            Dim opened As New TerrainMap(New Size(128, 128))
            Assert.True(opened.Load(csv, TerrainMap.MapType.CSV, False))
            opened.Save(Path.Combine(folder, "fromcsv.dat"), TerrainMap.MapType.Dat, False, False)
            Assert.Equal(Level.Heights(source), Level.Heights(Path.Combine(folder, "fromcsv.dat")))
        End Sub

        ' The calls that Tools > Mass Generate makes: Levels -> Bitmaps, then Bitmaps -> Levels.
        <Fact>
        Public Sub MassGenerateTurnsALevelIntoABitmapAndBack()
            Dim bmp = Path.Combine(folder, "levl0001.bmp")
            Dim back = Path.Combine(folder, "back.dat")
            Dim source = Island()
            ' Each island height is 400 + 4 * n and water is 0, so each survives the bitmap's
            ' quarter scale, and the round trip can demand exact bytes.
            Assert.True(m.Load(source, TerrainMap.MapType.Dat, True))
            m.GenerateColorMap(Nothing, True).Save(bmp)

            Assert.True(m.Load(bmp, TerrainMap.MapType.BITMAP, True))
            m.Save(back, TerrainMap.MapType.Dat, True, False)
            Assert.Equal(Level.Heights(source), Level.Heights(back))
        End Sub

        <Fact>
        Public Sub WaterTextureLiesUnderTheLand()
            Dim texture As New Bitmap(128, 128)
            Using g = Graphics.FromImage(texture)
                g.Clear(Color.FromArgb(0, 0, 200))
            End Using
            ' With no level loaded, StadicWater gives back the texture's own colour at a water
            ' cell.
            Assert.Equal(texture.GetPixel(5, 5), m.StadicWater(texture, False).GetPixel(5, 5))

            m.Load(Island(), TerrainMap.MapType.Dat, False)
            Dim preview = m.GenerateColorMap(texture, False)
            ' Water cells take the texture's blue of 200 instead of random blue, while land keeps
            ' its green of 135 at (60, 70).
            Assert.Equal(Color.FromArgb(0, 0, 200).ToArgb(), preview.GetPixel(5, 5).ToArgb())
            Assert.Equal(Color.FromArgb(0, 255 - 480 \ 4, 0).ToArgb(), preview.GetPixel(60, 70).ToArgb())
        End Sub

        <Fact>
        Public Sub BitmapReadsBlueAsWaterAndGreenAsHeight()
            m.Load(Level.Write(Path.Combine(folder, "peak.dat"), AddressOf Level.Peak), TerrainMap.MapType.Dat, False)
            Dim picture = m.GenerateColorMap(Nothing, False)
            ' 255 - 1021 \ 4 is 0, yet the peak is expected as green 1; below, green 1 reads back
            ' as 1020 while black reads back as 0.
            Assert.Equal(1, picture.GetPixel(100, 100).G)
            picture.SetPixel(1, 1, Color.FromArgb(0, 155, 50))
            picture.SetPixel(2, 2, Color.FromArgb(0, 155, 0))
            picture.SetPixel(3, 3, Color.FromArgb(0, 0, 0))
            picture.Save(Path.Combine(folder, "drawn.bmp"))

            m.Load(Path.Combine(folder, "drawn.bmp"), TerrainMap.MapType.BITMAP, False)
            ' Cells are indexed x * 128 + y. Green 155 with blue 50 counts as water, height 0,
            ' while the same green with no blue gives (255 - 155) * 4 = 400.
            Assert.Equal(1020S, m.heights(100 * 128 + 100).Z)
            Assert.Equal(0S, m.heights(1 * 128 + 1).Z)
            Assert.Equal(400S, m.heights(2 * 128 + 2).Z)
            Assert.Equal(0S, m.heights(3 * 128 + 3).Z)
        End Sub

        <Fact>
        Public Sub LoadReturnsFalseForAHeightAbove32767OrAMissingFile()
            ' 40000 fits Level.Write's unsigned 16 bits but lies above 32767, and missing.dat is
            ' never written; both loads return False.
            Assert.False(m.Load(Level.Write(Path.Combine(folder, "high.dat"), Function(x, y) 40000), TerrainMap.MapType.Dat, True))
            Assert.False(m.Load(Path.Combine(folder, "missing.dat"), TerrainMap.MapType.Dat, True))
        End Sub
    End Class
End Namespace
