' Provides a window for moving one 128 by 128 terrain map between level data, CSV and bitmap
' files. A single TerrainMap instance, m, holds the heights. Open loads a file into it and shows
' its colour map in RenderBox, and Save writes it out in the chosen format. When the form first
' loads, it fills the view with random blue water. The file type comes from the chosen name's
' extension, and read or write errors are caught and shown in a message box.
Imports Populous

Public Class TerrainConverterForm
    ''' <summary>
    ''' Created once with the form and reused by every open and save, so a save always writes
    ''' whatever was last loaded into it.
    ''' </summary>
    Dim m As New TerrainMap(New Size(128, 128))

    Private Sub OpenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenToolStripMenuItem.Click
        Dim openFileDialog As New OpenFileDialog()

        openFileDialog.InitialDirectory = Populous.Populous.Info.InstallPath + "\levels\"
        openFileDialog.Filter = "Populous Levels (levl*.dat)|levl*.dat|CSV (levl*.csv)|levl*.csv|Bitmap (levl*.bmp)|levl*.bmp|All files (*.*)|*.*"
        openFileDialog.FilterIndex = 0
        openFileDialog.RestoreDirectory = True

        If openFileDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Try
                ' The extension is lower-cased before the test, so LEVL0.DAT and levl0.dat both
                ' take the DAT path. After each successful load the colour map is rebuilt so the
                ' view matches the new heights.
                If IO.Path.GetExtension(openFileDialog.FileName).ToLower.Contains(".dat") Then
                    m.Load(openFileDialog.FileName, TerrainMap.MapType.DAT)
                    RenderBox.Image = m.GenerateColorMap()
                    RenderBox.SizeMode = PictureBoxSizeMode.StretchImage

                ElseIf IO.Path.GetExtension(openFileDialog.FileName).ToLower.Contains(".bmp") Then
                    m.Load(openFileDialog.FileName, TerrainMap.MapType.BITMAP)
                    RenderBox.Image = m.GenerateColorMap()
                    RenderBox.SizeMode = PictureBoxSizeMode.StretchImage
                ElseIf IO.Path.GetExtension(openFileDialog.FileName).ToLower.Contains(".csv") Then
                    m.Load(openFileDialog.FileName, TerrainMap.MapType.CSV)
                    RenderBox.Image = m.GenerateColorMap()
                    RenderBox.SizeMode = PictureBoxSizeMode.StretchImage

                Else
                    MsgBox("Not Allow/Not Implemented")
                End If

            Catch ex As Exception
                MessageBox.Show("Cannot read file from disk. Original error: " & ex.Message)
            End Try

        End If
    End Sub

    Private Sub SaveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveToolStripMenuItem.Click
        Dim saveFileDialog As New SaveFileDialog()

        saveFileDialog.InitialDirectory = Populous.Populous.Info.InstallPath + "\levels\"
        saveFileDialog.Filter = "Populous Levels (levl*.dat)|levl*.dat|CSV (levl*.csv)|levl*.csv|Bitmap (levl*.bmp)|levl*.bmp|All files (*.*)|*.*"
        saveFileDialog.FilterIndex = 0
        ' With the overwrite prompt off, picking an existing file saves over it without asking.
        ' For DAT, the map's Save keeps that file's bytes past the heights.
        saveFileDialog.OverwritePrompt = False
        saveFileDialog.RestoreDirectory = True

        If saveFileDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Try
                ' This uses the same extension test as Open, so the format follows the typed name
                ' rather than the selected filter.
                If IO.Path.GetExtension(saveFileDialog.FileName).ToLower.Contains(".dat") Then
                    m.Save(saveFileDialog.FileName, TerrainMap.MapType.DAT)
                ElseIf IO.Path.GetExtension(saveFileDialog.FileName).ToLower.Contains(".bmp") Then
                    m.Save(saveFileDialog.FileName, TerrainMap.MapType.BITMAP)
                ElseIf IO.Path.GetExtension(saveFileDialog.FileName).ToLower.Contains(".csv") Then
                    m.Save(saveFileDialog.FileName, TerrainMap.MapType.CSV)
                Else
                    MsgBox("Not Allow/Not Implemented")
                End If

            Catch ex As Exception
                MessageBox.Show("Cannot save file to the disk. Original error: " & ex.Message)
            End Try
        End If
    End Sub


    Private Sub Img2Dat_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Before any file is opened, the view shows random blue noise of the map's size, the same
        ' water that GenerateColorMap draws under the land.
        RenderBox.Image = m.StadicWater()
        RenderBox.SizeMode = PictureBoxSizeMode.StretchImage
    End Sub

    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        Application.Exit()
    End Sub

    Private Sub AboutToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem1.Click
        MsgBox("Copyright (C) Dana Whitfield 2014" & vbCrLf & "http://terrain-tools.example")
    End Sub
End Class
