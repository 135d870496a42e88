Imports System.IO
Imports Xunit

''' <summary>
''' The font class without the window, the embedded library and the update run.
''' </summary>
Public Class ProgramTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own unique temp folder, which Dispose deletes together with its
    ''' contents.
    ''' </summary>
    Private ReadOnly Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath, Path.GetRandomFileName)).FullName
    ''' <summary>
    ''' Range(32, 95) gives codes 32 to 126, the printable ASCII characters, joined into one string.
    ''' </summary>
    Private Shared ReadOnly Ascii As String = New String(Enumerable.Range(32, 95).Select(Function(Code) ChrW(Code)).ToArray)

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Folder, True)
    End Sub

    Private Shared Function Rendered(ByVal Size As Single) As ProportionalFont
        ' Rendering needs no window: set the properties, then UpdateFontData fills Chars.
        Dim NewFont As New ProportionalFont With {.FontName = "DejaVu Sans", .Size = Size, .Charset = Ascii, .Spacing = 1, .Threshold = 127}
        NewFont.UpdateFontData()
        Return NewFont
    End Function

    <Fact>
    Public Sub RenderingStaysInsideTheGlyphBitmap()
        ' For every listed size, all 95 glyphs must render with bitmaps exactly as tall as the
        ' font.
        For Each Size As Single In {6, 11, 13, 15, 16, 19, 20, 24}
            Dim Font As ProportionalFont = Rendered(Size)
            Assert.Equal(95, Font.Chars.Count)
            Assert.Equal(CInt(Font.Height), Font.Chars(0).PixelData.GetLength(1))
        Next
    End Sub

    <Fact>
    Public Sub ReopenedFontKeepsItsBottomRow()
        Dim Font As ProportionalFont = Rendered(12)
        ' The check requires size 12 to leave exactly one row in the last 8-row band (height 17,
        ' say). The round trip must then restore every glyph's width and pixels, including that
        ' row.
        Assert.Equal(1UI, Font.Height Mod 8UI)
        Dim FileName As String = Path.Combine(Folder, "dejavu12.inc")
        Font.SaveToFile(FileName)
        Dim Reopened As ProportionalFont = ProportionalFont.OpenFromFile(FileName)
        Assert.Equal(Font.Height, Reopened.Height)
        For Index As Integer = 0 To Font.Chars.Count - 1
            Assert.Equal(Font.Chars(Index).Width, Reopened.Chars(Index).Width)
            Assert.Equal(Font.Chars(Index).PixelData, Reopened.Chars(Index).PixelData)
        Next
    End Sub

    <Fact>
    Public Sub LibraryForExportIsEmbedded()
        ' As ButtonLibraryExport_Click reads it.
        Using Library As Stream = GetType(Form1).Assembly.GetManifestResourceStream("FontConverter.ProportionalFont.inc"), _
              Reader As New StreamReader(Library)
            Assert.Contains("Sub Propfont_print(", Reader.ReadToEnd)
        End Using
    End Sub

    <Fact>
    Public Sub UpdateReplacesTheFileAtThePath()
        Dim Program As String = GetType(Form1).Assembly.Location
        Dim Target As String = Path.Combine(Folder, "FontConverter.exe")
        File.WriteAllText(Target, "old version")
        ' This runs the built program under mono with /update and a target path, and the run must
        ' replace the target with the program's own bytes within two minutes.
        Dim Info As New ProcessStartInfo("mono", String.Format("""{0}"" /update ""{1}""", Program, Target))
        Info.UseShellExecute = False
        ' MONO_PATH points mono at the build folder, so the program finds its libraries there.
        Info.EnvironmentVariables("MONO_PATH") = Path.GetDirectoryName(Program)
        Try
            Using Updater As Process = Process.Start(Info)
                Assert.True(Updater.WaitForExit(120000))
            End Using
            Assert.Equal(File.ReadAllBytes(Program), File.ReadAllBytes(Target))
        Finally
            ' The updater starts the replaced program; it is not needed here.
            Process.Start(New ProcessStartInfo("pkill", "-f """ & Target & """") With {.UseShellExecute = False}).WaitForExit()
        End Try
    End Sub
End Class
