Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the real main window the way a user does.
''' </summary>
Public Class FormTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for every test, so each test gets its own freshly shown window
    ''' and its own empty temp folder, and Dispose releases both afterwards.
    ''' </summary>
    Private ReadOnly Form As Form1 = ShowForm()
    ''' <summary>
    ''' GetRandomFileName gives a unique folder name, and CreateDirectory returns its DirectoryInfo,
    ''' whose FullName is kept as the folder the save tests write into.
    ''' </summary>
    Private ReadOnly Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath, Path.GetRandomFileName)).FullName

    ''' <summary>
    ''' Delete with True removes the folder together with every file the test saved in it.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Dispose()
        Directory.Delete(Folder, True)
    End Sub

    ''' <summary>
    ''' Show creates the window and raises its Load event, and DoEvents lets the queued messages
    ''' run, so the controls are filled before any test reads them.
    ''' </summary>
    Private Shared Function ShowForm() As Form1
        Dim NewForm As New Form1
        NewForm.Show()
        Application.DoEvents()
        Return NewForm
    End Function

    ''' <summary>
    ''' UsedFont is a private instance field of Form1, so the tests read and replace the window's
    ''' font only through this FieldInfo, which is looked up once for all tests.
    ''' </summary>
    Private Shared ReadOnly UsedFontField As FieldInfo = GetType(Form1).GetField("UsedFont", BindingFlags.NonPublic Or BindingFlags.Instance)

    Private Shared Function UsedFont(ByVal Shown As Form1) As ProportionalFont
        Return CType(UsedFontField.GetValue(Shown), ProportionalFont)
    End Function

    ''' <summary>
    ''' OnKeyPress and OnMouseClick are protected members of Control, so they are found on Control
    ''' with NonPublic and invoked on the target. This runs the subscribed handlers as real input
    ''' would, and any Handled flag they set comes back in Args.
    ''' </summary>
    Private Shared Sub Raise(ByVal Target As Control, ByVal Handler As String, ByVal Args As EventArgs)
        GetType(Control).GetMethod(Handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Target, {Args})
    End Sub

    ''' <summary>
    ''' Combo items are Font objects compared by Name, and setting SelectedIndex fires the window's
    ''' selection change. The assert fails the test when no item has that name, for example when the
    ''' font is not installed.
    ''' </summary>
    Private Sub SelectFont(ByVal Name As String)
        For Index As Integer = 0 To Form.ComboBoxFont.Items.Count - 1
            If CType(Form.ComboBoxFont.Items(Index), Drawing.Font).Name = Name Then Form.ComboBoxFont.SelectedIndex = Index
        Next
        Assert.Equal(Name, UsedFont(Form).FontName)
    End Sub

    ''' <summary>
    ''' PixelData is a two-dimensional Boolean array, and Cast flattens it, so Count gives the
    ''' number of inked pixels.
    ''' </summary>
    Private Function CountPixels(ByVal Glyph As ProportionalFont.CharData) As Integer
        Return Glyph.PixelData.Cast(Of Boolean).Count(Function(Pixel) Pixel)
    End Function

    <Fact>
    Public Sub StartShowsFontsCharsetAndGlyphs()
        ' The title must end in a major.minor number, such as "Bascom TrueType Font Converter
        ' 1.2".
        Assert.Matches("^Bascom TrueType Font Converter \d+\.\d+$", Form.Text)
        Assert.NotEmpty(Form.ComboBoxFont.Items)
        Assert.Equal(DrawMode.OwnerDrawFixed, Form.ComboBoxFont.DrawMode)
        Assert.Equal(" !""#", Form.TextBoxCharset.Text.Substring(0, 4))
        ' 95 characters are the codes 32 through 126, starting at space.
        Assert.Equal(95, Form.TextBoxCharset.Text.Length)
        Assert.Equal(Form.TextBoxCharset.Text, Form.TextBoxPreview.Text)
        Assert.Equal(95, Form.ListBoxCharset.Items.Count)
        ' Item 33 is code 65 (32 + 33), shown as a zero-padded three-digit code, a dash and the
        ' character.
        Assert.Equal("065 - A", Form.ListBoxCharset.Items(33))
        Assert.Equal("Font Height (px): " & UsedFont(Form).Height, Form.LabelFontHeight.Text)
        Assert.True(UsedFont(Form).Height > 0)
    End Sub

    <Fact>
    Public Sub RenderFollowsFontSizeAndStyle()
        ' A named font keeps the pixel checks from depending on the system's default font.
        SelectFont("DejaVu Sans")
        Form.NumericUpDownHeight.Value = 20
        Form.CheckBoxBold.Checked = True
        Dim Rendered As ProportionalFont = UsedFont(Form)
        Assert.Equal(Drawing.FontStyle.Bold, Rendered.Style)
        Assert.Equal(20.0F, Rendered.Size)
        Assert.Equal(95, Rendered.Chars.Count)
        ' PixelData is indexed (x, y): its first dimension is the glyph's own width, and its
        ' second is the height shared by all glyphs.
        For Each Glyph As ProportionalFont.CharData In Rendered.Chars
            Assert.Equal(CInt(Rendered.Height), Glyph.PixelData.GetLength(1))
            Assert.Equal(CInt(Glyph.Width), Glyph.PixelData.GetLength(0))
        Next
        ' Cropped to the ink: "W" is wider than "i", and "i" has ink in its first column.
        Dim NarrowGlyph As ProportionalFont.CharData = Rendered.Chars(Asc("i") - 32)
        ' The glyph index is the character code minus 32, because the default charset starts at
        ' space.
        Assert.True(Rendered.Chars(Asc("W") - 32).Width > NarrowGlyph.Width)
        Assert.Contains(True, Enumerable.Range(0, CInt(Rendered.Height)).Select(Function(Y) NarrowGlyph.PixelData(0, Y)))
        ' The preview box takes on the chosen font, size and style, not only the text.
        Assert.Equal("DejaVu Sans", Form.TextBoxPreview.Font.Name)
        Assert.True(Form.TextBoxPreview.Font.Bold)
        Assert.Equal(20.0F, Form.TextBoxPreview.Font.Size)
        Assert.Equal("Font Height (px): " & Rendered.Height, Form.LabelFontHeight.Text)
    End Sub

    <Fact>
    Public Sub CharsetFollowsRangesPresetAndPreview()
        ' Ranges are comma-separated codes or inclusive from-to spans. The charset comes out
        ' sorted by code whatever the typing order, so 70 (F) lands after 65-67 (A-C).
        Form.TextBoxCharsetRanges.Text = "70, 65-67"
        Assert.Equal("ABCF", Form.TextBoxCharset.Text)
        Assert.Equal("ABCF", Form.TextBoxPreview.Text)
        Assert.Equal(4, Form.ListBoxCharset.Items.Count)

        ' Choosing a preset rewrites the ranges text, which in turn rebuilds the charset.
        Form.ComboBoxCharsetRanges.SelectedIndex = 4
        Assert.Equal("32, 48-57", Form.TextBoxCharsetRanges.Text)
        Assert.Equal(" 0123456789", Form.TextBoxCharset.Text)

        ' Text typed straight into the charset is sorted and its duplicates dropped, so "cabca"
        ' becomes "abc" and the font is rendered again with three glyphs.
        Form.TextBoxCharset.Text = "cabca"
        Assert.Equal("abc", Form.TextBoxCharset.Text)
        Assert.Equal(3, UsedFont(Form).Chars.Count)
        ' A key already in the charset is swallowed (Handled is True), so it cannot be added
        ' twice. A new key passes through.
        Dim Duplicate As New KeyPressEventArgs("b"c)
        Raise(Form.TextBoxCharset, "OnKeyPress", Duplicate)
        Assert.True(Duplicate.Handled)
        Dim NewKey As New KeyPressEventArgs("d"c)
        Raise(Form.TextBoxCharset, "OnKeyPress", NewKey)
        Assert.False(NewKey.Handled)

        ' The two buttons copy in opposite directions: preview "zyx" becomes the sorted charset
        ' "xyz", and that charset then overwrites the preview text "x".
        Form.TextBoxPreview.Text = "zyx"
        Form.ButtonUpdateCharsetFromPreview.PerformClick()
        Assert.Equal("xyz", Form.TextBoxCharset.Text)
        Form.TextBoxPreview.Text = "x"
        Form.ButtonUpdatePreviewFromCharset.PerformClick()
        Assert.Equal("xyz", Form.TextBoxPreview.Text)
    End Sub

    <Fact>
    Public Sub GlyphEditorSetsClearsResizesAndRethresholds()
        SelectFont("DejaVu Sans")
        ' This leaves two glyphs, A and B, and selecting index 1 opens B in the editor.
        Form.TextBoxCharsetRanges.Text = "65-66"
        Form.ListBoxCharset.SelectedIndex = 1
        Dim Glyph As ProportionalFont.CharData = UsedFont(Form).Chars(1)
        Assert.Equal("B"c, Glyph.Character)
        Dim Zoom As Integer = CInt(Form.NumericUpDownZoom.Value)

        ' The editor draws each pixel as a Zoom-by-Zoom square, so the point (Zoom+1, 2*Zoom+1)
        ' falls in cell (1, 2). A left click sets that cell and a right click clears it.
        Raise(Form.PanelCharEditor, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, Zoom + 1, 2 * Zoom + 1, 0))
        Assert.True(Glyph.PixelData(1, 2))
        Raise(Form.PanelCharEditor, "OnMouseClick", New MouseEventArgs(MouseButtons.Right, 1, Zoom + 1, 2 * Zoom + 1, 0))
        Assert.False(Glyph.PixelData(1, 2))

        ' Each width button adds or drops one column, resizing PixelData's first dimension and the
        ' width box, so one raise and two lowers end at Width - 1.
        Dim Width As UInteger = Glyph.Width
        Form.ButtonRaiseCharWidth.PerformClick()
        Assert.Equal(Width + 1UI, Glyph.Width)
        Assert.Equal(CInt(Width + 1), Glyph.PixelData.GetLength(0))
        Form.ButtonLowerCharWidth.PerformClick()
        Form.ButtonLowerCharWidth.PerformClick()
        Assert.Equal(Width - 1UI, Glyph.Width)
        Assert.Equal((Width - 1UI).ToString, Form.TextBoxCharWidth.Text)

        ' Raising this glyph's threshold to 250 converts it again with more pixels set. The width
        ' box still matches the glyph, and glyph A keeps 127, so the change touches only the
        ' selected glyph.
        Dim Pixels As Integer = CountPixels(Glyph)
        Form.NumericUpDownCharConvertThreshold.Value = 250
        Assert.Equal(250, Glyph.Threshold)
        Assert.True(CountPixels(Glyph) > Pixels)
        Assert.Equal(Glyph.Width.ToString, Form.TextBoxCharWidth.Text)
        Assert.Equal(127, UsedFont(Form).Chars(0).Threshold)
    End Sub

    <Fact>
    Public Sub SelectingAGlyphAgainKeepsItsEdits()
        Form.TextBoxCharsetRanges.Text = "65-66"
        Form.ListBoxCharset.SelectedIndex = 0
        ' A's pixel (0, 0) is set by hand, then B gets threshold 200. Back on A, the edit survives
        ' and the threshold control shows A's own 127, not B's value.
        Raise(Form.PanelCharEditor, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
        Form.ListBoxCharset.SelectedIndex = 1
        Form.NumericUpDownCharConvertThreshold.Value = 200
        Form.ListBoxCharset.SelectedIndex = 0
        Assert.True(UsedFont(Form).Chars(0).PixelData(0, 0))
        Assert.Equal(127D, Form.NumericUpDownCharConvertThreshold.Value)
    End Sub

    <Fact>
    Public Sub SaveWritesSourceOrBinaryAndReportsSpace()
        SelectFont("DejaVu Sans")
        Form.TextBoxCharsetRanges.Text = "65-67"
        ' Passing the label makes SaveToFile append the program space used to its text.
        Dim Saved As ProportionalFont = UsedFont(Form)
        ' As ButtonSave_Click does once its dialog is answered.
        Saved.SaveToFile(Path.Combine(Folder, "abc.inc"), Form.LabelFontHeight)
        Assert.Matches("^Font Height \(px\): \d+, Program Space used: \d+ Bytes", Form.LabelFontHeight.Text)
        Dim Lines() As String = File.ReadAllLines(Path.Combine(Folder, "abc.inc"))
        ' The .inc output opens with a label taken from the file name and a comment giving font,
        ' size and threshold. A Data line starting with the height comes next, and the codes 65,
        ' 66 and 67 appear as their own Data line.
        Assert.Matches("^abc: +' DejaVu Sans, 12pt, Threshold: 127$", Lines(0))
        Assert.StartsWith("Data " & Saved.Height & " ", Lines(1))
        Assert.Contains("Data 65, 66, 67", Lines)

        Saved.SaveToFile(Path.Combine(Folder, "abc.dat"))
        Dim Binary() As Byte = File.ReadAllBytes(Path.Combine(Folder, "abc.dat"))
        ' The .dat file is binary: six header bytes end with the glyph count 3 and the three
        ' codes, and the first glyph's width byte comes next.
        Assert.Equal(New Byte() {CByte(Saved.Height), 16, 3, 65, 66, 67}, Binary.Take(6))
        Assert.Equal(CByte(Saved.Chars(0).Width), Binary(6))
        ' Each glyph takes one width byte plus Width bytes per 8-row band, and Bands rounds the
        ' height up. For example, height 19 gives (19 + 7) \ 8 = 3 bands, so a 10-wide glyph takes
        ' 1 + 30 bytes.
        Dim Bands As Integer = CInt((Saved.Height + 7) \ 8)
        Assert.Equal(6 + Saved.Chars.Sum(Function(Glyph) 1 + CInt(Glyph.Width) * Bands), Binary.Length)
    End Sub

    <Fact>
    Public Sub NewSpacingIsSavedWithoutUnderline()
        ' The spacing value appears on the third line of the .inc, with a comment naming it in
        ' pixels.
        Form.TextBoxCharsetRanges.Text = "65-67"
        Form.NumericUpDownSpacing.Value = 4
        UsedFont(Form).SaveToFile(Path.Combine(Folder, "spacing.inc"))
        Dim Lines() As String = File.ReadAllLines(Path.Combine(Folder, "spacing.inc"))
        Assert.Matches("^Data 19 +' Spacing: 4px$", Lines(2))
    End Sub

    <Fact>
    Public Sub NegativeSpacingRendersEveryGlyph()
        SelectFont("DejaVu Sans")
        ' Negative spacing, alone and with underline on, must still render all 95 glyphs, and the
        ' saved file records -3 on its third line.
        Form.NumericUpDownSpacing.Value = -1
        Form.NumericUpDownHeight.Value = 13
        Assert.Equal(95, UsedFont(Form).Chars.Count)
        Form.NumericUpDownSpacing.Value = -3
        Form.CheckBoxUnderline.Checked = True
        Assert.Equal(95, UsedFont(Form).Chars.Count)
        Form.TextBoxCharsetRanges.Text = "65-66"
        UsedFont(Form).SaveToFile(Path.Combine(Folder, "negative.inc"))
        Assert.Matches("^Data 12 +' Spacing: -3px$", File.ReadAllLines(Path.Combine(Folder, "negative.inc"))(2))
    End Sub

    <Fact>
    Public Sub CharsetsWithTallOrNoInkRender()
        SelectFont("DejaVu Sans")
        ' Preset 1 yields 224 glyphs. "9-65" includes control codes below space, and "32" holds
        ' only the blank space; each must still give one glyph per charset character and a
        ' positive height.
        Form.ComboBoxCharsetRanges.SelectedIndex = 1
        Assert.Equal(224, UsedFont(Form).Chars.Count)
        For Each Ranges As String In {"9-65", "32"}
            Form.TextBoxCharsetRanges.Text = Ranges
            Assert.Equal(Form.TextBoxCharset.Text.Length, UsedFont(Form).Chars.Count)
        Next
        Assert.True(UsedFont(Form).Height > 0)
    End Sub

    <Fact>
    Public Sub OpenBringsBackSettingsAndEdits()
        ' Settings and a hand edit are saved, then loaded into a second window whose Bold box is
        ' checked first, to show the opened file overrides it.
        SelectFont("DejaVu Sans")
        Form.NumericUpDownHeight.Value = 14
        Form.CheckBoxItalic.Checked = True
        Form.NumericUpDownSpacing.Value = 3
        Form.NumericUpDownFontConvertThreshold.Value = 100
        Form.TextBoxCharsetRanges.Text = "65-67, 130"
        Form.ListBoxCharset.SelectedIndex = 1
        Form.NumericUpDownCharConvertThreshold.Value = 200
        Dim Edited As ProportionalFont.CharData = UsedFont(Form).Chars(1)
        ' Flipping pixel (0, 0) makes the saved data differ from a plain render.
        Edited.PixelData(0, 0) = Not Edited.PixelData(0, 0)
        Dim FileName As String = Path.Combine(Folder, "open.inc")
        UsedFont(Form).SaveToFile(FileName)

        Using Other As Form1 = ShowForm()
            Other.CheckBoxBold.Checked = True
            ' As ButtonOpenFont_Click does once its dialog is answered.
            Dim Opened As ProportionalFont = ProportionalFont.OpenFromFile(FileName)
            ' This puts the opened font into the window and calls the private UpdatePreview with
            ' False, which, as the asserts show, copies the font's settings back into the
            ' controls.
            UsedFontField.SetValue(Other, Opened)
            GetType(Form1).GetMethod("UpdatePreview", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Other, {False})
            Assert.Equal("DejaVu Sans", CType(Other.ComboBoxFont.SelectedItem, Drawing.Font).Name)
            Assert.Equal(14D, Other.NumericUpDownHeight.Value)
            Assert.True(Other.CheckBoxItalic.Checked)
            Assert.False(Other.CheckBoxBold.Checked)
            Assert.Equal(3D, Other.NumericUpDownSpacing.Value)
            Assert.Equal(100D, Other.NumericUpDownFontConvertThreshold.Value)
            Assert.Equal("ABCé", Other.TextBoxCharset.Text)
            Assert.Equal("65-67, 130", Other.TextBoxCharsetRanges.Text)
            Assert.Equal(4, Other.ListBoxCharset.Items.Count)
            Assert.Equal(200, Opened.Chars(1).Threshold)
            Assert.Equal(Edited.PixelData, Opened.Chars(1).PixelData)
        End Using
        ' OpenFromFile returns Nothing for a path where no file was written, rather than throwing.
        Assert.Null(ProportionalFont.OpenFromFile(Path.Combine(Folder, "missing.inc")))
    End Sub
End Class
