Namespace Global.Populous_Terrain_Converter
    Public Class TerrainConverterTests
        Private ReadOnly folder As String = Level.NewFolder()
        Private ReadOnly m As New TerrainMap(New Size(128, 128))

        <Fact>
        Public Sub OpenDatShowsLandOverWater()
            Assert.True(m.Load(Level.Write(Path.Combine(folder, "levl0001.dat"), AddressOf Level.Island), TerrainMap.MapType.Dat, False))
            Dim preview = m.GenerateColorMap(Nothing, False)
            Assert.Equal(Color.FromArgb(0, 255 - 480 \ 4, 0).ToArgb(), preview.GetPixel(60, 70).ToArgb())
            Assert.Equal(0, preview.GetPixel(5, 5).G)
            Assert.InRange(preview.GetPixel(5, 5).B, 100, 254)
        End Sub
    End Class
End Namespace
