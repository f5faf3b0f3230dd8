' Holds a terrain height map as a flat array of points and converts it between a binary level
' file, CSV text and a colour bitmap. Load and Save pick the format from MapType. LoadBitMap2Level
' and GenerateColorMap handle the bitmap side as a matched pair of encodings. The size is kept in
' a shared field set by the constructor, so every instance uses the size last passed to New.
Imports FastRandom

Public Class TerrainMap

    Public Structure Points
        Public ID As Integer, X As Integer, Y As Integer, Z As Short
    End Structure
    Public Structure NoAccessBlocks
        Public ID As Integer, X As Integer, Y As Integer, disabled As Integer
    End Structure
    Public Structure Objects
        Public ID As Integer, X As Integer, Y As Integer, Z As Short
    End Structure
    Public Structure SunLightBlocks
        Public ID As Integer, X As Integer, Y As Integer
    End Structure
    Public Structure SavePlayerInfo
        Public ID As Integer, X As Integer, Y As Integer, tribe As Populous.Populous.tribe
    End Structure

    ''' <summary>
    ''' Shared across all instances, so constructing another TerrainMap changes the size every
    ''' existing one uses for drawing, loading and saving.
    ''' </summary>
    Private Shared MapSize As Size
    Public heights As Points()
    Public NoAccess As NoAccessBlocks()
    Public SunLight As SunLightBlocks()
    Public SavePlayer As SavePlayerInfo()
    Public Obj As Objects()

    Enum MapType
        DAT
        XML
        CSV
        BITMAP
    End Enum

    Sub New(SelectedSize As Size)
        MapSize = SelectedSize
        ' One point per cell, so 128 by 128 gives indices 0 to 16383. The points hold X, Y and Z
        ' of zero until a load fills them.
        ReDim heights(MapSize.Width * MapSize.Height - 1)
    End Sub

    Public Function GenHeightMap() As Bitmap

        Dim HeightMapBitmap As New Bitmap(MapSize.Width, MapSize.Height)

        For Each point In heights
            ' Division here is floating point, so Z up to 1020 becomes a grey of Z / 4 (for
            ' example 800 gives 200), and anything above 1020 is clipped to white.
            If point.Z / 4 > 255 Then
                HeightMapBitmap.SetPixel(point.X, point.Y, Color.FromArgb(255, 255, 255))
            Else
                HeightMapBitmap.SetPixel(point.X, point.Y, Color.FromArgb(point.Z / 4, point.Z / 4, point.Z / 4))
            End If
        Next

        Return HeightMapBitmap
    End Function

    Function StadicWater() As Bitmap
        Dim watermap As New Bitmap(MapSize.Width, MapSize.Height)
        ' Next(100, 255) keeps every pixel's blue nonzero, which is what LoadBitMap2Level tests to
        ' read a pixel as water.
        Dim watercolor As New FastRandom.FastRandom
        For x As Integer = 0 To MapSize.Width - 1
            For y As Integer = 0 To MapSize.Height - 1
                watermap.SetPixel(x, y, Color.FromArgb(0, 0, watercolor.Next(100, 255)))
            Next
        Next
        Return watermap
    End Function

    ''' <summary>
    ''' Water is random blue with no green. Land (Z above 0) is green 255 - Z \ 4, so Z = 400 gives
    ''' 155, and Z of 1020 or more gives green 1. LoadBitMap2Level reads this encoding back, so
    ''' change both together.
    ''' </summary>
    Public Function GenerateColorMap() As Bitmap

        Dim ColorMap As New Bitmap(MapSize.Width, MapSize.Height)
        Dim watercolor As New FastRandom.FastRandom
        For x As Integer = 0 To MapSize.Width - 1
            For y As Integer = 0 To MapSize.Height - 1
                ColorMap.SetPixel(x, y, Color.FromArgb(0, 0, watercolor.Next(100, 255)))
            Next
        Next


        For Each point In heights
            If point.Z > 0 Then
                If point.Z \ 4 >= 255 Then
                    ColorMap.SetPixel(point.X, point.Y, Color.FromArgb(0, 1, 0))
                Else
                    ColorMap.SetPixel(point.X, point.Y, Color.FromArgb(0, 255 - point.Z \ 4, 0))
                End If
            End If
        Next

        Return ColorMap


    End Function

    Public Sub LoadBitMap2Level(bitmap As Bitmap)

        Dim cPlace As Integer = 0
        Dim cX As Integer, cY As Integer
        ' X is walked in the outer loop and Y in the inner one, so cell (2, 5) on a 128-high map
        ' lands at index 2 * 128 + 5 = 261. The bitmap must be at least MapSize in both
        ' directions, or GetPixel throws.
        For cX = 0 To MapSize.Width - 1
            For cY = 0 To MapSize.Height - 1
                heights(cPlace).X = cX
                heights(cPlace).Y = cY
                ' Blue is tested first, so any pixel with blue is water at Z = 0 even if it also
                ' has green. Green 1 is the clipped top value, green 155 gives (255 - 155) * 4 =
                ' 400, and a black pixel is also read as Z = 0.
                If bitmap.GetPixel(cX, cY).B > 0 Then
                    heights(cPlace).Z = 0
                ElseIf bitmap.GetPixel(cX, cY).G > 0 Then
                    If bitmap.GetPixel(cX, cY).G = 1 Then
                        heights(cPlace).Z = 1020
                    Else
                        heights(cPlace).Z = (255 - bitmap.GetPixel(cX, cY).G) * 4
                    End If
                Else
                    heights(cPlace).Z = 0
                End If
                cPlace += 1
            Next
        Next

    End Sub

    Public Sub Load(filepath As String, filetypep As MapType)
        If filetypep = MapType.DAT Then
            Using reader = New IO.BinaryReader(IO.File.Open(filepath, IO.FileMode.Open))
                Dim x, y, pos As Integer
                Dim z As Short
                pos = 0
                ' Reads Width times Height unsigned 16-bit little-endian values from the start of
                ' the file, which is 32768 bytes for 128 by 128, and ignores anything after them.
                ' X is in the outer loop, matching the order Save writes.
                For x = 0 To MapSize.Height - 1
                    For y = 0 To MapSize.Width - 1
                        z = reader.ReadUInt16
                        If pos > 0 Then heights(pos).ID = pos + 1
                        heights(pos).X = x
                        heights(pos).Y = y
                        heights(pos).Z = z
                        pos += 1
                    Next
                Next
            End Using
        ElseIf filetypep = MapType.CSV Then


            Dim lines As String() = My.Computer.FileSystem.ReadAllText(filepath).Split(vbCrLf)
            Dim line As String

            Dim i As Integer = 0
            ' Index 0 to heights.Length covers the header plus one line per point. The header
            ' takes index 0, so file line n fills heights(n - 1).
            Do Until i > heights.Length
                ' Removes any line feed the split leaves on a line. The file needs at least
                ' heights.Length + 1 lines, each value line needs three comma-separated fields,
                ' and each field is converted to a number as it is stored.
                line = lines(i).Replace(vbLf, Nothing)

                If line <> "X,Y,Z" Then
                    heights(i - 1).X = line.Split(",")(0)
                    heights(i - 1).Y = line.Split(",")(1)
                    heights(i - 1).Z = line.Split(",")(2)
                End If
                i += 1
            Loop

        ElseIf filetypep = MapType.BITMAP Then
            Using bmp As New Bitmap(filepath)
                LoadBitMap2Level(bmp)
            End Using
        End If
    End Sub

    Public Sub Save(filepath As String, filetypep As MapType)
        If filetypep = MapType.DAT Then
            Dim DatExisted As Boolean = My.Computer.FileSystem.FileExists(filepath)
            If DatExisted = False Then IO.File.Create(filepath).Dispose()

            ' FileMode.Open does not truncate, so an existing file keeps every byte after the
            ' heights and only the leading values are replaced.
            Using writer As New IO.BinaryWriter(IO.File.Open(filepath, IO.FileMode.Open))

                Dim cX As Integer, cY As Integer, p As Integer
                For cX = 0 To MapSize.Width - 1
                    For cY = 0 To MapSize.Height - 1
                        ' Scans all points for the one at (cX, cY) and writes its Z as two bytes.
                        ' A cell with no matching point writes nothing, which shifts every later
                        ' value.
                        For p = 0 To heights.Length - 1
                            If heights(p).X = cX And heights(p).Y = cY Then
                                writer.Write(heights(p).Z)
                                Exit For
                            End If
                        Next

                    Next
                Next

                ' A new file is padded with four-byte zeros until each target offset is reached. A
                ' loop can pass its target by up to three bytes, and one whose target is already
                ' behind the position writes nothing. For 128 by 128 the file ends at &H2EE88
                ' bytes.
                If DatExisted = False Then
                    Do Until writer.BaseStream.Position >= &HFFFF
                        writer.Write(CInt(0))
                    Loop

                    Do Until writer.BaseStream.Position >= &H1403F
                        writer.Write(CInt(0))
                    Loop

                    Do Until writer.BaseStream.Position >= &H13FFF
                        writer.Write(CInt(0))
                    Loop

                    Do Until writer.BaseStream.Position >= &H14042
                        writer.Write(CInt(0))
                    Loop

                    Do Until writer.BaseStream.Position >= &H2EDF2
                        writer.Write(CInt(0))
                    Loop

                    Do Until writer.BaseStream.Position >= &H2EE88
                        writer.Write(CInt(0))
                    Loop
                End If

            End Using
        ElseIf filetypep = MapType.CSV Then


            Dim data As Object = Nothing
            ' The header comes first, then one X,Y,Z line per point in array order, which is the
            ' layout Load's CSV branch reads back. The False argument replaces any existing file.
            data += "X,Y,Z" & vbCrLf
            For Each point In heights
                data += CStr(point.X) + "," + CStr(point.Y) + "," + CStr(point.Z) + vbCrLf
            Next
            My.Computer.FileSystem.WriteAllText(filepath, data, False)

        ElseIf filetypep = MapType.BITMAP Then
            ' The water pixels are random, so the image differs on each save. Reloading it still
            ' gives the same heights, because LoadBitMap2Level reads any blue as Z = 0.
            GenerateColorMap.Save(filepath)
        End If
    End Sub
End Class
