<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboBoxFont = New System.Windows.Forms.ComboBox()
        Me.NumericUpDownHeight = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CheckBoxBold = New System.Windows.Forms.CheckBox()
        Me.CheckBoxItalic = New System.Windows.Forms.CheckBox()
        Me.CheckBoxUnderline = New System.Windows.Forms.CheckBox()
        Me.TextBoxPreview = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBoxCharset = New System.Windows.Forms.TextBox()
        Me.ButtonSave = New System.Windows.Forms.Button()
        Me.ButtonExit = New System.Windows.Forms.Button()
        Me.SaveFileDialogFont = New System.Windows.Forms.SaveFileDialog()
        Me.LabelFontHeight = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBoxCharsetRanges = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.NumericUpDownSpacing = New System.Windows.Forms.NumericUpDown()
        Me.ComboBoxCharsetRanges = New System.Windows.Forms.ComboBox()
        Me.ButtonUpdateCharsetFromPreview = New System.Windows.Forms.Button()
        Me.ButtonUpdatePreviewFromCharset = New System.Windows.Forms.Button()
        Me.LinkLabelHelp = New System.Windows.Forms.LinkLabel()
        Me.ButtonLibraryExport = New System.Windows.Forms.Button()
        Me.FolderBrowserDialogBascomExport = New System.Windows.Forms.FolderBrowserDialog()
        Me.ButtonOpenFont = New System.Windows.Forms.Button()
        Me.ListBoxCharset = New System.Windows.Forms.ListBox()
        Me.PanelCharEditor = New System.Windows.Forms.Panel()
        Me.NumericUpDownZoom = New System.Windows.Forms.NumericUpDown()
        Me.TextBoxCharWidth = New System.Windows.Forms.TextBox()
        Me.ButtonLowerCharWidth = New System.Windows.Forms.Button()
        Me.ButtonRaiseCharWidth = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.NumericUpDownFontConvertThreshold = New System.Windows.Forms.NumericUpDown()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.NumericUpDownCharConvertThreshold = New System.Windows.Forms.NumericUpDown()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.SplitContainerSettingsEditor = New System.Windows.Forms.SplitContainer()
        Me.PanelEditBox = New System.Windows.Forms.Panel()
        Me.OpenFileDialogFont = New System.Windows.Forms.OpenFileDialog()
        CType(Me.NumericUpDownHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownSpacing, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownZoom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownFontConvertThreshold, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownCharConvertThreshold, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainerSettingsEditor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerSettingsEditor.Panel1.SuspendLayout()
        Me.SplitContainerSettingsEditor.Panel2.SuspendLayout()
        Me.SplitContainerSettingsEditor.SuspendLayout()
        Me.PanelEditBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(0, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(31, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Font:"
        '
        'ComboBoxFont
        '
        Me.ComboBoxFont.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxFont.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ComboBoxFont.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBoxFont.DropDownWidth = 350
        Me.ComboBoxFont.FormattingEnabled = True
        Me.ComboBoxFont.ItemHeight = 13
        Me.ComboBoxFont.Location = New System.Drawing.Point(54, 0)
        Me.ComboBoxFont.Name = "ComboBoxFont"
        Me.ComboBoxFont.Size = New System.Drawing.Size(331, 21)
        Me.ComboBoxFont.TabIndex = 1
        '
        'NumericUpDownHeight
        '
        Me.NumericUpDownHeight.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NumericUpDownHeight.DecimalPlaces = 1
        Me.NumericUpDownHeight.Location = New System.Drawing.Point(445, 3)
        Me.NumericUpDownHeight.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.NumericUpDownHeight.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDownHeight.Name = "NumericUpDownHeight"
        Me.NumericUpDownHeight.Size = New System.Drawing.Size(51, 20)
        Me.NumericUpDownHeight.TabIndex = 2
        Me.NumericUpDownHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumericUpDownHeight.Value = New Decimal(New Integer() {12, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(391, 5)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Size (pt):"
        '
        'CheckBoxBold
        '
        Me.CheckBoxBold.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxBold.AutoSize = True
        Me.CheckBoxBold.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxBold.Location = New System.Drawing.Point(626, 4)
        Me.CheckBoxBold.Name = "CheckBoxBold"
        Me.CheckBoxBold.Size = New System.Drawing.Size(51, 17)
        Me.CheckBoxBold.TabIndex = 4
        Me.CheckBoxBold.Text = "Bold"
        Me.CheckBoxBold.UseVisualStyleBackColor = True
        '
        'CheckBoxItalic
        '
        Me.CheckBoxItalic.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxItalic.AutoSize = True
        Me.CheckBoxItalic.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxItalic.Location = New System.Drawing.Point(683, 4)
        Me.CheckBoxItalic.Name = "CheckBoxItalic"
        Me.CheckBoxItalic.Size = New System.Drawing.Size(48, 17)
        Me.CheckBoxItalic.TabIndex = 5
        Me.CheckBoxItalic.Text = "Italic"
        Me.CheckBoxItalic.UseVisualStyleBackColor = True
        '
        'CheckBoxUnderline
        '
        Me.CheckBoxUnderline.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxUnderline.AutoSize = True
        Me.CheckBoxUnderline.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxUnderline.Location = New System.Drawing.Point(737, 4)
        Me.CheckBoxUnderline.Name = "CheckBoxUnderline"
        Me.CheckBoxUnderline.Size = New System.Drawing.Size(71, 17)
        Me.CheckBoxUnderline.TabIndex = 6
        Me.CheckBoxUnderline.Text = "Underline"
        Me.CheckBoxUnderline.UseVisualStyleBackColor = True
        '
        'TextBoxPreview
        '
        Me.TextBoxPreview.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxPreview.Location = New System.Drawing.Point(54, 119)
        Me.TextBoxPreview.Multiline = True
        Me.TextBoxPreview.Name = "TextBoxPreview"
        Me.TextBoxPreview.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBoxPreview.Size = New System.Drawing.Size(748, 102)
        Me.TextBoxPreview.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(0, 122)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(48, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Preview:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(0, 59)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(46, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Charset:"
        '
        'TextBoxCharset
        '
        Me.TextBoxCharset.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxCharset.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxCharset.Location = New System.Drawing.Point(54, 55)
        Me.TextBoxCharset.Multiline = True
        Me.TextBoxCharset.Name = "TextBoxCharset"
        Me.TextBoxCharset.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBoxCharset.Size = New System.Drawing.Size(748, 58)
        Me.TextBoxCharset.TabIndex = 10
        '
        'ButtonSave
        '
        Me.ButtonSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonSave.Location = New System.Drawing.Point(679, 546)
        Me.ButtonSave.Name = "ButtonSave"
        Me.ButtonSave.Size = New System.Drawing.Size(86, 23)
        Me.ButtonSave.TabIndex = 11
        Me.ButtonSave.Text = "Save font..."
        Me.ButtonSave.UseVisualStyleBackColor = True
        '
        'ButtonExit
        '
        Me.ButtonExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonExit.Location = New System.Drawing.Point(772, 546)
        Me.ButtonExit.Name = "ButtonExit"
        Me.ButtonExit.Size = New System.Drawing.Size(43, 23)
        Me.ButtonExit.TabIndex = 12
        Me.ButtonExit.Text = "Exit"
        Me.ButtonExit.UseVisualStyleBackColor = True
        '
        'SaveFileDialogFont
        '
        Me.SaveFileDialogFont.DefaultExt = "inc"
        Me.SaveFileDialogFont.Filter = "Bascom Include File|*.inc|Binary File|*.dat"
        Me.SaveFileDialogFont.RestoreDirectory = True
        '
        'LabelFontHeight
        '
        Me.LabelFontHeight.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelFontHeight.AutoSize = True
        Me.LabelFontHeight.Location = New System.Drawing.Point(12, 551)
        Me.LabelFontHeight.Name = "LabelFontHeight"
        Me.LabelFontHeight.Size = New System.Drawing.Size(85, 13)
        Me.LabelFontHeight.TabIndex = 13
        Me.LabelFontHeight.Text = "Font Height (px):"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(0, 32)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(92, 13)
        Me.Label5.TabIndex = 14
        Me.Label5.Text = "Charset Range(s):"
        '
        'TextBoxCharsetRanges
        '
        Me.TextBoxCharsetRanges.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxCharsetRanges.Location = New System.Drawing.Point(101, 30)
        Me.TextBoxCharsetRanges.Name = "TextBoxCharsetRanges"
        Me.TextBoxCharsetRanges.Size = New System.Drawing.Size(482, 20)
        Me.TextBoxCharsetRanges.TabIndex = 15
        Me.TextBoxCharsetRanges.Text = "32-126"
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(502, 5)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(69, 13)
        Me.Label6.TabIndex = 17
        Me.Label6.Text = "Spacing (px):"
        '
        'NumericUpDownSpacing
        '
        Me.NumericUpDownSpacing.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NumericUpDownSpacing.Location = New System.Drawing.Point(577, 3)
        Me.NumericUpDownSpacing.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.NumericUpDownSpacing.Minimum = New Decimal(New Integer() {15, 0, 0, -2147483648})
        Me.NumericUpDownSpacing.Name = "NumericUpDownSpacing"
        Me.NumericUpDownSpacing.Size = New System.Drawing.Size(39, 20)
        Me.NumericUpDownSpacing.TabIndex = 18
        Me.NumericUpDownSpacing.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumericUpDownSpacing.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'ComboBoxCharsetRanges
        '
        Me.ComboBoxCharsetRanges.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxCharsetRanges.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ComboBoxCharsetRanges.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBoxCharsetRanges.DropDownWidth = 160
        Me.ComboBoxCharsetRanges.FormattingEnabled = True
        Me.ComboBoxCharsetRanges.Items.AddRange(New Object() {"ASCII", "Extended ASCII", "Letters", "Letters with special characters", "Numbers", "Numbers with special characters"})
        Me.ComboBoxCharsetRanges.Location = New System.Drawing.Point(589, 29)
        Me.ComboBoxCharsetRanges.Name = "ComboBoxCharsetRanges"
        Me.ComboBoxCharsetRanges.Size = New System.Drawing.Size(99, 21)
        Me.ComboBoxCharsetRanges.TabIndex = 19
        Me.ComboBoxCharsetRanges.Text = "Preset..."
        '
        'ButtonUpdateCharsetFromPreview
        '
        Me.ButtonUpdateCharsetFromPreview.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonUpdateCharsetFromPreview.Location = New System.Drawing.Point(3, 90)
        Me.ButtonUpdateCharsetFromPreview.Name = "ButtonUpdateCharsetFromPreview"
        Me.ButtonUpdateCharsetFromPreview.Size = New System.Drawing.Size(23, 23)
        Me.ButtonUpdateCharsetFromPreview.TabIndex = 20
        Me.ButtonUpdateCharsetFromPreview.Text = "▲"
        Me.ButtonUpdateCharsetFromPreview.UseVisualStyleBackColor = True
        '
        'ButtonUpdatePreviewFromCharset
        '
        Me.ButtonUpdatePreviewFromCharset.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonUpdatePreviewFromCharset.Location = New System.Drawing.Point(25, 90)
        Me.ButtonUpdatePreviewFromCharset.Name = "ButtonUpdatePreviewFromCharset"
        Me.ButtonUpdatePreviewFromCharset.Size = New System.Drawing.Size(23, 23)
        Me.ButtonUpdatePreviewFromCharset.TabIndex = 21
        Me.ButtonUpdatePreviewFromCharset.Text = "▼"
        Me.ButtonUpdatePreviewFromCharset.UseVisualStyleBackColor = True
        '
        'LinkLabelHelp
        '
        Me.LinkLabelHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkLabelHelp.AutoSize = True
        Me.LinkLabelHelp.Location = New System.Drawing.Point(397, 551)
        Me.LinkLabelHelp.Name = "LinkLabelHelp"
        Me.LinkLabelHelp.Size = New System.Drawing.Size(62, 13)
        Me.LinkLabelHelp.TabIndex = 23
        Me.LinkLabelHelp.TabStop = True
        Me.LinkLabelHelp.Text = "Online Help"
        '
        'ButtonLibraryExport
        '
        Me.ButtonLibraryExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonLibraryExport.Location = New System.Drawing.Point(465, 546)
        Me.ButtonLibraryExport.Name = "ButtonLibraryExport"
        Me.ButtonLibraryExport.Size = New System.Drawing.Size(118, 23)
        Me.ButtonLibraryExport.TabIndex = 24
        Me.ButtonLibraryExport.Text = "Export font library..."
        Me.ButtonLibraryExport.UseVisualStyleBackColor = True
        '
        'ButtonOpenFont
        '
        Me.ButtonOpenFont.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOpenFont.Location = New System.Drawing.Point(589, 546)
        Me.ButtonOpenFont.Name = "ButtonOpenFont"
        Me.ButtonOpenFont.Size = New System.Drawing.Size(84, 23)
        Me.ButtonOpenFont.TabIndex = 25
        Me.ButtonOpenFont.Text = "Open font..."
        Me.ButtonOpenFont.UseVisualStyleBackColor = True
        '
        'ListBoxCharset
        '
        Me.ListBoxCharset.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ListBoxCharset.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListBoxCharset.FormattingEnabled = True
        Me.ListBoxCharset.ItemHeight = 16
        Me.ListBoxCharset.Location = New System.Drawing.Point(3, 3)
        Me.ListBoxCharset.Name = "ListBoxCharset"
        Me.ListBoxCharset.Size = New System.Drawing.Size(83, 292)
        Me.ListBoxCharset.TabIndex = 26
        '
        'PanelCharEditor
        '
        Me.PanelCharEditor.BackColor = System.Drawing.Color.Transparent
        Me.PanelCharEditor.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelCharEditor.Location = New System.Drawing.Point(2, 2)
        Me.PanelCharEditor.Name = "PanelCharEditor"
        Me.PanelCharEditor.Size = New System.Drawing.Size(129, 121)
        Me.PanelCharEditor.TabIndex = 28
        '
        'NumericUpDownZoom
        '
        Me.NumericUpDownZoom.Location = New System.Drawing.Point(95, 67)
        Me.NumericUpDownZoom.Maximum = New Decimal(New Integer() {25, 0, 0, 0})
        Me.NumericUpDownZoom.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDownZoom.Name = "NumericUpDownZoom"
        Me.NumericUpDownZoom.Size = New System.Drawing.Size(61, 20)
        Me.NumericUpDownZoom.TabIndex = 29
        Me.NumericUpDownZoom.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumericUpDownZoom.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'TextBoxCharWidth
        '
        Me.TextBoxCharWidth.Location = New System.Drawing.Point(107, 119)
        Me.TextBoxCharWidth.Name = "TextBoxCharWidth"
        Me.TextBoxCharWidth.Size = New System.Drawing.Size(37, 20)
        Me.TextBoxCharWidth.TabIndex = 0
        Me.TextBoxCharWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ButtonLowerCharWidth
        '
        Me.ButtonLowerCharWidth.Font = New System.Drawing.Font("Courier New", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonLowerCharWidth.Location = New System.Drawing.Point(95, 118)
        Me.ButtonLowerCharWidth.Name = "ButtonLowerCharWidth"
        Me.ButtonLowerCharWidth.Size = New System.Drawing.Size(14, 22)
        Me.ButtonLowerCharWidth.TabIndex = 1
        Me.ButtonLowerCharWidth.Text = "◄"
        Me.ButtonLowerCharWidth.UseVisualStyleBackColor = True
        '
        'ButtonRaiseCharWidth
        '
        Me.ButtonRaiseCharWidth.Font = New System.Drawing.Font("Courier New", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonRaiseCharWidth.Location = New System.Drawing.Point(142, 118)
        Me.ButtonRaiseCharWidth.Name = "ButtonRaiseCharWidth"
        Me.ButtonRaiseCharWidth.Size = New System.Drawing.Size(14, 22)
        Me.ButtonRaiseCharWidth.TabIndex = 2
        Me.ButtonRaiseCharWidth.Text = "►"
        Me.ButtonRaiseCharWidth.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(92, 51)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(37, 13)
        Me.Label7.TabIndex = 30
        Me.Label7.Text = "Zoom:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(92, 102)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(60, 13)
        Me.Label8.TabIndex = 31
        Me.Label8.Text = "Char width:"
        '
        'NumericUpDownFontConvertThreshold
        '
        Me.NumericUpDownFontConvertThreshold.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NumericUpDownFontConvertThreshold.Location = New System.Drawing.Point(757, 30)
        Me.NumericUpDownFontConvertThreshold.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.NumericUpDownFontConvertThreshold.Name = "NumericUpDownFontConvertThreshold"
        Me.NumericUpDownFontConvertThreshold.Size = New System.Drawing.Size(45, 20)
        Me.NumericUpDownFontConvertThreshold.TabIndex = 32
        Me.NumericUpDownFontConvertThreshold.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumericUpDownFontConvertThreshold.Value = New Decimal(New Integer() {127, 0, 0, 0})
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(694, 32)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(57, 13)
        Me.Label9.TabIndex = 33
        Me.Label9.Text = "Threshold:"
        '
        'NumericUpDownCharConvertThreshold
        '
        Me.NumericUpDownCharConvertThreshold.Location = New System.Drawing.Point(95, 19)
        Me.NumericUpDownCharConvertThreshold.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.NumericUpDownCharConvertThreshold.Name = "NumericUpDownCharConvertThreshold"
        Me.NumericUpDownCharConvertThreshold.Size = New System.Drawing.Size(61, 20)
        Me.NumericUpDownCharConvertThreshold.TabIndex = 34
        Me.NumericUpDownCharConvertThreshold.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumericUpDownCharConvertThreshold.Value = New Decimal(New Integer() {127, 0, 0, 0})
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(92, 3)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(57, 13)
        Me.Label10.TabIndex = 35
        Me.Label10.Text = "Threshold:"
        '
        'SplitContainerSettingsEditor
        '
        Me.SplitContainerSettingsEditor.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainerSettingsEditor.Location = New System.Drawing.Point(12, 12)
        Me.SplitContainerSettingsEditor.Name = "SplitContainerSettingsEditor"
        Me.SplitContainerSettingsEditor.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainerSettingsEditor.Panel1
        '
        Me.SplitContainerSettingsEditor.Panel1.Controls.Add(Me.NumericUpDownFontConvertThreshold)
        Me.SplitContainerSettingsEditor.Panel1.Controls.Add(Me.Label1)
        Me.SplitContainerSettingsEditor.Panel1.Controls.Add(Me.ComboBoxFont)
        Me.SplitContainerSettingsEditor.Panel1.Controls.Add(Me.Label6)
        Me.SplitContainerSettingsEditor.Panel1.Controls.Add(Me.NumericUpDownHeight)
        Me.SplitContainerSettingsEditor.Panel1.Controls.Add(Me.Label2)
        Me.SplitContainerSettingsEditor.Panel1.Controls.Add(Me.NumericUpDownSpacing)
        Me.SplitContainerSettingsEditor.Panel1.Controls.Add(Me.CheckBoxBold)
        Me.SplitContainerSettingsEditor.Panel1.Controls.Add(Me.TextBoxCharsetRanges)
        Me.SplitContainerSettingsEditor.Panel1.Controls.Add(Me.CheckBoxItalic)
        Me.SplitContainerSettingsEditor.Panel1.Controls.Add(Me.ComboBoxCharsetRanges)
        Me.SplitContainerSettingsEditor.Panel1.Controls.Add(Me.CheckBoxUnderline)
        Me.SplitContainerSettingsEditor.Panel1.Controls.Add(Me.Label5)
        Me.SplitContainerSettingsEditor.Panel1.Controls.Add(Me.TextBoxPreview)
        Me.SplitContainerSettingsEditor.Panel1.Controls.Add(Me.ButtonUpdateCharsetFromPreview)
        Me.SplitContainerSettingsEditor.Panel1.Controls.Add(Me.Label3)
        Me.SplitContainerSettingsEditor.Panel1.Controls.Add(Me.TextBoxCharset)
        Me.SplitContainerSettingsEditor.Panel1.Controls.Add(Me.Label4)
        Me.SplitContainerSettingsEditor.Panel1.Controls.Add(Me.ButtonUpdatePreviewFromCharset)
        Me.SplitContainerSettingsEditor.Panel1.Controls.Add(Me.Label9)
        '
        'SplitContainerSettingsEditor.Panel2
        '
        Me.SplitContainerSettingsEditor.Panel2.Controls.Add(Me.NumericUpDownCharConvertThreshold)
        Me.SplitContainerSettingsEditor.Panel2.Controls.Add(Me.ListBoxCharset)
        Me.SplitContainerSettingsEditor.Panel2.Controls.Add(Me.Label8)
        Me.SplitContainerSettingsEditor.Panel2.Controls.Add(Me.Label10)
        Me.SplitContainerSettingsEditor.Panel2.Controls.Add(Me.ButtonLowerCharWidth)
        Me.SplitContainerSettingsEditor.Panel2.Controls.Add(Me.Label7)
        Me.SplitContainerSettingsEditor.Panel2.Controls.Add(Me.ButtonRaiseCharWidth)
        Me.SplitContainerSettingsEditor.Panel2.Controls.Add(Me.NumericUpDownZoom)
        Me.SplitContainerSettingsEditor.Panel2.Controls.Add(Me.TextBoxCharWidth)
        Me.SplitContainerSettingsEditor.Panel2.Controls.Add(Me.PanelEditBox)
        Me.SplitContainerSettingsEditor.Size = New System.Drawing.Size(803, 530)
        Me.SplitContainerSettingsEditor.SplitterDistance = 226
        Me.SplitContainerSettingsEditor.TabIndex = 32
        '
        'PanelEditBox
        '
        Me.PanelEditBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelEditBox.AutoScroll = True
        Me.PanelEditBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelEditBox.Controls.Add(Me.PanelCharEditor)
        Me.PanelEditBox.Location = New System.Drawing.Point(162, 3)
        Me.PanelEditBox.Name = "PanelEditBox"
        Me.PanelEditBox.Size = New System.Drawing.Size(640, 292)
        Me.PanelEditBox.TabIndex = 36
        '
        'OpenFileDialogFont
        '
        Me.OpenFileDialogFont.DefaultExt = "inc"
        Me.OpenFileDialogFont.Filter = "Bascom Includes|*.inc"
        Me.OpenFileDialogFont.RestoreDirectory = True
        Me.OpenFileDialogFont.Title = "Select font file to import"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(827, 581)
        Me.Controls.Add(Me.SplitContainerSettingsEditor)
        Me.Controls.Add(Me.ButtonOpenFont)
        Me.Controls.Add(Me.ButtonLibraryExport)
        Me.Controls.Add(Me.LinkLabelHelp)
        Me.Controls.Add(Me.ButtonExit)
        Me.Controls.Add(Me.ButtonSave)
        Me.Controls.Add(Me.LabelFontHeight)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.Text = "Bascom TrueType Font Converter"
        CType(Me.NumericUpDownHeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownSpacing, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownZoom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownFontConvertThreshold, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownCharConvertThreshold, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerSettingsEditor.Panel1.ResumeLayout(False)
        Me.SplitContainerSettingsEditor.Panel1.PerformLayout()
        Me.SplitContainerSettingsEditor.Panel2.ResumeLayout(False)
        Me.SplitContainerSettingsEditor.Panel2.PerformLayout()
        CType(Me.SplitContainerSettingsEditor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerSettingsEditor.ResumeLayout(False)
        Me.PanelEditBox.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxFont As System.Windows.Forms.ComboBox
    Friend WithEvents NumericUpDownHeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxBold As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxItalic As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxUnderline As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxPreview As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCharset As System.Windows.Forms.TextBox
    Friend WithEvents ButtonSave As System.Windows.Forms.Button
    Friend WithEvents ButtonExit As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialogFont As System.Windows.Forms.SaveFileDialog
    Friend WithEvents LabelFontHeight As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCharsetRanges As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownSpacing As System.Windows.Forms.NumericUpDown
    Friend WithEvents ComboBoxCharsetRanges As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonUpdateCharsetFromPreview As System.Windows.Forms.Button
    Friend WithEvents ButtonUpdatePreviewFromCharset As System.Windows.Forms.Button
    Friend WithEvents LinkLabelHelp As System.Windows.Forms.LinkLabel
    Friend WithEvents ButtonLibraryExport As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialogBascomExport As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ButtonOpenFont As System.Windows.Forms.Button
    Friend WithEvents ListBoxCharset As System.Windows.Forms.ListBox
    Friend WithEvents PanelCharEditor As System.Windows.Forms.Panel
    Friend WithEvents NumericUpDownZoom As System.Windows.Forms.NumericUpDown
    Friend WithEvents TextBoxCharWidth As System.Windows.Forms.TextBox
    Friend WithEvents ButtonRaiseCharWidth As System.Windows.Forms.Button
    Friend WithEvents ButtonLowerCharWidth As System.Windows.Forms.Button
    Friend WithEvents NumericUpDownFontConvertThreshold As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownCharConvertThreshold As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents SplitContainerSettingsEditor As System.Windows.Forms.SplitContainer
    Friend WithEvents PanelEditBox As System.Windows.Forms.Panel
    Friend WithEvents OpenFileDialogFont As System.Windows.Forms.OpenFileDialog

End Class
