' Keeps a terrain height grid in memory and converts it between a binary .dat layout, a CSV text
' list and a color bitmap. The constructor sizes the height array from a map size held in a shared
' field, so every routine works against the size set by the latest construction. Load fills the
' heights from one format and Save writes them out in another. The bitmap path encodes land height
' as a shade of green over blue water, through GenerateColorMap when saving and LoadBitMap2Level
' when loading. Each public routine catches its own exceptions, shows a message box unless
' ignore_errors is set, and returns Nothing or False on failure.
Imports System.IO
Imports Populous
Imports FastRandom

Public Class TerrainMap
    Public Enum MapType
        Dat
        CSV
        BITMAP
    End Enum
    ''' <summary>
    ''' Shared, so constructing another TerrainMap changes the bounds used by every existing
    ''' instance, while their heights arrays keep their old length.
    ''' </summary>
    Private Shared MapSize As Size
    ''' <summary>
    ''' One grid cell: X and Y are its coordinates and Z its height; ID is set only by the .dat
    ''' loader.
    ''' </summary>
    Structure Points
        Public ID As Integer
        Public X As Integer
        Public Y As Integer
        Public Z As Short
    End Structure
    Public Classic_Water
    'Basically I'm not reading many informations from te file. This informations will be "reserved" for future uses ^^
    Structure NoAccessBlocks
        Public ID As Integer
        Public X As Integer
        Public Y As Integer
        Public disabled As Integer
    End Structure
    Structure SunLightBlocks
        Public ID As Integer
        Public X As Integer
        Public Y As Integer
    End Structure
    Structure SavePlayerInfo
        Public ID As Integer
        Public X As Integer
        Public Y As Integer
        Public tribe As Populous.Populous.tribe
    End Structure
    Structure Objects
        Public ID As Integer
        Public X As Integer
        Public Y As Integer
        Public Z As Short
    End Structure

    ''' <summary>
    ''' Save, GenerateColorMap and the .dat writer locate cells by X and Y rather than by index, so
    ''' array order matters only for CSV, which writes and reads points in array order.
    ''' </summary>
    Public heights() As Points
    Public NoAccess() As NoAccessBlocks

    Public SunLight() As SunLightBlocks

    Public SavePlayer() As SavePlayerInfo

    Public Obj() As Objects

    ''' <summary>
    ''' Until a Load call runs, every point is X = 0, Y = 0, Z = 0.
    ''' </summary>
    Sub New(SelectedSize As Size)
        MapSize = SelectedSize
        ReDim heights(MapSize.Width * MapSize.Height - 1)
    End Sub

    ''' <summary>
    ''' With img given, returns a copy of it; otherwise the random blue pixels have zero red and
    ''' green, so LoadBitMap2Level reads every pixel as height 0.
    ''' </summary>
    Public Function StadicWater(Optional img As Bitmap = Nothing, Optional ignore_errors As Boolean = False) As Bitmap
        Try
            If IsNothing(img) Then
                Dim bmp As New Bitmap(MapSize.Width, MapSize.Height)
                Dim r As New FastRandom.FastRandom
                For i = 0 To MapSize.Width - 1
                    For c = 0 To MapSize.Height - 1
                        bmp.SetPixel(i, c, Color.FromArgb(0, 0, r.Next(100, 255)))
                    Next
                Next
                Return bmp
            Else
                Return New Bitmap(img)
            End If
        Catch ex As Exception
            If Not ignore_errors Then
                MsgBox("Error processing file: " & ex.Message & vbCrLf & ex.StackTrace)
            End If
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Starts from water (random blue or a copy of img) and paints each point with positive height
    ''' pure green, darker for higher ground; points with Z of 0 or less keep the background.
    ''' </summary>
    Public Function GenerateColorMap(Optional img As Bitmap = Nothing, Optional ignore_errors As Boolean = False) As Bitmap
        Try
            Dim retB As New Bitmap(MapSize.Width, MapSize.Height)
            Dim r As New FastRandom.FastRandom
            If IsNothing(img) Then
                For i = 0 To MapSize.Width - 1
                    For c = 0 To MapSize.Height - 1
                        retB.SetPixel(i, c, Color.FromArgb(0, 0, r.Next(100, 255)))
                    Next
                Next
            Else
                retB = New Bitmap(img)
            End If
            For Each p As Points In heights
                If p.Z > 0 Then
                    ' Heights of 1020 and above would push green to zero or below, so they are all
                    ' drawn as green 1.
                    If p.Z \ 4 >= 255 Then
                        retB.SetPixel(p.X, p.Y, Color.FromArgb(0, 1, 0))
                    Else
                        ' Example: Z = 400 gives 400 \ 4 = 100 and green 155, while Z = 1 to 3
                        ' gives green 255, which reads back as 0.
                        retB.SetPixel(p.X, p.Y, Color.FromArgb(0, (255 - (p.Z \ 4)), 0))
                    End If
                End If
            Next
            Return retB
        Catch ex As Exception
            If Not ignore_errors Then
                MsgBox("Error processing file: " & ex.Message & vbCrLf & ex.StackTrace)
            End If
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Any blue pixel becomes height 0, a green G becomes (255 - G) * 4, and black also becomes 0.
    ''' A bitmap smaller than MapSize throws partway, leaving the points already visited updated.
    ''' </summary>
    Public Sub LoadBitMap2Level(bitmap As Bitmap, Optional ignore_errors As Boolean = False)
        Try
            Dim counter As Integer = 0
            For i = 0 To MapSize.Width - 1
                For c = 0 To MapSize.Height - 1
                    heights(counter).X = i
                    heights(counter).Y = c
                    If bitmap.GetPixel(i, c).B > 0 Then
                        heights(counter).Z = 0
                    Else
                        If bitmap.GetPixel(i, c).G > 0 Then
                            ' Green 1 is the marker GenerateColorMap uses for heights of 1020 or
                            ' more. It reads back as 1020, so the original height is not restored.
                            If bitmap.GetPixel(i, c).G = 1 Then
                                heights(counter).Z = 1020
                            Else
                                ' Example: G = 155 gives 100 * 4 = 400; the lowest two bits are
                                ' lost on a round trip, so 403 comes back as 400.
                                heights(counter).Z = (255 - bitmap.GetPixel(i, c).G) * 4
                            End If
                        Else
                            heights(counter).Z = 0
                        End If
                    End If
                    counter += 1
                Next
            Next
        Catch ex As Exception
            If Not ignore_errors Then
                MsgBox("Error processing file: " & ex.Message & vbCrLf & ex.StackTrace)
            End If
        End Try
    End Sub

    Public Function Load(filepath As String, filetypep As MapType, Optional ignore_errors As Boolean = False)
        Try
            If filetypep = MapType.Dat Then
                ' Reads Width*Height consecutive little-endian 2-byte values; a shorter file
                ' throws at end of stream and Load returns False, and bytes past the grid are
                ' ignored.
                Using reader As BinaryReader = New BinaryReader(IO.File.Open(filepath, IO.FileMode.Open))
                    Dim counter As Integer = 0
                    ' The outer loop runs over Height and sets X, the inner over Width and sets Y;
                    ' for square maps this is the same order Save writes.
                    For i = 0 To MapSize.Height - 1
                        For c = 0 To MapSize.Width - 1
                            Dim h As Short = reader.ReadUInt16
                            If counter > 0 Then
                                heights(counter).ID = counter + 1
                            End If
                            heights(counter).X = i
                            heights(counter).Y = c
                            heights(counter).Z = h
                            counter += 1
                        Next
                    Next
                End Using
            ElseIf filetypep = MapType.CSV Then
                ' Splitting on CR and then stripping LF handles the CRLF line endings Save writes.
                Dim lines = My.Computer.FileSystem.ReadAllText(filepath).Split(ControlChars.Cr)
                ' This reads a header plus one row per point. Line l goes to heights(l - 1), the
                ' order in which Save writes them.
                For l = 0 To heights.Length
                    Dim line = lines(l).Replace(vbLf, Nothing)
                    ' The first line must be this header, because any other text at l = 0 would
                    ' index heights(-1) and fail; the file also needs heights.Length rows after
                    ' it, and any extra rows are ignored.
                    If Not line = "X,Y,Z" Then
                        heights(l - 1).X = line.Split(",")(0)
                        heights(l - 1).Y = line.Split(",")(1)
                        heights(l - 1).Z = line.Split(",")(2)
                    End If
                Next
            ElseIf filetypep = MapType.BITMAP Then
                ' LoadBitMap2Level is called with its default ignore_errors, so its errors show a
                ' message there and Load still returns True.
                Using bmp As New Bitmap(filepath)
                    LoadBitMap2Level(bmp)
                End Using
            End If
            Return True
        Catch ex As Exception
            If Not ignore_errors Then
                MsgBox("Error loading file: " & ex.Message & vbCrLf & ex.StackTrace)
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' An existing .dat is opened without truncation and overwritten from the start, so bytes
    ''' beyond the grid survive unless deleteobjects is set.
    ''' </summary>
    Public Function Save(filepath As String, filetypep As MapType, Optional ignore_errors As Boolean = False, Optional deleteobjects As Boolean = False)
        Try
            If filetypep = MapType.Dat Then
                Dim DatExisted As Boolean = True
                If Not My.Computer.FileSystem.FileExists(filepath) Then
                    DatExisted = False
                    IO.File.Create(filepath).Dispose()
                End If
                Using writer As BinaryWriter = New BinaryWriter(IO.File.Open(filepath, IO.FileMode.Open))
                    For i = 0 To MapSize.Width - 1
                        For c = 0 To MapSize.Height - 1
                            ' Each cell scans every point, so a 128 by 128 map makes 16384 scans
                            ' of 16384 points. Exit For keeps the first match, and a cell with no
                            ' match writes nothing, which shifts all later values.
                            For p As Integer = 0 To heights.Length - 1
                                If heights(p).X = i And heights(p).Y = c Then
                                    writer.Write(heights(p).Z)
                                    Exit For
                                End If
                            Next
                        Next
                    Next
                    ' Pads with zero bytes from the current position through each fixed offset and
                    ' then writes one more byte. A file that held only the grid therefore ends at
                    ' 192137 bytes, and an existing file has this region overwritten with zeros.
                    If Not DatExisted Or deleteobjects Then
                        While writer.BaseStream.Position <= 65535
                            writer.Write(CByte(0))
                        End While
                        While writer.BaseStream.Position < 81919
                            writer.Write(CByte(0))
                        End While
                        While writer.BaseStream.Position < 81983
                            writer.Write(CByte(0))
                        End While
                        While writer.BaseStream.Position < 81986
                            writer.Write(CByte(0))
                        End While
                        While writer.BaseStream.Position < 191986
                            writer.Write(CByte(0))
                        End While
                        While writer.BaseStream.Position < 192136
                            writer.Write(CByte(0))
                        End While
                        writer.Write(CByte(0))
                    End If
                End Using
            ElseIf filetypep = MapType.CSV Then
                ' data starts as Nothing, and += with a String turns it into string concatenation.
                Dim data = Nothing
                data += "X,Y,Z" & vbCrLf
                For Each point As Points In heights
                    data += point.X & "," & point.Y & "," & point.Z & vbCrLf
                Next
                My.Computer.FileSystem.WriteAllText(filepath, data, False)
            ElseIf filetypep = MapType.BITMAP Then
                ' No img is passed, so the background is freshly randomized water; a Nothing
                ' result makes Save throw and return False.
                GenerateColorMap().Save(filepath)
            End If
            Return True
        Catch ex As Exception
            If Not ignore_errors Then
                MsgBox("Error saving file: " & ex.Message & vbCrLf & ex.StackTrace)
            End If
            Return False
        End Try
    End Function

End Class
