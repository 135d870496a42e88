' Renders each character of a font through System.Drawing into a thresholded grid of on/off
' pixels. It saves the set as BASCOM Data statements or as a packed binary file, and reads the
' Data form back in. UpdateFontData first finds the vertical ink band shared by the whole charset
' with GetMaxHeight, then GetCharData cuts every glyph to its inked columns and that band.
' UpdateChar repeats this for one glyph and relies on the fonts, YStart and _Height left by
' UpdateFontData. On save each grid is packed by CompressToByteArray into bytes of eight rows and
' optionally run-length coded by RLEEncode; OpenFromFile parses Data values through
' GetNextDataByteFromFile and undoes both steps with RLEDecode and ConvertFromByteArray.
Option Explicit On

Imports System.IO

''' <summary>
''' FontName, Size, Style, Charset, Spacing and Threshold are plain fields that take effect only
''' when UpdateFontData runs again; changing them alone leaves Chars and Height as they were.
''' </summary>
Public Class ProportionalFont

    Public Style As System.Drawing.FontStyle
    Public Size As Single
    Public FontName As String
    ''' <summary>
    ''' Copy of the font with underline removed, used to find where a glyph's ink lies so the
    ''' underline does not count toward its width; DrawFont keeps the full style and supplies the
    ''' stored pixels.
    ''' </summary>
    Private MeasureFont As System.Drawing.Font
    Private DrawFont As System.Drawing.Font
    Public Spacing As Integer
    Public Charset As String 'All the characters that are in this font
    ''' <summary>
    ''' One entry per Charset character in the same order, rebuilt from scratch by UpdateFontData.
    ''' </summary>
    Public Chars As List(Of CharData)
    ''' <summary>
    ''' Default cut-off for IsPixelSet; each CharData copies it on rebuild and may hold its own
    ''' value afterwards, which SaveToFile notes per character when it differs.
    ''' </summary>
    Public Threshold As Byte
    ''' <summary>
    ''' Rows per glyph, set by GetMaxHeight in UpdateFontData or taken from a loaded file; it is the
    ''' second dimension of every PixelData grid.
    ''' </summary>
    Private _Height As UInteger
    Private YStart As Integer 'used for calculating maximum character height

    ''' <summary>
    ''' Per-glyph data: the pixel grid, its width, the cut-off used to draw it and the two encoded
    ''' byte forms filled in by SaveToFile.
    ''' </summary>
    Public Class CharData
        Private _Threshold As Byte
        ''' <summary>
        ''' Indexed (column, row); the first upper bound is Width - 1 and the second Height - 1.
        ''' </summary>
        Public PixelData(,) As Boolean
        Private _Width As UInteger
        Public Character As Char
        Public ByteData() As Byte
        Public RLEByteData() As Byte 'RLE encoded ByteData, set when the font is saved

        Public Property Threshold As Byte
            Get
                Return _Threshold
            End Get
            Set(ByVal value As Byte)
                If value <> _Threshold Then
                    _Threshold = value
                End If
            End Set
        End Property

        Public Property Width As UInteger
            Get
                Return _Width
            End Get
            Set(ByVal value As UInteger)
                If value = 0 Then Exit Property 'width can NEVER be 0

                ' When a grid exists it is rebuilt to the new column count, copying the
                ' overlapping columns, so shrinking drops columns at the right and growing adds
                ' blank ones; 5 to 7 appends two empty columns. Without a grid the value is not
                ' stored at all, so PixelData must be set first.
                If Not PixelData Is Nothing AndAlso value <> _Width Then
                    Dim TempData(CInt(value) - 1, PixelData.GetUpperBound(1)) As Boolean
                    For X As Integer = 0 To CInt(value) - 1
                        If X > PixelData.GetUpperBound(0) Then Exit For
                        For Y As Integer = 0 To PixelData.GetUpperBound(1)
                            TempData(X, Y) = PixelData(X, Y)
                        Next
                    Next
                    PixelData = TempData
                    _Width = value
                End If
            End Set
        End Property

        Public Overloads Function ToString() As String
            Return Character
        End Function

    End Class

    Public ReadOnly Property Height() As UInteger
        Get
            Return _Height
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds every glyph from the current settings, disposing the previous fonts first. With an
    ''' empty or Nothing Charset, Chars ends up empty and Height keeps its old value.
    ''' </summary>
    Public Sub UpdateFontData()
        If Chars Is Nothing Then
            Chars = New List(Of CharData)
        End If
        Chars.Clear()

        If Not MeasureFont Is Nothing Then MeasureFont.Dispose()
        If Not DrawFont Is Nothing Then DrawFont.Dispose()
        MeasureFont = New System.Drawing.Font(FontName, Size, Style And Not System.Drawing.FontStyle.Underline)
        DrawFont = New System.Drawing.Font(FontName, Size, Style)

        If Not MeasureFont Is Nothing And Not Charset = "" Then
            ' YStart is set here as a side effect and reused by every GetCharData call below and
            ' by UpdateChar later, so all glyphs sample the same row band.
            _Height = CType(GetMaxHeight(DrawFont, Charset, YStart), UInteger)
            Dim CurrentX As UInteger
            For Each CurrentChar As Char In Charset
                Dim AddChar As New CharData
                AddChar.Character = CurrentChar
                AddChar.Threshold = Threshold
                ' GetCharData returns the grid and writes its column count into CurrentX through
                ' the ByRef argument; Width is assigned only after this because its setter ignores
                ' values while PixelData is Nothing.
                AddChar.PixelData = GetCharData(CurrentChar, MeasureFont, DrawFont, CurrentX, YStart, CInt(_Height), Spacing, Threshold)
                AddChar.Width = CurrentX 'width is calculated in GetCharData
                Chars.Add(AddChar)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Redraws one glyph with its own Threshold. It needs UpdateFontData to have run so the fonts,
    ''' YStart and _Height exist, and does nothing while Charset is empty.
    ''' </summary>
    Public Sub UpdateChar(ByVal Character As CharData)
        If Not MeasureFont Is Nothing And Not Charset = "" Then
            Dim CurrentX As UInteger
            Character.PixelData = GetCharData(Character.Character, MeasureFont, DrawFont, CurrentX, YStart, CInt(_Height), Spacing, Character.Threshold)
            Character.Width = CurrentX
        End If
    End Sub

    ''' <summary>
    ''' Averages the blue, green and red bytes, which ToArgb keeps in its low three bytes and
    ''' GetBytes returns first on little-endian systems, and sets the pixel when that average
    ''' reaches 255 - Threshold. With 127 the cut is 128: channels summing to 383 average 127.67,
    ''' round to 128 and count as set. A larger Threshold lets dimmer pixels through.
    ''' </summary>
    Private Shared Function IsPixelSet(ByVal ColorValue As Drawing.Color, _
                                       Optional ByVal Threshold As Byte = 127) As Boolean
        Dim ColorBytes() As Byte = BitConverter.GetBytes(ColorValue.ToArgb)
        Dim Colors As UInt16 = CUShort(ColorBytes(0)) + ColorBytes(1) + ColorBytes(2)
        If CUShort(Colors / 3) >= 255 - Threshold Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Draws the glyph twice in white: first with MeasureFont to find the leftmost and rightmost
    ''' inked columns, then with DrawFont to sample the pixels between them over rows YStart to
    ''' YStart + Height - 1. Width receives the column count, matching the first dimension of the
    ''' returned grid.
    ''' </summary>
    Private Shared Function GetCharData(ByVal Character As Char, _
                                        ByVal MeasureFont As System.Drawing.Font, _
                                        ByVal DrawFont As System.Drawing.Font, _
                                        ByRef Width As Integer, _
                                        ByVal YStart As Integer, _
                                        ByVal Height As Integer, _
                                        ByVal Spacing As Integer, _
                                        ByVal Threshold As Byte) As Boolean(,)
        ' The 1 by 1 bitmap only provides a Graphics for measuring; the real canvas is sized from
        ' the measurement.
        Dim DrawBitmap As New Bitmap(1, 1)
        Dim DrawGraphics As Graphics = Graphics.FromImage(DrawBitmap)
        Dim MeasureSize As Drawing.SizeF
        ' Non-space characters are measured with a tab after them, a space alone; the canvas is
        ' that size rounded, plus one pixel each way.
        If Character <> " " Then
            MeasureSize = DrawGraphics.MeasureString(Character & ControlChars.Tab, MeasureFont)
        Else
            MeasureSize = DrawGraphics.MeasureString(Character, MeasureFont)
        End If
        DrawGraphics.Dispose()
        DrawBitmap.Dispose()
        DrawBitmap = New Bitmap(CInt(MeasureSize.Width + 0.5F) + 1, _
                                CInt(MeasureSize.Height + 0.5F) + 1)
        DrawGraphics = Graphics.FromImage(DrawBitmap)

        ' For an underlined non-space glyph the second pass's layout is copied: tab, character,
        ' tab, shifted left by the width the leading tab adds, so the character sits at the same x
        ' in both passes and the columns found here line up with those sampled below.
        If DrawFont.Underline And Character <> " " Then
            DrawGraphics.DrawString(ControlChars.Tab & Character & _
                                    ControlChars.Tab, MeasureFont, Brushes.White, _
                                    New Point(-CInt(DrawGraphics.MeasureString(ControlChars.Tab & _
                                                                               Character, _
                                                                               MeasureFont).Width - _
                                                    DrawGraphics.MeasureString(Character, _
                                                                               MeasureFont).Width), 0))
        Else
            DrawGraphics.DrawString(Character, MeasureFont, Brushes.White, New Point(0, 0))
        End If

        'get width of character (+ 1 for possible spacing)
        Dim LowestX As Integer = DrawBitmap.Width
        Dim HighestX As Integer = 0
        Dim CharExists As Boolean = False
        For X As Integer = 0 To DrawBitmap.Width - 1
            For Y As Integer = 0 To DrawBitmap.Height - 1
                If IsPixelSet(DrawBitmap.GetPixel(X, Y), Threshold) Then
                    If X > HighestX Then HighestX = X
                    If X < LowestX Then LowestX = X
                    CharExists = True
                End If
            Next
        Next
        ' No ink, as with a space, keeps the whole canvas width: LowestX still equals the bitmap
        ' width, so HighestX becomes width - 1 and LowestX 0; a 5 pixel wide bitmap gives 5 blank
        ' columns.
        If Not CharExists Then
            HighestX = LowestX - 1
            LowestX = 0
        End If
        ' Underlined glyphs grow by a positive Spacing so the underline runs on into the gap.
        ' The second bitmap is widened by that Spacing to hold it, and is tall enough for the
        ' font's row band.
        If DrawFont.Underline And Spacing > 0 Then HighestX += Spacing
        DrawGraphics.Dispose()
        DrawBitmap.Dispose()

        DrawBitmap = New Bitmap(CInt(MeasureSize.Width + 0.5F) + 1 + Math.Max(Spacing, 0), _
                                Math.Max(CInt(MeasureSize.Height + 0.5F) + 1, YStart + Height))
        DrawGraphics = Graphics.FromImage(DrawBitmap)

        ' Unlike the first pass, underlined fonts draw the tab-framed string here for spaces too.
        If DrawFont.Underline Then
            DrawGraphics.DrawString(ControlChars.Tab & Character & ControlChars.Tab, DrawFont, _
                                    Brushes.White, _
                                    New Point(-CInt(DrawGraphics.MeasureString(ControlChars.Tab & _
                                                                               Character, DrawFont).Width - _
                                           DrawGraphics.MeasureString(Character, DrawFont).Width), _
                                           0))
        Else
            DrawGraphics.DrawString(Character, DrawFont, Brushes.White, New Point(0, 0))
        End If

        ' Both bounds are upper bounds, giving HighestX - LowestX + 1 columns and Height rows
        ' starting at row YStart. Example: ink in columns 2 to 6 gives 5 columns.
        Dim CharData(HighestX - LowestX, Height - 1) As Boolean
        For X As Integer = LowestX To HighestX
            For Y As Integer = YStart To YStart + Height - 1
                CharData(X - LowestX, Y - YStart) = IsPixelSet(DrawBitmap.GetPixel(X, Y), Threshold)
            Next
        Next
        ' Width ends as HighestX - LowestX + 1, the same column count as the grid.
        Width = (HighestX - LowestX)

        Width += 1
        DrawGraphics.Dispose()
        DrawBitmap.Dispose()

        Return CharData
    End Function

    ''' <summary>
    ''' Draws the whole charset once and finds the topmost and bottommost inked rows at the
    ''' default threshold. YStart receives the top row and the result is the row span. Example:
    ''' ink in rows 3 to 14 gives YStart 3 and height 12. With no ink the band is the whole
    ''' bitmap.
    ''' </summary>
    Private Shared Function GetMaxHeight(ByVal DrawFont As System.Drawing.Font, _
                                         ByVal Charset As String, _
                                         ByRef YStart As Integer) As Integer
        Dim DrawBitmap As New Bitmap(1, 1)
        Dim DrawGraphics As Graphics = Graphics.FromImage(DrawBitmap)
        Dim MeasureSize As Drawing.SizeF = _
            DrawGraphics.MeasureString(Charset, DrawFont)
        DrawGraphics.Dispose()
        DrawBitmap.Dispose()
        DrawBitmap = New Bitmap(CInt(MeasureSize.Width + 0.5F) + 1, _
                                CInt(MeasureSize.Height + 0.5F) + 1)
        DrawGraphics = Graphics.FromImage(DrawBitmap)
        Dim HighestY As Integer = 0
        ' YStart starts at the measured height, below any row the scan can ink, so the first inked
        ' pixel replaces it; if none does, HighestY stays below YStart and the fallback below
        ' applies.
        YStart = CInt(MeasureSize.Height)
        DrawGraphics.DrawString(Charset, DrawFont, Brushes.White, New Point(0, 0))
        For X As Integer = 0 To CInt(MeasureSize.Width)
            For Y As Integer = 0 To CInt(MeasureSize.Height)
                ' Uses the fixed cut-off &H7F rather than the font's Threshold, and the possibly
                ' underlined DrawFont, so underline rows count in the band.
                If IsPixelSet(DrawBitmap.GetPixel(X, Y), &H7F) Then
                    If Y > HighestY Then HighestY = Y
                    If Y < YStart Then YStart = Y
                End If
            Next
        Next
        DrawGraphics.Dispose()
        If HighestY < YStart Then
            YStart = 0
            HighestY = DrawBitmap.Height - 1
        End If
        DrawBitmap.Dispose()
        Return (HighestY - YStart) + 1
    End Function

    ''' <summary>
    ''' Packs the grid in bands of eight rows: within a band each column yields one byte with the
    ''' top row in the most significant bit, and bands follow one another, giving Width times
    ''' ceiling(Height / 8) bytes.
    ''' </summary>
    Private Shared Function CompressToByteArray(ByVal PixelData(,) As Boolean) As Byte()
        Dim CurrentY As Integer = 0
        Dim CurrentByte As Byte
        'used to calculate how many rows of the character are left to write
        Dim BitsLeft As Integer
        Dim FullBytes As New List(Of Byte)
        Do While CurrentY <= PixelData.GetUpperBound(1)
            For CurrentX As Integer = 0 To PixelData.GetUpperBound(0)
                'get current byte
                CurrentByte = 0
                BitsLeft = CurrentY + 7
                If BitsLeft > PixelData.GetUpperBound(1) Then BitsLeft = PixelData.GetUpperBound(1)
                For Y As Integer = CurrentY To BitsLeft
                    CurrentByte *= CByte(2)
                    If PixelData(CurrentX, Y) Then CurrentByte += CByte(1)
                Next
                ' A partial last band is shifted left so its rows still start at the top bit. With
                ' Height 12 the second band covers rows 8 to 11, four bits, and is multiplied by
                ' 2^(15 - 11) = 16.
                If CurrentY + 7 > PixelData.GetUpperBound(1) Then
                    CurrentByte *= CByte((2 ^ ((CurrentY + 7) - _
                                               PixelData.GetUpperBound(1))))
                End If
                FullBytes.Add(CurrentByte)
            Next
            CurrentY += 8
        Loop
        Return FullBytes.ToArray
    End Function

    ''' <summary>
    ''' Inverse of CompressToByteArray: reads bytes in the same band and column order and needs
    ''' Width times ceiling(Height / 8) of them.
    ''' </summary>
    Private Shared Function ConvertFromByteArray(ByVal Data() As Byte, ByVal Width As Integer, _
                                                 ByVal Height As Integer) As Boolean(,)
        Dim CurrentY As Integer = 0
        Dim CurrentByte As Byte
        'used to calculate how many rows of the character are left to write
        Dim BitsLeft As Integer
        Dim CurrentData As Integer = 0
        Dim PixelData(Width - 1, Height - 1) As Boolean
        Do While CurrentY < Height
            For CurrentX As Integer = 0 To Width - 1
                'get current byte
                CurrentByte = Data(CurrentData)
                CurrentData += 1
                BitsLeft = CurrentY + 7
                ' For a partial band the padding bits are divided away first: Height 12 in the
                ' band at row 8 gives BitsLeft 15 and a divisor of 2^(15 - 12 + 1) = 16, leaving
                ' rows 8 to 11 in the low four bits.
                If BitsLeft > Height - 1 Then
                    CurrentByte \= CByte((2 ^ (BitsLeft - Height + 1)))
                    BitsLeft = Height - 1
                End If
                ' Bits are taken from the least significant end, so rows fill bottom to top within
                ' the band.
                For Y As Integer = BitsLeft To CurrentY Step -1
                    Dim NewPixel As Boolean = ((CurrentByte And 1) > 0)
                    PixelData(CurrentX, Y) = NewPixel
                    CurrentByte \= CByte(2)
                Next
            Next
            CurrentY += 8
        Loop
        Return PixelData
    End Function

    ''' <summary>
    ''' Marks a run by writing a byte twice; the second copy is followed by a count of further
    ''' copies, 0 to 255. Example: 5, 5, 5, 5, 7 becomes 5, 5, 2, 7. A run longer than the count
    ''' allows starts a new pair. CompressedBytes, when given, receives input length minus output
    ''' length, so a positive value means bytes saved.
    ''' </summary>
    Private Shared Function RLEEncode(ByVal Data() As Byte, _
                                      Optional ByRef CompressedBytes As _
                                      Object = Nothing) As Byte()

        Dim ReturnData As New List(Of Byte)
        Dim CurrentByte As Byte
        Dim ByteCount As Integer = 0
        For X As Integer = 0 To Data.Length - 1
            ReturnData.Add(Data(X))
            If X > 0 And CurrentByte = Data(X) Then
                'now find out how many of the same byte are in a row (256 is max)
                ByteCount = 0
                For Y As Integer = X To Data.Length - 1
                    If Not Data(Y) = CurrentByte Then Exit For
                    ByteCount += 1
                    If ByteCount = 256 Then Exit For
                Next
                ' ByteCount included the current byte, so one is taken off; X then skips the
                ' copies the count stands for.
                ByteCount -= 1
                ReturnData.Add(CByte(ByteCount))
                X += ByteCount
            End If
            ' After a run X points at its last copy, so CurrentByte stays the run value and the
            ' next byte opens a new pair only when the run was cut at its limit.
            If X < Data.Length Then CurrentByte = Data(X)
        Next
        If Not CompressedBytes Is Nothing Then _
            CompressedBytes = Data.Length - ReturnData.Count
        Return ReturnData.ToArray()
    End Function
    ''' <summary>
    ''' Reverses RLEEncode: when a byte repeats the previous literal, the byte after it is read as a
    ''' count of extra copies and skipped as data; 5, 5, 2, 7 yields 5, 5, 5, 5, 7. A count does not
    ''' change CurrentByte, so an equal byte after it starts another run, matching how the encoder
    ''' splits long runs.
    ''' </summary>
    Private Shared Function RLEDecode(ByVal Data() As Byte) As Byte()
        Dim ReturnData As New List(Of Byte)
        Dim CurrentByte As Byte = 0
        For X As Integer = 0 To Data.Length - 1
            ReturnData.Add(Data(X))
            If X > 0 And CurrentByte = Data(X) Then
                X += 1
                For Y As Integer = 1 To CInt(Data(X))
                    ReturnData.Add(CurrentByte)
                Next
            ElseIf X < Data.Length Then
                CurrentByte = Data(X)
            End If
        Next
        Return ReturnData.ToArray
    End Function

    ''' <summary>
    ''' Re-encodes every glyph, then writes BASCOM source or a binary file with the same order:
    ''' height, a flag byte holding spacing and the RLE bit, character count, character codes, then
    ''' per glyph its width, an RLE length when RLE is on, and its data bytes. StatusLabel, when
    ''' given, gets the program-space estimate appended.
    ''' </summary>
    Public Sub SaveToFile(ByVal Filename As String, _
                          Optional ByVal StatusLabel As System.Windows.Forms.Label = Nothing)
        ' Only the .inc extension, in any letter case, selects the text form; every other name
        ' gets the binary layout.
        Dim BinaryFile As Boolean = (Not (Path.GetExtension(Filename).ToLower = ".inc"))
        Dim BytesUsed As Integer = 0
        Dim RLEDiff As Integer
        Dim RLESavedBytes As Integer = 0
        Dim RLEDoesSomething As Boolean = False
        For Each CurrentChar In Chars
            CurrentChar.ByteData = ProportionalFont.CompressToByteArray(CurrentChar.PixelData)
            CurrentChar.RLEByteData = ProportionalFont.RLEEncode(CurrentChar.ByteData, RLEDiff)
            RLESavedBytes += RLEDiff
        Next
        ' RLE is used only when its total saving exceeds one byte per character, the cost of the
        ' extra length byte each glyph carries in RLE mode.
        If RLESavedBytes - Charset.Length > 0 Then RLEDoesSomething = True

        Dim DataByte As Byte
        ' Spacing is stored offset by &HF so values down to -15 fit in a byte; a Spacing outside
        ' that byte range makes CByte throw.
        DataByte = CByte(Spacing + &HF)
        ' Underlined glyphs already hold a positive spacing inside their width, so the stored
        ' spacing then drops to zero.
        If DrawFont.Underline And Spacing > 0 Then DataByte = CByte(DataByte - Spacing)
        ' Bit &H20 tells the reader that each glyph carries an RLE length byte and run-coded data.
        If RLEDoesSomething Then DataByte = CByte(DataByte + &H20)
        Dim OutputStream As New System.IO.FileStream(Filename, FileMode.Create, FileAccess.Write)
        If Not BinaryFile Then
            Dim TextWriter As New System.IO.StreamWriter(OutputStream)
            'output bascom source
            Dim SizeWithFlags As String = ""
            If (Style And Drawing.FontStyle.Bold) > 0 Then SizeWithFlags = SizeWithFlags & ", Bold"
            If (Style And Drawing.FontStyle.Italic) > 0 Then SizeWithFlags = SizeWithFlags & ", Italic"
            If (Style And Drawing.FontStyle.Underline) > 0 Then SizeWithFlags = SizeWithFlags & ", Underline"
            SizeWithFlags = SizeWithFlags & ", Threshold: " & Threshold.ToString
            ' This first line's comment carries font name, size, style words and threshold, which
            ' OpenFromFile parses back in that layout.
            TextWriter.WriteLine(BascomCommentLine( _
                    System.IO.Path.GetFileNameWithoutExtension(Filename) & ":", _
                    FontName & ", " & Size & "pt" & SizeWithFlags, 80))
            TextWriter.WriteLine(BascomCommentLine("Data " & Height.ToString, _
                        "Font height in pixels", 80))
            TextWriter.WriteLine(BascomCommentLine("Data " & DataByte.ToString, _
                        "Spacing: " & Spacing & "px", 80))
            TextWriter.WriteLine(BascomCommentLine("Data " & Charset.Length.ToString, _
                        "Chars: " & Charset.Length.ToString, 80))
            TextWriter.WriteLine("' Charset: " & Charset)
            Dim OutputLine As String = ""
            For Each CurrentChar In Chars
                ' Character codes are written in decimal, a new Data line starting once the text
                ' reaches 75 characters.
                OutputLine = OutputLine & Asc(CurrentChar.Character) & ", "
                If OutputLine.Length >= 75 Then 'line position 80
                    TextWriter.WriteLine("Data " & OutputLine.TrimEnd(CChar(", "), CChar(" ")))
                    OutputLine = ""
                End If
            Next
            If OutputLine.Length > 0 Then
                TextWriter.WriteLine("Data " & OutputLine.TrimEnd(CChar(", "), CChar(" ")))
            End If
            'now write file info for pages and page data itself
            If RLEDoesSomething Then
                ' Estimate: three header bytes plus, per character, its code and width, and an RLE
                ' length byte when RLE is on; data bytes are added in the loop.
                BytesUsed += 3 + (Charset.Length * 3)
            Else
                BytesUsed += 3 + (Charset.Length * 2)
            End If
            For Each CurrentChar As ProportionalFont.CharData In Chars
                Dim SizeWithThreshold As String
                ' A glyph's threshold is written only when it differs from the font default; the
                ' loader restores it from that comment.
                If CurrentChar.Threshold = Threshold Then
                    SizeWithThreshold = ""
                Else
                    SizeWithThreshold = ", Threshold: " & CurrentChar.Threshold.ToString
                End If
                Dim OutputBytesCurrent() As Byte
                If Not RLEDoesSomething Then
                    TextWriter.WriteLine(ProportionalFont.BascomCommentLine( _
                                        "Data " & CurrentChar.Width.ToString, _
                                        CurrentChar.Character & " " & _
                                        CurrentChar.Width & "px" & SizeWithThreshold, 80))
                    OutputBytesCurrent = CurrentChar.ByteData
                Else
                    TextWriter.WriteLine(ProportionalFont.BascomCommentLine( _
                                        "Data " & CurrentChar.Width.ToString & ", " & _
                                        CurrentChar.RLEByteData.Length.ToString, _
                                        CurrentChar.Character & " " & _
                                        CurrentChar.Width & "px" & SizeWithThreshold, 80))
                    OutputBytesCurrent = CurrentChar.RLEByteData
                End If
                Dim HexCount As Integer = 0
                OutputLine = ""
                For Each DataByteInChar As Byte In OutputBytesCurrent
                    OutputLine = OutputLine & "&H" & ProportionalFont.FixedHex(DataByteInChar, 2) & ", "
                    BytesUsed += 1
                    HexCount += 1
                    ' Data bytes go out as two-digit hex, HexNumbersInLine values per line.
                    If HexCount = ProportionalFont.HexNumbersInLine Then
                        HexCount = 0
                        TextWriter.WriteLine("Data " & OutputLine.TrimEnd(CChar(", "), CChar(" ")))
                        OutputLine = ""
                    End If
                Next
                If Not OutputLine = "" Then
                    TextWriter.WriteLine("Data " & OutputLine.TrimEnd(CChar(", "), CChar(" ")))
                End If
            Next
            If Not StatusLabel Is Nothing Then _
                StatusLabel.Text = StatusLabel.Text & ", Program Space used: " & _
                                   BytesUsed.ToString & " Bytes"
            ' Write rather than WriteLine, so the RLE note lands on the same closing comment line.
            TextWriter.Write(ProportionalFont.BascomCommentLine("", _
                "Program space used: " & BytesUsed.ToString & " Bytes", 80))
            If RLEDoesSomething Then
                If Not StatusLabel Is Nothing Then
                    StatusLabel.Text = StatusLabel.Text & " (RLE: " & (-RLESavedBytes).ToString & " Bytes)"
                End If
                TextWriter.Write(" (RLE: " & CStr(-RLESavedBytes) & " Bytes)")
            End If
            TextWriter.Close()
        Else 'output binary font file

            Dim BinWriter As New System.IO.BinaryWriter(OutputStream)

            ' Height, width, count and RLE length are each a single byte here; CByte throws
            ' OverflowException for values above 255.
            BinWriter.Write(CByte(Height))
            BinWriter.Write(DataByte)
            BinWriter.Write(CByte(Charset.Length))
            For Each CurrentChar In Charset
                BinWriter.Write(CByte(Asc(CurrentChar)))
            Next
            If RLEDoesSomething Then
                BytesUsed += 3 + (Charset.Length * 3)
            Else
                BytesUsed += 3 + (Charset.Length * 2)
            End If
            For Each CurrentChar As ProportionalFont.CharData In Chars
                BinWriter.Write(CByte(CurrentChar.Width)) 'width
                If RLEDoesSomething Then
                    BinWriter.Write(CByte(CurrentChar.RLEByteData.Length))
                    BinWriter.Write(CurrentChar.RLEByteData)
                    BytesUsed += CurrentChar.RLEByteData.Length
                Else
                    BinWriter.Write(CurrentChar.ByteData)
                    BytesUsed += CurrentChar.ByteData.Length
                End If
            Next

            If Not StatusLabel Is Nothing Then
                StatusLabel.Text = StatusLabel.Text & ", Program Space used: " & _
                                    BytesUsed.ToString & " Bytes"
                If RLEDoesSomething Then StatusLabel.Text = StatusLabel.Text & " (RLE: " & CStr(-RLESavedBytes) & " Bytes)"
            End If
            BinWriter.Close()
        End If

    End Sub

    ''' <summary>
    ''' Parses the text form that SaveToFile writes. It first rebuilds the glyphs from the named
    ''' installed font to get a Chars list of the right count, then overwrites height, widths and
    ''' pixels with the file's data. A parse failure shows a message box and returns Nothing; a
    ''' missing file returns Nothing without a message.
    ''' </summary>
    Public Shared Function OpenFromFile(ByVal Filename As String) As ProportionalFont
        Dim ReturnValue As ProportionalFont = Nothing

        If File.Exists(Filename) Then
            Dim Reader As StreamReader = Nothing
            Try
                ReturnValue = New ProportionalFont
                Dim fileStream As New System.IO.FileStream(Filename, FileMode.Open, FileAccess.Read)
                Reader = New System.IO.StreamReader(fileStream)
                ' Nothing is left over from an earlier file that failed part way through a line.
                DataByteLine = ""
                ' Takes the text after the first apostrophe, such as " Name, 12pt, Bold,
                ' Threshold: 127" with its leading space; the font name is everything before the
                ' first comma.
                Dim SizeAndFont As String = Reader.ReadLine.Split(CChar("'"))(1)
                Dim FontName As String = SizeAndFont.Split(CChar(","))(0).Trim
                ' Skipping the name's length plus two drops the leading space, the name and the
                ' comma, leaving " 12pt, Bold, ...".
                SizeAndFont = SizeAndFont.Substring(FontName.Length + 2)
                Dim CharSize As Single
                Dim Style As System.Drawing.FontStyle = Drawing.FontStyle.Regular
                SizeAndFont = SizeAndFont.ToLower
                ' Style words may appear anywhere in the lower-cased remainder; each flag is added
                ' at most once.
                If SizeAndFont.Contains("bold") Then Style += Drawing.FontStyle.Bold
                If SizeAndFont.Contains("italic") Then Style += Drawing.FontStyle.Italic
                If SizeAndFont.Contains("underline") Then Style += Drawing.FontStyle.Underline
                ' The threshold is the text after the first colon; a missing or unreadable value
                ' falls back to 127.
                If SizeAndFont.Contains("threshold") Then
                    If Not Byte.TryParse(SizeAndFont.Split(CChar(":"))(1).Trim, _
                                         ReturnValue.Threshold) Then

                        ReturnValue.Threshold = 127
                    End If
                Else
                    ReturnValue.Threshold = 127
                End If
                ' Size is the first comma field with trailing p and t characters removed: " 12pt"
                ' gives 12.
                SizeAndFont = SizeAndFont.Split(CChar(","))(0).TrimEnd(CChar("p"), CChar("t")).Trim
                If Not Single.TryParse(SizeAndFont, CharSize) Then
                    System.Windows.Forms.MessageBox.Show("Font import error: Font size")
                    Return Nothing
                End If
                ReturnValue.FontName = FontName
                ReturnValue.Size = CharSize
                ReturnValue.Style = Style
                ' The Data values are read in the order SaveToFile wrote them: height, flag byte,
                ' count, character codes, then each glyph.
                Dim CharHeight As Integer = GetNextDataByteFromFile(Reader)
                Dim CharSpacing As Integer = GetNextDataByteFromFile(Reader)
                Dim UseRLE As Boolean = False
                If (CharSpacing And &H20) Then UseRLE = True
                ' The "Spacing: Npx" comment is preferred because underlined fonts with a positive
                ' spacing store zero in the flag byte. This must directly follow reading that
                ' byte, since the comment belongs to the last line read.
                If Not Integer.TryParse(DataByteLineComment.Split(CChar(":"))(1).Trim _
                                        .TrimEnd(CChar("p"), CChar("x")), _
                                        CharSpacing) Then
                    ' Fallback decoding of the flag byte: &H31 has the RLE bit set and leaves 17
                    ' after clearing it, giving 17 - 15 = 2.
                    CharSpacing = (CharSpacing And Not &H20) - &HF
                End If
                ReturnValue.Spacing = CharSpacing
                Dim CharCount As Integer = GetNextDataByteFromFile(Reader)
                Dim Charset As String = ""
                For X As Integer = 1 To CharCount
                    Charset &= Chr(GetNextDataByteFromFile(Reader))
                Next
                ReturnValue.Charset = Charset
                ' UpdateFontData needs the font to be installed and fills Chars with one entry per
                ' code; its measured height is then replaced by the file's.
                ReturnValue.UpdateFontData()
                ReturnValue._Height = CType(CharHeight, UInteger)
                For X As Integer = 0 To CharCount - 1
                    Dim CharWidth As Byte = GetNextDataByteFromFile(Reader)
                    Dim CharDataList As New List(Of Byte)
                    Dim CharDataSize As Integer
                    Dim CharData() As Byte
                    ' The threshold comment belongs to the width line and is visible only right
                    ' after its first value, so this check must stay before the RLE length is
                    ' read, which clears it. The last colon field is used so a ':' glyph does not
                    ' disturb it.
                    If DataByteLineComment.ToLower.Contains("threshold") Then
                        Dim ThresholdLine As String() = DataByteLineComment.Split(CChar(":"))
                        Dim ThresholdString As String = ThresholdLine(ThresholdLine.Length - 1).Trim
                        Byte.TryParse(ThresholdString, ReturnValue.Chars(X).Threshold)
                    End If
                    If UseRLE Then
                        CharDataSize = GetNextDataByteFromFile(Reader)
                    Else
                        ' Without RLE the size follows from the packing: width 5 and height 12
                        ' give 5 times 2 = 10 bytes.
                        CharDataSize = CInt(CharWidth * Math.Floor((CharHeight + 7) / 8))
                    End If
                    For Y As Integer = 1 To CharDataSize
                        CharDataList.Add(GetNextDataByteFromFile(Reader))
                    Next
                    CharData = CharDataList.ToArray
                    If UseRLE Then CharData = RLEDecode(CharData)
                    ' Width resizes the rendered grid first; the decoded grid then replaces it
                    ' unchanged.
                    ReturnValue.Chars(X).Width = CharWidth
                    ReturnValue.Chars(X).PixelData = ConvertFromByteArray(CharData, CharWidth, CharHeight)
                Next
            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show("Bad file format." & vbNewLine & "(Exception: " & ex.Message & ")")
                Return Nothing
            Finally
                If Not Reader Is Nothing Then
                    Reader.Close()
                End If
            End Try
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Unconsumed remainder of the current Data line, carried between calls.
    ''' </summary>
    Private Shared DataByteLine As String
    ''' <summary>
    ''' Comment text of the line just read; it is cleared as soon as a later value comes from the
    ''' same line, so it describes only a line's first value.
    ''' </summary>
    Private Shared DataByteLineComment As String
    ''' <summary>
    ''' Returns the next byte value, reading new lines as needed. Each line loses leading 'D', 'd',
    ''' 'a', 't' and space characters and any comment, then is split on commas. Fields that are
    ''' neither &amp;H hex nor a decimal byte are skipped, so comment-only lines such as the Charset
    ''' line yield nothing and the next line is read. At end of file ReadLine gives Nothing and the
    ''' Contains call throws, which OpenFromFile reports as a bad format.
    ''' </summary>
    Private Shared Function GetNextDataByteFromFile(ByVal Reader As StreamReader) As Byte
        Dim ReturnValue As Byte
        Dim DataByteRead As Boolean = False

        While Not DataByteRead
            If DataByteLine = "" Then
                DataByteLine = Reader.ReadLine
                ' A comment is recognised only with spaces around the apostrophe, as
                ' BascomCommentLine's padding produces.
                If DataByteLine.Contains(" ' ") = True Then
                    DataByteLineComment = DataByteLine.Split(CChar("'"))(1).Trim
                Else
                    DataByteLineComment = ""
                End If
                DataByteLine = DataByteLine.TrimStart(CChar("D"), CChar("d"), CChar("a"), _
                                                      CChar("t"), CChar(" ")).Split(CChar("'"))(0).Trim
            Else
                DataByteLineComment = ""
            End If

            Dim CurrentValue As String() = DataByteLine.Split(CChar(","))
            Dim CurrentValueString As String = CurrentValue(0)
            ' The consumed field and its comma are cut off; the last field empties the line so the
            ' next call reads a new one.
            If DataByteLine.Length > CurrentValueString.Length Then
                DataByteLine = DataByteLine.Substring(CurrentValueString.Length + 1).Trim
            Else
                DataByteLine = ""
            End If
            If CurrentValueString.StartsWith("&H") = True Then
                ' Leading '&' and 'H' characters are trimmed and the rest parsed as base 16; a
                ' value above FF throws.
                ReturnValue = Convert.ToByte(CurrentValueString.TrimStart(CChar("&"), CChar("H")), 16)
                DataByteRead = True
            ElseIf Byte.TryParse(CurrentValueString, ReturnValue) = True Then
                DataByteRead = True
            End If
        End While
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Pads on the left with zeros up to Places; longer text is returned unchanged.
    ''' </summary>
    Private Shared Function LeadingZeroes(ByVal Number As String, Optional ByVal Places As Byte = 2) As String
        For X As Integer = 1 To Places - Len(Number)
            Number = "0" & Number
        Next
        Return Number
    End Function
    ''' <summary>
    ''' Example: 10 gives "A", padded to "0A".
    ''' </summary>
    Private Shared Function FixedHex(ByVal Data As ULong, Optional ByVal Places As Byte = 2) As String
        Return LeadingZeroes(Hex(Data), Places)
    End Function
    ''' <summary>
    ''' Builds a source line with an apostrophe comment: an empty comment returns the line alone, an
    ''' empty line yields just the comment, a line of at least CommentPosition - 1 characters gets a
    ''' tab before it, and shorter lines are padded with one space per position from their length to
    ''' CommentPosition inclusive. For "Data 12" and 80 that is 74 spaces, putting the apostrophe at
    ''' index 81.
    ''' </summary>
    Private Shared Function BascomCommentLine(ByVal Line As String, ByVal Comment As String, _
                                              Optional ByVal CommentPosition As Integer = 80) As String
        If Comment = "" Then
            Return Line
        Else
            If Line.Length >= CommentPosition - 1 Then
                Line &= ControlChars.Tab & "' " & Comment
            ElseIf Line = "" Then
                Line = "' " & Comment
            Else
                For X As Integer = Line.Length To CommentPosition
                    Line &= " "
                Next
                Line &= "' " & Comment
            End If
            Return Line
        End If
    End Function

    ''' <summary>
    ''' Number of hex values per Data line in the text output.
    ''' </summary>
    Private Const HexNumbersInLine As Integer = 12
End Class
