Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Populous_Image_2_DAT.TerrainConverterForm
        End Sub
    End Class
End Namespace
