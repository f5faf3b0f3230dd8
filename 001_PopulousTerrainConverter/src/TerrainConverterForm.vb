' Windows Forms front end that converts terrain maps between level .dat files, CSV and bitmaps,
' and shows a preview. Every handler works on the one shared TerrainMap in m. The open,
' delete-objects and batch handlers load into it, and the save handlers write it out. Render draws
' whatever m holds, choosing GenerateColorMap once a map has been loaded through the preview path
' and StadicWater before that. The toolbar combo box chooses which water texture Render passes in.
Imports System, System.IO
Imports Populous

Public Class TerrainConverterForm

    ''' <summary>
    ''' The single map instance reused by every load, save and render, so a batch run leaves the
    ''' last file it processed in here.
    ''' </summary>
    Private m As New TerrainMap(New Size(128, 128))
    ''' <summary>
    ''' Set only after a Load from the Open or delete-objects handlers returns without throwing;
    ''' Render reads it to pick between GenerateColorMap and StadicWater.
    ''' </summary>
    Private Map_loaded As Boolean = False

    Private Sub OpenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenToolStripMenuItem.Click
        Dim p As New OpenFileDialog
        p.InitialDirectory = Info.InstallPath & "\levels\"
        p.Filter = "Populous Levels (levl*.dat)|levl*.dat|CSV (levl*.csv)|levl*.csv|Bitmap (levl*.bmp)|levl*.bmp|All files (*.*)|*.*"
        p.FilterIndex = 0
        p.RestoreDirectory = True
        If p.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Try
                ' The extension is lowercased before the test, so "LEVL0.DAT" and "levl0.dat" take
                ' the same branch; anything else shows a message and leaves m unchanged.
                If System.IO.Path.GetExtension(p.FileName).ToLower.Contains(".dat") Then
                    m.Load(p.FileName, TerrainMap.MapType.Dat, False)
                    Map_loaded = True
                    ' Render runs only after Map_loaded is set, so it draws the loaded map and not
                    ' the StadicWater preview.
                    Render()
                    RenderBox.SizeMode = PictureBoxSizeMode.StretchImage
                ElseIf System.IO.Path.GetExtension(p.FileName).ToLower.Contains(".bmp") Then
                    m.Load(p.FileName, TerrainMap.MapType.BITMAP, False)
                    Map_loaded = True
                    Render()
                    RenderBox.SizeMode = PictureBoxSizeMode.StretchImage
                ElseIf System.IO.Path.GetExtension(p.FileName).ToLower.Contains(".csv") Then
                    m.Load(p.FileName, TerrainMap.MapType.CSV, False)
                    Map_loaded = True
                    Render()
                    RenderBox.SizeMode = PictureBoxSizeMode.StretchImage
                Else
                    MsgBox("Not Allow/Not Implemented")
                End If
            Catch ex As Exception
                Windows.Forms.MessageBox.Show("Cannot read file from disk. Original error: " & ex.Message)
            End Try
        End If
    End Sub

    Private Sub SaveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveToolStripMenuItem.Click
        Dim p As New SaveFileDialog
        p.InitialDirectory = Info.InstallPath & "\levels\"
        p.Filter = "Populous Levels (levl*.dat)|levl*.dat|CSV (levl*.csv)|levl*.csv|Bitmap (levl*.bmp)|levl*.bmp|All files (*.*)|*.*"
        p.FilterIndex = 0
        ' With the prompt off, choosing an existing file writes over it without asking.
        p.OverwritePrompt = False
        p.RestoreDirectory = True

        If p.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Try

                If System.IO.Path.GetExtension(p.FileName).ToLower.Contains(".dat") Then
                    ' Save format follows the chosen file's extension, not the filter index.
                    m.Save(p.FileName, TerrainMap.MapType.Dat, False, False)
                ElseIf System.IO.Path.GetExtension(p.FileName).ToLower.Contains(".bmp") Then
                    m.Save(p.FileName, TerrainMap.MapType.BITMAP, False, False)
                ElseIf System.IO.Path.GetExtension(p.FileName).ToLower.Contains(".csv") Then
                    m.Save(p.FileName, TerrainMap.MapType.CSV, False, False)
                Else
                    MsgBox("Not Allow/Not Implemented")
                End If
            Catch ex As Exception
                Windows.Forms.MessageBox.Show("Cannot save file to the disk. Original error: " & ex.Message)
            End Try
        End If
    End Sub

    Private Sub Img2Dat_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Always item 0, so the text compares in Render and the batch export treat it as "no
        ' texture" and pass Nothing.
        ToolStripComboBox1.Items.Add("Stadic Water")
        ' Setting the index raises SelectedIndexChanged, which calls Render while Map_loaded is
        ' still False.
        ToolStripComboBox1.SelectedIndex = 0

        ' The path is relative to the working directory. Only the top folder is searched, and the
        ' ".bmp" test is case-sensitive here, unlike the batch handlers.
        For Each fi As String In IO.Directory.GetFiles("textures/water")
            If (IO.Path.GetExtension(fi)) = ".bmp" Then ToolStripComboBox1.Items.Add(IO.Path.GetFileNameWithoutExtension(fi))
        Next

        RenderBox.Image = m.StadicWater(Nothing, False)
        RenderBox.SizeMode = PictureBoxSizeMode.StretchImage
    End Sub

    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        Windows.Forms.Application.Exit()
    End Sub

    Private Sub AboutToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem1.Click
        MsgBox("Copyright (C) Jane Doe 2014" & vbCrLf & "http://www.studio.example")
    End Sub

    Private Sub ToolStripComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged
        Call Render()
    End Sub

    Public Sub Render()
        ' A combo item other than the first is taken as a file name: for item "lava", the texture
        ' path is textures/water/lava.bmp.
        If ToolStripComboBox1.SelectedItem = "Stadic Water" Or ToolStripComboBox1.SelectedItem = Nothing Then
            If Map_loaded = True Then
                RenderBox.Image = m.GenerateColorMap(Nothing, False)
            Else
                RenderBox.Image = m.StadicWater(Nothing, False)
            End If
        Else
            If Map_loaded = True Then
                RenderBox.Image = m.GenerateColorMap(New Bitmap("textures/water/" & ToolStripComboBox1.SelectedItem.ToString & ".bmp"), False)
            Else
                RenderBox.Image = m.StadicWater(New Bitmap("textures/water/" & ToolStripComboBox1.SelectedItem.ToString & ".bmp"), False)
            End If
        End If
    End Sub

    Private Sub Level2Bitmap(sender As Object, e As EventArgs) Handles LevelsBitmapsToolStripMenuItem.Click
        Try
            Dim str_basepath = Nothing
            Dim str_outpath = Nothing
            ' Counts the two folder prompts: pass 0 fills str_basepath, pass 1 fills str_outpath,
            ' and the loop ends once it reaches 2.
            Dim io_test As Integer = 0

            'risky, if the user selects two of the same directories
            Do
                If io_test = 0 Then
                    MsgBox("Please Select a Populous Level Folder.")
                Else
                    MsgBox("Please Select a Export Folder.")
                End If

                Dim p As New FolderBrowserDialog
                p.ShowNewFolderButton = True

                If p.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    If io_test = 0 Then
                        str_basepath = p.SelectedPath
                    Else
                        str_outpath = p.SelectedPath
                    End If
                Else
                    ' Cancelling either prompt leaves before any file is read or written.
                    Exit Sub
                End If
                io_test = io_test + 1
            Loop Until io_test > 1

            ' Only files directly in the source folder are read. A file is exported only when Load
            ' returns True; others are passed over with no message.
            For Each fi As String In IO.Directory.GetFiles(str_basepath)
                If (IO.Path.GetExtension(fi)).ToLower = ".dat" Then
                    If m.Load(fi, TerrainMap.MapType.Dat, True) = True Then
                        If ToolStripComboBox1.SelectedItem = "Stadic Water" Or ToolStripComboBox1.SelectedItem = Nothing Then
                            ' The output keeps the input's base name: levl3.dat becomes levl3.bmp
                            ' in the export folder.
                            m.GenerateColorMap(Nothing, True).Save(str_outpath & "/" & IO.Path.GetFileNameWithoutExtension(fi) & ".bmp")
                        Else
                            ' The water texture is reloaded from disk for every level; the True
                            ' argument is the Bitmap constructor's colour-management flag.
                            m.GenerateColorMap(New Bitmap("textures/water/" & ToolStripComboBox1.SelectedItem.ToString & ".bmp", True), False).Save(str_outpath & "/" & IO.Path.GetFileNameWithoutExtension(fi) & ".bmp")
                        End If
                    End If
                End If
            Next

            MsgBox("Process Completed Succesfully!")
        Catch ex As Exception
            MsgBox("Error processing file: " & ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    Private Sub Bitmaps2Level(sender As Object, e As EventArgs) Handles BitmapsLevelsToolStripMenuItem.Click
        Try
            Dim str_basepath = Nothing
            Dim str_outpath = Nothing
            Dim io_test As Integer = 0

            'risky, if the user selects two of the same directories
            Do
                If io_test = 0 Then
                    MsgBox("Please Select a Populous bitmap Folder.")
                Else
                    MsgBox("Please Select a Export Folder.")
                End If

                Dim p As New FolderBrowserDialog
                p.ShowNewFolderButton = True

                If p.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    If io_test = 0 Then
                        str_basepath = p.SelectedPath
                    Else
                        str_outpath = p.SelectedPath
                    End If
                Else
                    Exit Sub
                End If
                io_test = io_test + 1
            Loop Until io_test > 1

            For Each fi As String In IO.Directory.GetFiles(str_basepath)
                If (IO.Path.GetExtension(fi)).ToLower = ".bmp" Then
                    ' Each bitmap that loads is written at once as a same-named .dat in the export
                    ' folder. Map_loaded and the preview are not updated.
                    If m.Load(fi, TerrainMap.MapType.BITMAP, True) = True Then
                        m.Save(str_outpath & "/" & IO.Path.GetFileNameWithoutExtension(fi) & ".dat", TerrainMap.MapType.Dat, True, False)
                    End If
                End If
            Next

            MsgBox("Process Completed Succesfully!")
        Catch ex As Exception
            MsgBox("Error processing file: " & ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    Private Sub DeleteAllObjectsOnMapToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteAllObjectsOnMapToolStripMenuItem.Click
        Dim p As New OpenFileDialog
        p.InitialDirectory = Info.InstallPath & "\levels\"
        p.Filter = "Populous Levels (levl*.dat)|levl*.dat|All files (*.*)|*.*"
        p.FilterIndex = 0
        p.RestoreDirectory = True
        If p.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Try
                If System.IO.Path.GetExtension(p.FileName).ToLower.Contains(".dat") Then
                    ' The question comes before any load, so answering No leaves m and the file
                    ' untouched.
                    If MsgBox("Are you sure yo want to delete ALL objects on this map?", vbYesNo) = vbYes Then
                        m.Load(p.FileName, TerrainMap.MapType.Dat, False)
                        ' Writes back to the file it was read from. The fourth argument is True
                        ' here and False in every other Save call, which is the only difference
                        ' from a normal save.
                        m.Save(p.FileName, TerrainMap.MapType.Dat, False, True)
                        ' Flag and preview are updated only after both the load and the save
                        ' finished without an exception.
                        Map_loaded = True
                        Render()
                        RenderBox.SizeMode = PictureBoxSizeMode.StretchImage
                        MsgBox("Map Loaded & Objects Deleted!")
                    Else
                        MsgBox("Map not loaded, deletion did not occur")
                    End If
                Else
                    MsgBox("Not Allow/Not Implemented")
                End If
            Catch ex As Exception
                Windows.Forms.MessageBox.Show("Cannot read file from disk. Original error: " & ex.Message)
            End Try
        End If
    End Sub
End Class
