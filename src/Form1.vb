Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Reflection

''' <summary>
''' Main form class of the application
''' </summary>
Public Class Form1
    ''' <summary>
    ''' Re-entrancy guard for TextBoxCharset_TextChanged, which rewrites TextBoxCharset.Text itself;
    ''' while it is False the handler returns at once instead of recursing.
    ''' </summary>
    Private ChangeCharset As Boolean = True
    ''' <summary>
    ''' Normalized charset from the previous TextBoxCharset_TextChanged run. If the preview text
    ''' still equals it, the preview was showing the whole charset and is made to follow the new
    ''' one.
    ''' </summary>
    Private OldCharSet As String = ""
    ''' <summary>
    ''' Font data being edited. Every UpdatePreview(True) replaces it with a new ProportionalFont;
    ''' ButtonOpenFont_Click replaces it with a loaded one. The char list, editor panel and
    ''' width/threshold controls all index into its Chars.
    ''' </summary>
    Private UsedFont As ProportionalFont
    ''' <summary>
    ''' Set while controls are filled from code, so their change handlers (UpdatePreview and the
    ''' per-char threshold handler) do nothing instead of rebuilding the font or re-rendering a
    ''' glyph.
    ''' </summary>
    Private SuspendUpdate As Boolean = False

    ''' <summary>
    ''' Self-update handoff: with "/update &lt;path&gt;" the process copies its own executable over
    ''' &lt;path&gt;, starts it and exits. Without it, a leftover copy named like this assembly in
    ''' the temp folder is deleted once other instances have exited.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Updater
        Dim ParametersOk As Boolean = False
        Dim myNewFilePath As String = ""
        ' Only the argument right after "/update" is taken as the target path, with quotes
        ' stripped; any later arguments are ignored.
        For Each arg As String In My.Application.CommandLineArgs
            If ParametersOk Then
                myNewFilePath = arg.Replace("""", "")
                Exit For
            Else
                If arg.ToLower = "/update" Then
                    ParametersOk = True
                End If
            End If
        Next
        If ParametersOk Then
            ' Other processes with the same name still hold their executable open, so each one is
            ' waited for before its file is deleted or overwritten.
            Dim MyProcs() As System.Diagnostics.Process = System.Diagnostics.Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess.ProcessName)
            If MyProcs.Length > 1 Then
                For Each MyProc As System.Diagnostics.Process In MyProcs
                    If Not MyProc.Id = System.Diagnostics.Process.GetCurrentProcess.Id Then
                        MyProc.WaitForExit()
                    End If
                Next
            End If
            ' Delete before Copy because File.Copy without the overwrite flag throws if the target
            ' exists.
            File.Delete(myNewFilePath)
            File.Copy(Path.Combine(My.Application.Info.DirectoryPath, My.Application.Info.AssemblyName & ".exe"), myNewFilePath)
            Process.Start(myNewFilePath)
            Application.Exit()
        Else
            If File.Exists(Path.Combine(Path.GetTempPath, My.Application.Info.AssemblyName & ".exe")) Then
                Dim MyProcs() As System.Diagnostics.Process = System.Diagnostics.Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess.ProcessName)
                If MyProcs.Length > 1 Then
                    For Each MyProc As System.Diagnostics.Process In MyProcs
                        If Not MyProc.Id = System.Diagnostics.Process.GetCurrentProcess.Id Then
                            MyProc.WaitForExit()
                        End If
                    Next
                End If
                File.Delete(Path.Combine(Path.GetTempPath, My.Application.Info.AssemblyName & ".exe"))
            End If
        End If

        ' Appends major.minor, so a title "Font Converter" with version 2.3 becomes "Font
        ' Converter 2.3".
        Me.Text = Me.Text & " " & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor
        ' The order matters. Items must exist before SelectedIndex can be set, and selecting index
        ' 0 fires SelectedIndexChanged, which calls UpdatePreview. UpdateCharSet fills
        ' TextBoxCharset from the ranges box, and its TextChanged sorts the result.
        BindComboBox()
        ComboBoxFont.SelectedIndex = 0
        UpdateCharSet()
        TextBoxPreview.Text = TextBoxCharset.Text
        NumericUpDownHeight.Increment = 0.5D
        ' Overrides the 25 set in BindComboBox, so the list draws 20-pixel rows.
        ComboBoxFont.ItemHeight = 20
        UpdatePreview()

        'Autoupdater
        AutoUpdaterDotNET.AutoUpdater.Arguments = "/update """ & Path.Combine(My.Application.Info.DirectoryPath, My.Application.Info.AssemblyName & ".exe") & """"
        ' The Arguments set just above make the updater relaunch with "/update" and this
        ' executable's full quoted path, which is the case handled at the top of this method.
        AutoUpdaterDotNET.AutoUpdater.Start("https://www.fontupdates.example/downloads/fontconverter/updates.xml")
    End Sub

    ''' <summary>
    ''' Fills the font combo with one 14pt Font per installed family in the first style it offers
    ''' (regular, then bold, then italic). If a family has none of the three, the Font from the
    ''' previous loop pass is added again, or Nothing for the first family.
    ''' </summary>
    Private Sub BindComboBox()
        ' Owner drawing lets ComboBoxFont_DrawItem render each family name in its own face.
        ComboBoxFont.DrawMode = DrawMode.OwnerDrawFixed
        ComboBoxFont.Font = New Drawing.Font("Microsoft Sans Serif, 11.25pt", 11.25)
        ComboBoxFont.ItemHeight = 25

        Dim oFontFamily As Drawing.FontFamily
        Dim oFont As Drawing.Font = Nothing
        Dim oFonts As New Drawing.Text.InstalledFontCollection
        For Each oFontFamily In oFonts.Families
            If oFontFamily.IsStyleAvailable(FontStyle.Regular) Then
                oFont = New Drawing.Font(oFontFamily, 14, FontStyle.Regular)
            ElseIf oFontFamily.IsStyleAvailable(FontStyle.Bold) Then
                oFont = New Drawing.Font(oFontFamily, 14, FontStyle.Bold)
            ElseIf oFontFamily.IsStyleAvailable(FontStyle.Italic) Then
                oFont = New Drawing.Font(oFontFamily, 14, FontStyle.Italic)
            End If
            ComboBoxFont.Items.Add(oFont)
        Next
    End Sub

    Private Sub ComboBoxFont_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles ComboBoxFont.DrawItem
        ' Background and focus are drawn before the index test, so the edit area is painted even
        ' when no item is selected (Index is -1).
        e.DrawBackground()

        If e.State And DrawItemState.Focus Then
            e.DrawFocusRectangle()
        End If
        If e.Index < 0 Then Exit Sub

        Dim brush As Brush = Nothing
        Try
            brush = New SolidBrush(e.ForeColor)
            e.Graphics.DrawString(CType(ComboBoxFont.Items(e.Index), Drawing.Font).Name, CType(ComboBoxFont.Items(e.Index), Drawing.Font), brush, e.Bounds)
        Finally
            ' The brush is disposed in Finally so a DrawString failure on an odd font does not
            ' leak a GDI handle.
            If brush IsNot Nothing Then brush.Dispose()
            brush = Nothing
        End Try
    End Sub
    Private Sub ComboBoxFont_Format(ByVal sender As Object, ByVal e As System.Windows.Forms.ListControlConvertEventArgs) Handles ComboBoxFont.Format
        ' Font.ToString has the form "[Font: Name=Arial, Size=14, ...]". Splitting on "=" takes
        ' "Arial, Size", and splitting that on "," leaves "Arial" as the displayed text.
        e.Value = e.Value.ToString.Split("="c)(1).Split(","c)(0)
    End Sub

    Private Sub TextBoxCharsetRanges_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBoxCharsetRanges.TextChanged
        UpdateCharSet()
    End Sub

    ''' <summary>
    ''' Turns the ranges text into characters. Each comma-separated entry is a byte or a "from-to"
    ''' pair; reversed pairs are swapped. Entries that are not 0-255 numbers are skipped. Each byte
    ''' is decoded through code page 850. Example: "32, 65-67" gives " ABC".
    ''' </summary>
    Private Sub UpdateCharSet()
        Dim MyEnc As Encoding = Encoding.GetEncoding("ibm850")
        Dim CharSetRanges() As String = TextBoxCharsetRanges.Text.Split(","c)
        Dim NewCharset As String = ""
        For Each CharSetRange As String In CharSetRanges
            Dim CharCodes() As String = CharSetRange.Split("-"c)
            Dim StartCode, EndCode As Byte
            If Byte.TryParse(CharCodes(0).Trim, StartCode) Then
                If CharSetRange.Contains("-") Then
                    ' For "10-" or "-5" one side fails TryParse and the whole entry is dropped; a
                    ' third "-" part is ignored.
                    If Byte.TryParse(CharCodes(1).Trim, EndCode) Then
                        If StartCode > EndCode Then
                            Dim Temp As Byte = StartCode
                            StartCode = EndCode
                            EndCode = Temp
                        End If
                        ' Integer loop variable so a range ending at 255 can step past it; a Byte
                        ' counter would overflow at 256.
                        For i As Integer = StartCode To EndCode
                            NewCharset += MyEnc.GetString(New Byte() {CType(i, Byte)})
                        Next
                    End If
                Else
                    NewCharset += MyEnc.GetString(New Byte() {StartCode})
                End If
            End If
        Next
        ' Setting the text fires TextBoxCharset_TextChanged, which removes duplicates, sorts and
        ' rebuilds the font.
        TextBoxCharset.Text = NewCharset
    End Sub

    ''' <summary>
    ''' Inverse of UpdateCharSet: encodes each char to its code-page byte and collapses ascending
    ''' runs into "a-b" entries. EndCode holds the previous byte plus one, so a run continues while
    ''' the next byte equals it. StartCode 0 means no run yet, so a char encoding to 0 is never
    ''' written.
    ''' </summary>
    Private Sub UpdateCharSetRanges()
        Dim MyEnc As Encoding = Encoding.GetEncoding("ibm850")
        Dim ActualChar As Byte = 0
        Dim StartCode As Byte = 0
        Dim EndCode As Integer = 0
        Dim NewCharSetRanges As String = ""
        For i As Integer = 0 To TextBoxCharset.Text.Length - 1
            ActualChar = MyEnc.GetBytes(TextBoxCharset.Text.Substring(i, 1))(0)
            ' Trace for " ABCE" (32,65,66,67,69): 65 breaks the run and emits "32", 66 and 67
            ' extend it, 69 emits "65-67", and the tail emits "69", giving "32, 65-67, 69".
            If EndCode <> ActualChar Then
                If StartCode <> 0 Then
                    If StartCode = EndCode - 1 Then
                        NewCharSetRanges += StartCode & ", "
                    Else
                        NewCharSetRanges += StartCode & "-" & EndCode - 1 & ", "
                    End If
                End If
                StartCode = ActualChar
            End If
            ' EndCode is Integer, so 255 + 1 does not overflow.
            EndCode = ActualChar + 1
        Next
        If StartCode <> 0 Then
            If StartCode = EndCode - 1 Then
                NewCharSetRanges += StartCode & ", "
            Else
                ' After the loop ActualChar is the last byte, which equals EndCode - 1.
                NewCharSetRanges += StartCode & "-" & ActualChar & ", "
            End If
        End If

        ' Strips the trailing ", " left by the last entry.
        TextBoxCharsetRanges.Text = NewCharSetRanges.TrimEnd(" "c, ","c)
    End Sub

    Private Sub TextBoxCharset_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxCharset.TextChanged
        If ChangeCharset Then
            ChangeCharset = False
            Dim myPreviewChars As String = ""

            'Preview unterstützt nur Zeichen in der Charset-Liste => unnötige entfernen
            For Each c As Char In TextBoxPreview.Text
                If TextBoxCharset.Text.Contains(c) Then
                    myPreviewChars = myPreviewChars & c
                End If
            Next c
            If TextBoxCharset.Text <> "" Then
                'Zeichen nach Code sortieren und doppelte entfernen
                Dim newText As String = TextBoxCharset.Text.Substring(0, 1)
                ' Keeps the first occurrence of each char; a later one is dropped when it already
                ' appears in the text before it.
                For i As Integer = 1 To TextBoxCharset.Text.Length - 1
                    If Not TextBoxCharset.Text.Substring(0, i).Contains(TextBoxCharset.Text.Substring(i, 1)) Then
                        newText = newText & TextBoxCharset.Text.Substring(i, 1)
                    End If
                Next
                Dim temp As Char() = newText.ToCharArray()
                ' Array.Sort orders chars by UTF-16 value. For code-page characters above 127 this
                ' need not match their byte order, which is what UpdateCharSetRanges groups by.
                Array.Sort(Of Char)(temp)
                newText = New String(temp)
                ' Fires this handler again, but ChangeCharset is False, so that call returns
                ' immediately.
                TextBoxCharset.Text = newText
            End If

            ' Rebuilds UsedFont from the normalized charset before the guard is lifted.
            UpdatePreview()
            ChangeCharset = True
            If OldCharSet = TextBoxPreview.Text Then
                myPreviewChars = TextBoxCharset.Text
            End If
            TextBoxPreview.Text = myPreviewChars
            OldCharSet = TextBoxCharset.Text
        End If

    End Sub

    Private Sub TextBoxCharset_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxCharset.KeyPress
        ' Blocks typing a char that is already present; pasted duplicates are removed by
        ' TextChanged instead.
        If TextBoxCharset.Text.Contains(e.KeyChar) Then e.Handled = True
    End Sub

    Private Sub ComboBoxCharsetRanges_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBoxCharsetRanges.SelectedIndexChanged
        ' Each preset is a ranges string in the syntax UpdateCharSet parses. Setting it fires
        ' TextBoxCharsetRanges_TextChanged, which rebuilds the charset.
        Select Case ComboBoxCharsetRanges.SelectedIndex
            Case 0
                TextBoxCharsetRanges.Text = "32-126"
            Case 1
                TextBoxCharsetRanges.Text = "32-255"
            Case 2
                TextBoxCharsetRanges.Text = "32, 65-90, 97-122"
            Case 3
                TextBoxCharsetRanges.Text = "32-34, 44, 46, 58, 63, 65-90, 97-122"
            Case 4
                TextBoxCharsetRanges.Text = "32, 48-57"
            Case 5
                TextBoxCharsetRanges.Text = "32, 40-57, 60-62, 94"
        End Select
    End Sub

    Private Sub ButtonUpdateCharsetFromPreview_Click(sender As System.Object, e As System.EventArgs) Handles ButtonUpdateCharsetFromPreview.Click
        ' The preview text goes through TextBoxCharset_TextChanged, so duplicates are dropped and
        ' the result is sorted.
        TextBoxCharset.Text = TextBoxPreview.Text
    End Sub

    Private Sub ButtonUpdatePreviewFromCharset_Click(sender As System.Object, e As System.EventArgs) Handles ButtonUpdatePreviewFromCharset.Click
        TextBoxPreview.Text = TextBoxCharset.Text
    End Sub

    ''' <summary>
    ''' With UpdateFont True, builds a fresh ProportionalFont from the controls and renders it. With
    ''' False, it copies a loaded UsedFont into the controls instead. Either way it refills the char
    ''' list and preview.
    ''' </summary>
    Private Sub UpdatePreview(Optional ByVal UpdateFont As Boolean = True)
        If ComboBoxFont.SelectedIndex > -1 And Not SuspendUpdate Then
            Dim ActSel As Integer = ListBoxCharset.SelectedIndex
            Dim FontFamily As String = ""
            Dim FontStyle As Drawing.FontStyle
            If UpdateFont Then
                FontStyle = Drawing.FontStyle.Regular
                ' Bold, Italic and Underline are distinct flag bits and each is added at most
                ' once, so += works like Or here.
                If CheckBoxBold.Checked Then FontStyle += Drawing.FontStyle.Bold
                If CheckBoxItalic.Checked Then FontStyle += Drawing.FontStyle.Italic
                If CheckBoxUnderline.Checked Then FontStyle += Drawing.FontStyle.Underline
                FontFamily = CType(ComboBoxFont.Items(ComboBoxFont.SelectedIndex), Drawing.Font).Name


                UsedFont = New ProportionalFont
            Else
                ' Setting the height, checkboxes and combo below fires their handlers, which call
                ' UpdatePreview. SuspendUpdate makes those calls return so the loaded font is not
                ' rebuilt.
                SuspendUpdate = True
                FontFamily = UsedFont.FontName
                FontStyle = UsedFont.Style
                NumericUpDownHeight.Value = CDec(UsedFont.Size)

            End If
            Dim MyFont As Drawing.Font = New Drawing.Font(FontFamily, NumericUpDownHeight.Value, FontStyle)

            ' ProportionalFont is compared with IsNot Nothing, so it is a class. This is the same
            ' object as UsedFont, and the assignments below change UsedFont itself.
            Dim SelectedFontInfo As ProportionalFont = UsedFont
            If UpdateFont Then
                SelectedFontInfo.Charset = TextBoxCharset.Text
                SelectedFontInfo.FontName = FontFamily
                SelectedFontInfo.Style = FontStyle
                SelectedFontInfo.Size = NumericUpDownHeight.Value
                SelectedFontInfo.Spacing = NumericUpDownSpacing.Value
                SelectedFontInfo.Threshold = NumericUpDownFontConvertThreshold.Value
                SelectedFontInfo.UpdateFontData()
            Else
                NumericUpDownSpacing.Value = CType(SelectedFontInfo.Spacing, Decimal)
                NumericUpDownFontConvertThreshold.Value = CType(SelectedFontInfo.Threshold, Decimal)
                Dim FontItem As Drawing.Font = New Drawing.Font(FontFamily, 14, Drawing.FontStyle.Regular)
                ' Font equality compares family, size, style and unit. A loaded family is selected
                ' only if its combo entry was also created as 14pt Regular; otherwise the
                ' selection is cleared.
                If ComboBoxFont.Items.Contains(FontItem) Then
                    ComboBoxFont.SelectedItem = FontItem
                Else
                    ComboBoxFont.SelectedItem = Nothing
                End If
                CheckBoxBold.Checked = CBool(FontStyle And Drawing.FontStyle.Bold)
                CheckBoxItalic.Checked = CBool(FontStyle And Drawing.FontStyle.Italic)
                CheckBoxUnderline.Checked = CBool(FontStyle And Drawing.FontStyle.Underline)
                TextBoxCharset.Text = SelectedFontInfo.Charset
                UpdateCharSetRanges()
            End If
            ListBoxCharset.Items.Clear()
            For Each CharData As ProportionalFont.CharData In SelectedFontInfo.Chars
                ' Entries look like "065 - A" and keep the order of Chars, so a list index is also
                ' a Chars index. Asc uses the current ANSI code page, so for chars above 127 the
                ' number can differ from the code-page 850 byte.
                ListBoxCharset.Items.Add(Asc(CharData.Character).ToString("000") & " - " & CharData.Character)
            Next
            ' Restores the previous selection, or the first char if none, when the new list is
            ' long enough. This fires ListBoxCharset_SelectedIndexChanged and loads that char into
            ' the editor.
            If ActSel = -1 Then ActSel = 0
            If ListBoxCharset.Items.Count > ActSel Then ListBoxCharset.SelectedIndex = ActSel
            LabelFontHeight.Text = "Font Height (px): " & SelectedFontInfo.Height
            SelectedFontInfo = Nothing
            ' The preview box shows the installed system font at the chosen size and style, not
            ' the rendered bitmaps.
            TextBoxPreview.Font = MyFont
            If Not UpdateFont Then
                SuspendUpdate = False
            End If
        End If
    End Sub


    Private Sub ComboBoxFont_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxFont.SelectedIndexChanged
        UpdatePreview()
    End Sub

    Private Sub CheckBoxBold_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxBold.CheckedChanged
        UpdatePreview()
    End Sub

    Private Sub CheckBoxItalic_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxItalic.CheckedChanged
        UpdatePreview()
    End Sub

    Private Sub CheckBoxUnderline_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxUnderline.CheckedChanged
        UpdatePreview()
    End Sub

    ''' <summary>
    ''' Rebuilding on Leave as well as ValueChanged also catches a value typed into the box.
    ''' </summary>
    Private Sub NumericUpDownHeight_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDownHeight.Leave
        UpdatePreview()
    End Sub

    Private Sub NumericUpDownHeight_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDownHeight.ValueChanged
        UpdatePreview()
    End Sub

    Private Sub NumericUpDownFontConvertThreshold_ValueChanged(sender As System.Object, e As System.EventArgs) Handles NumericUpDownFontConvertThreshold.ValueChanged
        UpdatePreview()
    End Sub

    Private Sub NumericUpDownSpacing_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDownSpacing.Leave
        If CheckBoxUnderline.Checked Then
            UpdatePreview()
        End If
    End Sub

    ''' <summary>
    ''' A spacing change rebuilds the glyphs only when underline is on. Otherwise only
    ''' UsedFont.Spacing is updated, and per-char edits survive.
    ''' </summary>
    Private Sub NumericUpDownSpacing_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDownSpacing.ValueChanged
        If CheckBoxUnderline.Checked Then
            UpdatePreview()
        ElseIf UsedFont IsNot Nothing Then
            UsedFont.Spacing = NumericUpDownSpacing.Value
        End If
    End Sub

    Private Sub ListBoxCharset_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ListBoxCharset.SelectedIndexChanged
        If ListBoxCharset.SelectedIndex > -1 Then
            ' The list index maps straight to UsedFont.Chars, as filled in UpdatePreview.
            Dim CharToEdit As ProportionalFont.CharData = UsedFont.Chars(ListBoxCharset.SelectedIndex)
            PanelCharEditor.Invalidate()
            ' Setting the width text fires TextBoxCharWidth_TextChanged, which writes the same
            ' width back.
            TextBoxCharWidth.Text = CharToEdit.Width
            ' Keeps NumericUpDownCharConvertThreshold_ValueChanged from re-rendering the char just
            ' because it was selected.
            SuspendUpdate = True
            NumericUpDownCharConvertThreshold.Value = CharToEdit.Threshold
            SuspendUpdate = False
        End If
    End Sub

    ''' <summary>
    ''' Draws the selected glyph as a grid of zoomed cells, black for set pixels and white for clear
    ''' ones. The panel is resized to Zoom times the char width and font height.
    ''' </summary>
    Private Sub PanelCharEditor_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PanelCharEditor.Paint
        If ListBoxCharset.SelectedIndex > -1 Then
            Dim CharToEdit As ProportionalFont.CharData = UsedFont.Chars(ListBoxCharset.SelectedIndex)
            Dim Zoom As Integer = CInt(NumericUpDownZoom.Value)
            Dim GridSpacing As Integer = 0
            ' Above zoom 2 a 1-pixel grid is shown, and each cell is inset by one pixel. At zoom
            ' 4, column 2 starts at x1 = 8 and is filled from 9 with width 3, and its grid
            ' rectangle spans 8 to 12.
            If Zoom > 2 Then GridSpacing = 1
            PanelCharEditor.Width = Zoom * CharToEdit.Width
            PanelCharEditor.Height = Zoom * UsedFont.Height
            Dim MyBrush As Brush
            With e.Graphics
                Dim BlackBrush = Brushes.Black
                Dim WhiteBrush = Brushes.White
                Dim GridColorPen = Pens.LightGray

                Dim x1, y1 As Integer
                For x As Integer = 0 To CharToEdit.Width - 1
                    For y As Integer = 0 To UsedFont.Height - 1
                        If CharToEdit.PixelData(x, y) Then
                            MyBrush = BlackBrush
                        Else
                            MyBrush = WhiteBrush
                        End If
                        x1 = x * Zoom
                        y1 = y * Zoom
                        .FillRectangle(MyBrush, x1 + GridSpacing, y1 + GridSpacing, Zoom - GridSpacing, Zoom - GridSpacing)
                        If GridSpacing = 1 Then
                            .DrawRectangle(GridColorPen, x1, y1, Zoom, Zoom)
                        End If
                    Next
                Next
            End With


        End If
    End Sub

    ''' <summary>
    ''' Maps the click to a cell by floor division, e.g. zoom 8 and click (19, 5) give cell (2, 0).
    ''' The left button sets the pixel and any other button clears it.
    ''' </summary>
    Private Sub PanelCharEditor_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PanelCharEditor.MouseClick
        If ListBoxCharset.SelectedIndex > -1 Then
            Dim CharToEdit As ProportionalFont.CharData = UsedFont.Chars(ListBoxCharset.SelectedIndex)
            Dim Zoom As Integer = CInt(NumericUpDownZoom.Value)
            Dim xpos As Integer = CInt(Math.Floor(e.X / Zoom))
            Dim ypos As Integer = CInt(Math.Floor(e.Y / Zoom))

            ' Tested against PixelData's bounds, not the char's Width, so clicks beyond the array
            ' do nothing.
            If xpos <= CharToEdit.PixelData.GetUpperBound(0) And ypos <= CharToEdit.PixelData.GetUpperBound(1) Then
                CharToEdit.PixelData(xpos, ypos) = CBool(e.Button = Windows.Forms.MouseButtons.Left)
                PanelCharEditor.Invalidate()
            End If

        End If
    End Sub

    Private Sub NumericUpDownZoom_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDownZoom.ValueChanged
        PanelCharEditor.Invalidate()
    End Sub

    ''' <summary>
    ''' UInteger minus the Integer literal 1 is computed as Long, so 0 becomes "-1". That text then
    ''' fails UInteger.TryParse in TextBoxCharWidth_TextChanged, and the width is left unchanged.
    ''' </summary>
    Private Sub ButtonLowerCharWidth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonLowerCharWidth.Click
        Dim NewWidth As UInteger = 0
        If UInteger.TryParse(TextBoxCharWidth.Text, NewWidth) Then
            TextBoxCharWidth.Text = NewWidth - 1
        End If
    End Sub

    Private Sub ButtonRaiseCharWidth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRaiseCharWidth.Click
        Dim NewWidth As UInteger = 0
        If UInteger.TryParse(TextBoxCharWidth.Text, NewWidth) Then
            TextBoxCharWidth.Text = NewWidth + 1
        End If
    End Sub

    ''' <summary>
    ''' Writes any valid non-negative width to the selected char. Text that does not parse is
    ''' ignored, leaving the old width.
    ''' </summary>
    Private Sub TextBoxCharWidth_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxCharWidth.TextChanged
        If ListBoxCharset.SelectedIndex > -1 Then
            Dim NewWidth As UInteger = 0
            If UInteger.TryParse(TextBoxCharWidth.Text, NewWidth) Then
                UsedFont.Chars(ListBoxCharset.SelectedIndex).Width = NewWidth
                PanelCharEditor.Invalidate()
            End If
        End If
    End Sub

    Private Sub NumericUpDownCharConvertThreshold_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDownCharConvertThreshold.ValueChanged
        If ListBoxCharset.SelectedIndex > -1 And Not SuspendUpdate Then
            ' Re-renders just this char with its own threshold through UpdateChar. The width box
            ' is then refreshed from the char afterwards.
            Dim ChangedChar As ProportionalFont.CharData = UsedFont.Chars(ListBoxCharset.SelectedIndex)
            ChangedChar.Threshold = NumericUpDownCharConvertThreshold.Value
            UsedFont.UpdateChar(ChangedChar)
            TextBoxCharWidth.Text = ChangedChar.Width
            PanelCharEditor.Invalidate()
        End If
    End Sub

    Private Sub LinkLabelHelp_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelHelp.LinkClicked
        Process.Start("http://help.example/wiki/index.php/Bascom_Proportional_Fonts")
    End Sub

    ''' <summary>
    ''' Writes the embedded ProportionalFont.inc resource into the chosen folder, overwriting any
    ''' existing file. If the resource is missing, GetManifestResourceStream returns Nothing and
    ''' CopyTo throws. That error, like any file error, is shown in a message box.
    ''' </summary>
    Private Sub ButtonLibraryExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonLibraryExport.Click
        If FolderBrowserDialogBascomExport.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Try
                Using s As Stream = Assembly.GetExecutingAssembly.GetManifestResourceStream("FontConverter.ProportionalFont.inc"), _
                      fs As FileStream = New FileStream(Path.Combine(FolderBrowserDialogBascomExport.SelectedPath, "ProportionalFont.inc"), FileMode.Create, FileAccess.Write)
                    s.CopyTo(fs)
                    fs.Close()
                End Using
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End If

    End Sub

    Private Sub ButtonExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExit.Click
        Application.Exit()
    End Sub

    Private Sub ButtonOpenFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOpenFont.Click
        If OpenFileDialogFont.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' If loading returns Nothing the old UsedFont stays. UpdatePreview(False) still runs
            ' and reloads the controls from it.
            Dim NewFont As ProportionalFont = ProportionalFont.OpenFromFile(OpenFileDialogFont.FileName)
            If NewFont IsNot Nothing Then UsedFont = NewFont
            UpdatePreview(False)
        End If
    End Sub

    ''' <summary>
    ''' Saves the current font to a file chosen by the user
    ''' </summary>
    Private Sub ButtonSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSave.Click
        ' Builds the default name from the font name, size and style letters. The extension is
        ' taken from the previous file name, or ".inc" if it has none. Example: "Arial Black",
        ' 12.0, bold and italic gives "Arial Black_12pt_bi", then "ArialBlack_12pt_bi.inc"; a size
        ' of 10.5 gives "ArialBlack_10_5pt_bi.inc".
        With SaveFileDialogFont
            Dim ApplyExtension As String = IO.Path.GetExtension(SaveFileDialogFont.FileName)
            If ApplyExtension = "" Then ApplyExtension = ".inc"
            Dim SizeText As String = NumericUpDownHeight.Value.ToString
            ' Depending on culture the decimal prints as "12.0" or "12,0"; either whole-number
            ' ending is removed.
            If SizeText.EndsWith(",0") Or SizeText.EndsWith(".0") Then
                SizeText = SizeText.Replace(",0", "").Replace(".0", "")
            End If
            .FileName = UsedFont.FontName & "_" & SizeText & "pt"
            If NumericUpDownHeight.Value.ToString.EndsWith(".0") Then .FileName = .FileName.Replace(".0", "")
            If CheckBoxBold.Checked Or CheckBoxItalic.Checked Or CheckBoxUnderline.Checked Then
                .FileName += "_"
            End If
            If CheckBoxBold.Checked Then .FileName += "b"
            If CheckBoxItalic.Checked Then .FileName += "i"
            If CheckBoxUnderline.Checked Then .FileName += "u"

            ' The extension is appended after this replacement, so its dot survives.
            .FileName = .FileName.Replace("-", "_").Replace(" ", "").Replace(".", "_").Replace(",", "_")
            .FileName += ApplyExtension
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Refreshes the height label before the label is passed to SaveToFile.
                LabelFontHeight.Text = "Font Height (px): " & UsedFont.Height
                UsedFont.SaveToFile(.FileName, LabelFontHeight)
            End If
        End With
    End Sub
End Class
