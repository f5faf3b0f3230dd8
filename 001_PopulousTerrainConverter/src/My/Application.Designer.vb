Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Populous_Terrain_Converter.TerrainConverterForm
        End Sub
    End Class
End Namespace
