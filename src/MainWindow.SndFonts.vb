' Handles the SND font and memory-pin controls of the main window. Each selection becomes a cached
' "$define" or "Include" text fragment, and UpdateTextBoxOutputText assembles those fragments into
' the output. Adding a font toggles its slot in parallel arrays indexed by the font combo box
' position, and the largest height and width over all added slots become the FontMaxPixels and
' FontMaxSpace defines. The font list comes from the Fonts\SND folder under the current directory,
' and selecting a font parses its .inc file, decodes the TableFont bitmap and shows every glyph in
' one reusable viewer window. The isUpdatingTextBoxes and UserChangingSND flags record whether a
' change came from code or from the user, so the handlers can treat the two differently.
Imports System.IO
Imports System.Net.NetworkInformation
Imports System.Reflection.Emit
Imports System.Text.RegularExpressions
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Windows.Media.Imaging
Imports Microsoft.Win32

Partial Public Class MainWindow
    Inherits Window

    ''' <summary>
    ''' Only acts when CB_MEM_MAIN is past index 0. Each edit rewrites both the plain and the
    ''' underscore-prefixed define from the trimmed, upper-cased text, e.g. " portb.1 " gives
    ''' MEM_MISO PORTB.1 and _MEM_MISO _PORTB.1.
    ''' </summary>
    Private Sub TB_MEM_MISO_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TB_MEM_MISO.TextChanged
        If CB_MEM_MAIN.SelectedIndex > 0 Then
            TB_MEM_MISO_Text = "$define MEM_MISO             " & TB_MEM_MISO.Text.Trim.ToUpper & vbCrLf
            TB_MEM_MISO_Text &= "$define _MEM_MISO            _" & TB_MEM_MISO.Text.Trim.ToUpper & vbCrLf
            UpdateTextBoxOutputText()
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as the MISO handler, applied to the clock pin.
    ''' </summary>
    Private Sub TB_MEM_SCLK_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TB_MEM_SCLK.TextChanged
        If CB_MEM_MAIN.SelectedIndex > 0 Then
            TB_MEM_SCLK_Text = "$define MEM_SCLK             " & TB_MEM_SCLK.Text.Trim.ToUpper & vbCrLf
            TB_MEM_SCLK_Text &= "$define _MEM_SCLK            _" & TB_MEM_SCLK.Text.Trim.ToUpper & vbCrLf
            UpdateTextBoxOutputText()
        End If
    End Sub
    ''' <summary>
    ''' Returns every memory field to an empty, disabled state. The cached fragments are cleared
    ''' after the text boxes because clearing a box fires its TextChanged handler, which can rebuild
    ''' a fragment from the current CB_MEM_MAIN selection; the later assignments make sure none of
    ''' those fragments survives.
    ''' </summary>
    Sub ResetMemory()
        CB_MEM_COM.Items.Clear()
        TB_MEM_CS.Text = ""
        TB_MEM_MOSI.Text = ""
        TB_MEM_MISO.Text = ""
        TB_MEM_SCLK.Text = ""
        TB_MEM_Page_Size.Text = ""
        TB_MEM_Sector_Size.Text = ""
        TB_MEM_Sector_Count.Text = ""
        TB_MEM_File_Count.Text = ""
        TB_MEM_Write_Delay.Text = ""
        TB_MEM_CS.IsEnabled = False
        TB_MEM_MOSI.IsEnabled = False
        TB_MEM_MISO.IsEnabled = False
        TB_MEM_SCLK.IsEnabled = False
        TB_MEM_Page_Size.IsEnabled = False
        TB_MEM_Sector_Size.IsEnabled = False
        TB_MEM_Sector_Count.IsEnabled = False
        TB_MEM_File_Count.IsEnabled = False
        TB_MEM_Write_Delay.IsEnabled = False
        TB_MEM_CS_Text = ""
        TB_MEM_MOSI_Text = ""
        TB_MEM_MISO_Text = ""
        TB_MEM_SCLK_Text = ""
        TB_MEM_Page_Size_Text = ""
        TB_MEM_Sector_Size_Text = ""
        TB_MEM_Sector_Count_Text = ""
        TB_MEM_File_Count_Text = ""
        TB_MEM_Write_Delay_Text = ""
        CB_MEM_COM_Text = ""
        MemoryIncludeText = ""
        MemoryDeviceIncludeText = ""
    End Sub
    Private Sub CB_Font_Smooth_DropDownClosed(sender As Object, e As EventArgs) Handles CB_Font_Smooth.DropDownClosed
        CB_Font_Smooth_DropDownHandle()
    End Sub
    ''' <summary>
    ''' With no SND font added, the FontSmooth define is dropped entirely; otherwise index 0 writes
    ''' 0 and any other index writes 1.
    ''' </summary>
    Sub CB_Font_Smooth_DropDownHandle()
        If SndFontUsed = 0 Then
            CB_Font_Smooth_Text = ""
        Else
            If CB_Font_Smooth.SelectedIndex = 0 Then
                CB_Font_Smooth_Text = "$define FontSmooth           0" & vbCrLf
            Else
                CB_Font_Smooth_Text = "$define FontSmooth           1" & vbCrLf
            End If
        End If
        UpdateTextBoxOutputText()
    End Sub
    Private Sub CB_Font_SND_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles CB_Font_SND.SelectionChanged
        CB_Font_SND_SelectionHandle()
    End Sub
    ''' <summary>
    ''' Decides whether a selection change shows or closes the glyph preview. UserChangingSND is
    ''' true only while the drop-down is open, so changes made in the open list are previewed after
    ''' checking that the file exists. With the list closed, a preview is still shown unless
    ''' FileOpened is set. Index 0 and every remaining case close an open viewer.
    ''' </summary>
    Sub CB_Font_SND_SelectionHandle()
        ' User action
        If UserChangingSND = True AndAlso CB_Font_SND.SelectedIndex > 0 Then
            Dim selectedFile As String = CB_Font_SND.SelectedItem?.ToString()

            If String.IsNullOrEmpty(selectedFile) Then
                MessageBox.Show("Please select a file.")
                Exit Sub
            End If

            ' Font files are resolved against the process's current working directory, not the
            ' executable's folder, so that directory must contain Fonts\SND.
            Dim filePath As String = Path.Combine(Directory.GetCurrentDirectory(), "Fonts\SND", selectedFile)
            If Not File.Exists(filePath) Then
                MessageBox.Show("The selected file does not exist.")
                Exit Sub
            End If

            DisplayGlyphs()
        ElseIf Not FileOpened AndAlso CB_Font_SND.SelectedIndex > 0 Then
            ' No existence check here; DisplayGlyphs repeats its own checks and reports a missing
            ' file.
            DisplayGlyphs()
        Else
            If (GlyphWindow IsNot Nothing AndAlso GlyphWindow.IsVisible) Then
                GlyphWindow.Close() ' Close the window if it's already visible
            End If
        End If
    End Sub
    ''' <summary>
    ''' Ends the browsing period begun in DropDownOpened, so selection changes made while the list
    ''' is closed take the non-user branch.
    ''' </summary>
    Private Sub CB_Font_SND_DropDownClosed(sender As Object, e As EventArgs) Handles CB_Font_SND.DropDownClosed
        UserChangingSND = False
    End Sub
    Private Sub CB_Font_SND_DropDownOpened(sender As Object, e As EventArgs) Handles CB_Font_SND.DropDownOpened
        UserChangingSND = True
    End Sub
    ''' <summary>
    ''' Acts only when a TFT is in use. Index 0 resets the whole SND section. Any other index
    ''' toggles that font in or out of the output, with SndFontAddedArray(index) as the flag, so
    ''' every array needs at least as many slots as the combo box has items.
    ''' </summary>
    Private Sub Button_Font_Add_SND_Click(sender As Object, e As RoutedEventArgs) Handles Button_Font_Add_SND.Click
        If TftUsed = 1 Then
            If CB_Font_SND.SelectedIndex = 0 Then
                ResetFontSnd()
            Else
                If SndFontAddedArray(CB_Font_SND.SelectedIndex) = 0 Then
                    ' The section header, FontSNDUsed 1 and the controller-specific includes are
                    ' written only when the first font is added.
                    If SndFontUsed = 0 Then
                        CB_Font_SND_Text = "'=============== SND FONT ===================" & vbCrLf
                        CB_Font_SND_Text += "$define FontSNDUsed          1" & vbCrLf
                        SetSndFontSystemIncludeIcSpecific()
                    End If
                    ' Reads this font's dimensions into its slot and recomputes the maxima shown
                    ' in the spacing boxes.
                    GetSndFontMaxValues()
                    If CB_Font_Smooth.SelectedIndex = 0 Then
                        CB_Font_Smooth_Text = "$define FontSmooth           0" & vbCrLf
                    Else
                        CB_Font_Smooth_Text = "$define FontSmooth           1" & vbCrLf
                    End If
                    ' Chr(34) wraps the path in double quotes, so choosing F8_X.inc stores Include
                    ' "TftLib\Fonts\SND\F8_X.inc" for this slot.
                    SndFontFileNameArray(CB_Font_SND.SelectedIndex) = "Include                      " & Chr(34) & "TftLib\Fonts\SND\" & CB_Font_SND.SelectedItem & Chr(34) & vbCrLf
                    SndFontUsed += 1
                    SndFontAddedArray(CB_Font_SND.SelectedIndex) = 1
                Else
                    ' Removing a font zeroes its slot, so Max() over the arrays yields the largest
                    ' remaining font. For example, with heights 16 and 24 added, removing the 24
                    ' font sets FontMaxPixels back to 16, and removing both gives 0.
                    SndFontFileNameArray(CB_Font_SND.SelectedIndex) = ""
                    SndFontUsed -= 1
                    SndFontAddedArray(CB_Font_SND.SelectedIndex) = 0
                    SndFontMaxHeightArray(CB_Font_SND.SelectedIndex) = 0
                    SndFontMaxWidthArray(CB_Font_SND.SelectedIndex) = 0
                    SndMaxHeight = SndFontMaxHeightArray.Max()
                    ' These writes are not wrapped in isUpdatingTextBoxes, so the TextChanged
                    ' handlers can also fire and build the same define before the explicit
                    ' assignment that follows.
                    TB_Font_V_Space.Text = SndMaxHeight
                    TB_Font_V_Space_Text = "$define FontMaxPixels        " & TB_Font_V_Space.Text & vbCrLf
                    SndMaxWidth = SndFontMaxWidthArray.Max()
                    TB_Font_H_Space.Text = SndMaxWidth
                    TB_Font_H_Space_Text = "$define FontMaxSpace         " & TB_Font_H_Space.Text & vbCrLf
                End If
            End If
            UpdateTextBoxOutputText()
        End If
    End Sub
    ''' <summary>
    ''' Lets the user override the computed maximum. The guard skips writes made by
    ''' GetSndFontMaxValues, index 0 writes nothing, and the text is inserted untrimmed.
    ''' </summary>
    Private Sub TB_Font_H_Space_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TB_Font_H_Space.TextChanged
        If isUpdatingTextBoxes = False AndAlso CB_Font_SND.SelectedIndex > 0 Then
            TB_Font_H_Space_Text = "$define FontMaxSpace         " & TB_Font_H_Space.Text & vbCrLf
            UpdateTextBoxOutputText()
        End If
    End Sub
    ''' <summary>
    ''' Same rule for the vertical value, which feeds FontMaxPixels.
    ''' </summary>
    Private Sub TB_Font_V_Space_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TB_Font_V_Space.TextChanged
        If isUpdatingTextBoxes = False AndAlso CB_Font_SND.SelectedIndex > 0 Then
            TB_Font_V_Space_Text = "$define FontMaxPixels        " & TB_Font_V_Space.Text & vbCrLf
            UpdateTextBoxOutputText()
        End If
    End Sub
    ''' <summary>
    ''' Builds the include block for the SND renderer: SND.inc always comes first, followed by one
    ''' driver include chosen by the TFT controller. NOT_USED and controllers not listed add nothing
    ''' beyond SND.inc.
    ''' </summary>
    Sub SetSndFontSystemIncludeIcSpecific()
        FontSndSystemIncludeText = "Include                      " & Chr(34) & "TftLib\Fonts\SND.inc" & Chr(34) & vbCrLf
        Select Case CB_TFT_IC.SelectedItem
            Case "NOT_USED"
            Case "GC9A01", "GC9107", "GC9307", "GC9203", "ILI9225", "ILI9341", "ILI9342", "NV3007", "NV3023B", "NV3030B", "ST7735", "ST7735S", "ST7789", "ST7789V", "JD9853"
                FontSndSystemIncludeText += "Include                      " & Chr(34) & "TftLib\Fonts\SND_SPI_V1.inc" & Chr(34) & vbCrLf
            Case "GC9D01"
                FontSndSystemIncludeText += "Include                      " & Chr(34) & "TftLib\Fonts\SND_SPI_V3.inc" & Chr(34) & vbCrLf
            Case "ILI9486", "NT35510"
                FontSndSystemIncludeText += "Include                      " & Chr(34) & "TftLib\Fonts\SND_PAR_V1.inc" & Chr(34) & vbCrLf
            Case "ILI9225B"
                FontSndSystemIncludeText += "Include                      " & Chr(34) & "TftLib\Fonts\SND_PAR_V2.inc" & Chr(34) & vbCrLf
            Case "ILI9488"
                FontSndSystemIncludeText += "Include                      " & Chr(34) & "TftLib\Fonts\SND_SPI_V2.inc" & Chr(34) & vbCrLf
            Case "ST7796S"
                ' For the ST7796S the bus decides: SPI_SW, SPI_1 or SPI_2 select SND_SPI_V1, and
                ' any other interface selects SND_PAR_V1.
                Select Case CB_TFT_COM.SelectedItem
                    Case "SPI_SW", "SPI_1", "SPI_2"
                        FontSndSystemIncludeText += "Include                      " & Chr(34) & "TftLib\Fonts\SND_SPI_V1.inc" & Chr(34) & vbCrLf
                    Case Else
                        FontSndSystemIncludeText += "Include                      " & Chr(34) & "TftLib\Fonts\SND_PAR_V1.inc" & Chr(34) & vbCrLf
                End Select
            Case Else
        End Select
    End Sub
    ''' <summary>
    ''' Reads the selected font's FontSndSpace and FontSndPixels values into this index's slot of
    ''' the height and width arrays, then refreshes both maxima. Spaces are removed before matching,
    ''' so "Symbol FontSndSpace = 16" becomes "SymbolFontSndSpace=16" and yields 16. A later
    ''' matching line overwrites an earlier one, and a missing value leaves 0.
    ''' </summary>
    Private Sub GetSndFontMaxValues()
        Dim pixels As Integer
        Dim space As Integer
        Dim selectedFile As String = CB_Font_SND.SelectedItem?.ToString()

        If String.IsNullOrEmpty(selectedFile) Then
            MessageBox.Show("Please select a file.")
            Exit Sub
        End If

        Dim filePath As String = Path.Combine(Directory.GetCurrentDirectory(), "Fonts\SND", selectedFile)
        If Not File.Exists(filePath) Then
            MessageBox.Show("The selected file does not exist.")
            Exit Sub
        End If

        Dim spacePattern As String = "FontSndSpace.*?=(\d+)"
        Dim pixelPattern As String = "FontSndPixels.*?=(\d+)"
        For Each line As String In File.ReadLines(filePath)
            Dim cleanedLine As String = line.Replace(" ", "") ' Remove all spaces
            ' Check for FontSndSpace
            Dim matchSpace As Match = Regex.Match(cleanedLine, spacePattern)
            If matchSpace.Success Then
                space = Integer.Parse(matchSpace.Groups(1).Value)
            End If
            ' Check for FontSndPixels
            Dim matchPixels As Match = Regex.Match(cleanedLine, pixelPattern)
            If matchPixels.Success Then
                pixels = Integer.Parse(matchPixels.Groups(1).Value)
            End If
        Next
        ' CByte accepts 0 to 255 and raises an OverflowException for larger numbers. Space is
        ' stored as the glyph height and pixels as the width, matching how DisplayGlyphs reads
        ' them.
        SndFontMaxHeightArray(CB_Font_SND.SelectedIndex) = CByte(space)
        SndFontMaxWidthArray(CB_Font_SND.SelectedIndex) = CByte(pixels)
        SndMaxHeight = SndFontMaxHeightArray.Max()
        ' The flag brackets each programmatic write so the TextChanged handlers skip it; the
        ' define is then set directly from the maximum.
        isUpdatingTextBoxes = True
        TB_Font_V_Space.Text = SndMaxHeight.ToString
        isUpdatingTextBoxes = False
        TB_Font_V_Space_Text = "$define FontMaxPixels        " & SndMaxHeight.ToString & vbCrLf
        SndMaxWidth = SndFontMaxWidthArray.Max()
        isUpdatingTextBoxes = True
        TB_Font_H_Space.Text = SndMaxWidth.ToString
        isUpdatingTextBoxes = False
        TB_Font_H_Space_Text = "$define FontMaxSpace         " & SndMaxWidth.ToString & vbCrLf
    End Sub
    ''' <summary>
    ''' Clears every added font and its fragments but keeps a header with FontSNDUsed 0, so the
    ''' output still states that SND fonts are off. Clearing the text boxes can fire their
    ''' TextChanged handlers while a font index is still selected, which is why the fragments are
    ''' emptied right after the boxes.
    ''' </summary>
    Sub ResetFontSnd()
        SndFontUsed = 0
        SndMaxWidth = 0
        SndMaxHeight = 0
        TB_Font_H_Space.Text = ""
        TB_Font_V_Space.Text = ""
        TB_Font_H_Space_Text = ""
        TB_Font_V_Space_Text = ""
        Array.Clear(SndFontAddedArray, 0, SndFontAddedArray.Length)
        Array.Clear(SndFontFileNameArray, 0, SndFontFileNameArray.Length)
        Array.Clear(SndFontMaxHeightArray, 0, SndFontMaxHeightArray.Length)
        Array.Clear(SndFontMaxWidthArray, 0, SndFontMaxWidthArray.Length)
        CB_Font_SND_Text = "'=============== SND FONT ===================" & vbCrLf
        CB_Font_SND_Text += "$define FontSNDUsed          0" & vbCrLf
        FontSndSystemIncludeText = ""
        CB_Font_Smooth_Text = ""
        If (GlyphWindow IsNot Nothing AndAlso GlyphWindow.IsVisible) Then
            GlyphWindow.Close() ' Close the window if it's already visible
        End If
        ' Done last, because changing to index 0 raises SelectionChanged, and its handler then
        ' takes the close-window branch.
        CB_Font_SND.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Fills the font combo box from Fonts\SND and skips the shared SND.inc in any letter case.
    ''' Files named F plus one to three digits and an underscore come first, ordered by that number
    ''' so F2_ sorts before F10_. All other .inc files follow in the order the directory returns
    ''' them. Items are appended to whatever the combo box already holds.
    ''' </summary>
    Sub GetSndFonts()
        Dim fontDirectory As String = Path.Combine(Directory.GetCurrentDirectory(), "Fonts\SND")
        If Directory.Exists(fontDirectory) Then
            Dim allSndFiles As String() = Directory.GetFiles(fontDirectory, "*.inc")
            Dim filteredSndFiles As List(Of String) = allSndFiles.Where(Function(f) Not Path.GetFileName(f).Equals("SND.inc", StringComparison.OrdinalIgnoreCase)).ToList()
            ' Separate files that match the pattern from the rest
            Dim matchedFiles As List(Of String) = filteredSndFiles.
                Where(Function(f) Regex.IsMatch(Path.GetFileName(f), "^F[0-9]{1,3}_")).
                OrderBy(Function(f) Integer.Parse(Regex.Match(Path.GetFileName(f), "^F(\d+)_").Groups(1).Value)).
                ToList()
            ' Except compares full paths, so each file lands in exactly one of the two lists.
            Dim remainingFiles As List(Of String) = filteredSndFiles.Except(matchedFiles).ToList()
            ' Add sorted files to combo box
            For Each filePath As String In matchedFiles
                CB_Font_SND.Items.Add(Path.GetFileName(filePath))
            Next
            ' Then, add remaining files
            For Each filePath As String In remainingFiles
                CB_Font_SND.Items.Add(Path.GetFileName(filePath))
            Next
        Else
            MessageBox.Show("The specified directory can't be found." & vbCrLf & "TFT_Graphic_Lib.exe shoud be in folder TftLib.")
        End If
    End Sub

    ''' <summary>
    ''' Parses the selected SND .inc file and renders its glyph table as white pixels on black. Each
    ''' failed check shows a message and returns without touching the viewer.
    ''' </summary>
    Public Sub DisplayGlyphs()
        Dim selectedFile As String = CB_Font_SND.SelectedItem?.ToString()
        If String.IsNullOrEmpty(selectedFile) Then
            MessageBox.Show("No font file selected.")
            Exit Sub
        End If

        Dim filePath As String = Path.Combine(Directory.GetCurrentDirectory(), "Fonts\SND", selectedFile)
        If Not File.Exists(filePath) Then
            MessageBox.Show("Font file not found: " & filePath)
            Exit Sub
        End If

        Dim lines As String() = File.ReadAllLines(filePath)

        ' -----------------------------------------------------------
        ' 1. Extract FontSndPixels & FontSndSpace & Do ALL error checking immediately
        ' -----------------------------------------------------------
        Dim fontWidth As Integer = 0
        Dim fontHeight As Integer = 0

        ' Unlike GetSndFontMaxValues, this needs the exact text "Symbol FontSndPixels" or "Symbol
        ' FontSndSpace" with one space, and takes the first number after an equals sign.
        ' FontSndPixels is the width and FontSndSpace the height.
        For Each line As String In lines
            If line.Contains("Symbol FontSndPixels") Then
                Dim pixelsMatch = Regex.Match(line, "=\s*(\d+)")
                If pixelsMatch.Success Then
                    fontWidth = Integer.Parse(pixelsMatch.Groups(1).Value)
                End If
            ElseIf line.Contains("Symbol FontSndSpace") Then
                Dim spaceMatch = Regex.Match(line, "=\s*(\d+)")
                If spaceMatch.Success Then
                    fontHeight = Integer.Parse(spaceMatch.Groups(1).Value)
                End If
            End If
        Next

        ' Or evaluates both sides; a missing or zero value in either aborts, since both are needed
        ' to size a glyph.
        If (fontWidth = 0 Or fontHeight = 0) Then
            MessageBox.Show("Could not find Symbol FontSndPixelsX or FontSndSpaceY in file.")
            Exit Sub
        End If

        ' -----------------------------------------------------------
        ' 2. Extract TableFont line codes
        ' -----------------------------------------------------------
        Dim startIndex As Integer = -1
        ' Only the first line containing both "Dim TableFont" and an equals sign starts the data.
        For i As Integer = 0 To lines.Length - 1
            If lines(i).Contains("Dim TableFont") AndAlso lines(i).Contains("=") Then
                startIndex = i
                Exit For
            End If
        Next

        If startIndex = -1 Then
            MessageBox.Show("Could not find TableFont definition in file.")
            Exit Sub
        End If

        Dim combinedHex As New List(Of Byte)()

        ' Extract ALL 0xNN values cleanly
        For i As Integer = startIndex To lines.Length - 1
            Dim line As String = lines(i).Trim()

            ' Strip comments correctly
            Dim idx = line.IndexOf("'"c)
            If idx >= 0 Then
                line = line.Substring(0, idx).Trim()
            End If

            If String.IsNullOrWhiteSpace(line) Then
                Continue For
            End If

            ' If this is the first line, strip the variable declaration so we don't accidentally catch numbers in the array name
            If line.StartsWith("Dim TableFont") Then
                Dim eqIdx = line.IndexOf("="c)
                If eqIdx > -1 Then
                    line = line.Substring(eqIdx + 1).Trim()
                End If
            End If

            ' Strip trailing comma / underscore
            line = line.TrimEnd("_", ",")

            ' Extract hex constants
            Dim matches = Regex.Matches(line, "0x[0-9A-Fa-f]+")
            For Each m As Match In matches
                ' Convert.ToByte with base 16 accepts the 0x prefix; a constant above 0xFF raises
                ' an OverflowException.
                combinedHex.Add(Convert.ToByte(m.Value, 16))
            Next
        Next

        If combinedHex.Count = 0 Then
            MessageBox.Show("No font data found.")
            Exit Sub
        End If

        ' -----------------------------------------------------------
        ' 3. Split data into glyphs
        ' -----------------------------------------------------------
        Dim allGlyphs As New List(Of Byte())
        ' Each row is padded to whole bytes: a 12-pixel-wide, 16-row font uses (12+7)\8 = 2 bytes
        ' per row and 32 bytes per glyph.
        Dim bytesPerRow As Integer = (fontWidth + 7) \ 8
        Dim glyphBytes As Integer = bytesPerRow * fontHeight

        For offset As Integer = 0 To combinedHex.Count - 1 Step glyphBytes
            ' Trailing bytes that do not fill a whole glyph are dropped; e.g. 100 bytes with
            ' 32-byte glyphs give three glyphs and ignore the last 4.
            If offset + glyphBytes > combinedHex.Count Then Exit For
            Dim tmp(glyphBytes - 1) As Byte
            Array.Copy(combinedHex.ToArray(), offset, tmp, 0, glyphBytes)
            allGlyphs.Add(tmp)
        Next

        If allGlyphs.Count = 0 Then
            MessageBox.Show("No glyphs extracted from data.")
            Exit Sub
        End If

        ' -----------------------------------------------------------
        ' 4. Layout + bitmap creation
        ' -----------------------------------------------------------
        Dim scale As Integer = 1
        Dim glyphStrideXs As Integer = fontWidth * scale
        ' The computed size is clamped to 480–600 pixels each way, and wrapping below uses the
        ' clamped width, not glyphsPerRow. For 95 glyphs of 12x16, glyphsPerRow 15 gives 180 wide,
        ' raised to 480, and ceil(95/15) = 7 rows give 112 high, raised to 480. Drawing then fits
        ' 480/12 = 40 glyphs per row, in three rows.
        Dim glyphsPerRow As Integer = Math.Min(15, Math.Max(3, allGlyphs.Count))
        Dim bmpWidth As Integer = fontWidth * scale * glyphsPerRow
        Dim glyphRows As Integer = CInt(Math.Ceiling(allGlyphs.Count / glyphsPerRow))
        Dim bmpHeight As Integer = fontHeight * scale * glyphRows

        ' Keep width/height between 480 and 600
        bmpWidth = Math.Max(480, Math.Min(600, bmpWidth))
        bmpHeight = Math.Max(480, Math.Min(600, bmpHeight))
        Dim bmp As New Windows.Media.Imaging.WriteableBitmap(bmpWidth, bmpHeight, 96, 96, Windows.Media.PixelFormats.Bgra32, Nothing)
        ' Bgra32 takes four bytes per pixel in blue, green, red, alpha order; this buffer is
        ' filled first and then copied to the bitmap in one WritePixels call.
        Dim pixels(bmpWidth * bmpHeight * 4 - 1) As Byte

        ' black background
        For i As Integer = 0 To pixels.Length - 1 Step 4
            pixels(i) = 0   ' B
            pixels(i + 1) = 0 ' G
            pixels(i + 2) = 0 ' R
            pixels(i + 3) = 255 ' A
        Next

        Dim currentX As Integer = 0
        Dim currentY As Integer = 0

        For Each glyph In allGlyphs
            ' Starts a new row when the next glyph would pass the right edge of the bitmap.
            If currentX + (fontWidth * scale) > bmpWidth Then
                currentX = 0           ' first column
                currentY += (fontHeight * scale)    ' next row
            End If

            For row As Integer = 0 To fontHeight - 1
                For col As Integer = 0 To fontWidth - 1
                    ' Bits are read most significant first: column 9 of a row is byte 1 of that
                    ' row, bit 7 - (9 Mod 8) = 6.
                    Dim byteIndex As Integer = row * bytesPerRow + (col \ 8)
                    Dim bitIndex As Integer = 7 - (col Mod 8)
                    If (glyph(byteIndex) And (1 << bitIndex)) <> 0 Then
                        ' With scale 1 each set bit paints one pixel; a larger scale would paint a
                        ' scale-by-scale block.
                        For sy As Integer = 0 To scale - 1
                            For sx As Integer = 0 To scale - 1
                                Dim xx As Integer = currentX + col * scale + sx
                                Dim yy As Integer = currentY + row * scale + sy
                                ' Pixels beyond the bitmap are skipped, so glyphs that wrap below
                                ' its bottom edge are cut off instead of indexing outside the
                                ' buffer.
                                If xx < bmpWidth And yy < bmpHeight Then
                                    Dim i As Integer = (yy * bmpWidth + xx) * 4
                                    pixels(i) = 255 ' B
                                    pixels(i + 1) = 255  ' G
                                    pixels(i + 2) = 255  ' R
                                    pixels(i + 3) = 255 ' A
                                End If
                            Next
                        Next
                    End If
                Next
            Next
            currentX += glyphStrideXs
        Next

        ' Stride is bmpWidth * 4 bytes, matching the row layout of the pixel buffer.
        bmp.WritePixels(New Windows.Int32Rect(0, 0, bmpWidth, bmpHeight), pixels, bmpWidth * 4, 0)

        ' -----------------------------------------------------------
        ' 5. Show window
        ' -----------------------------------------------------------
        ShowBitmapInSingleWindow(bmp, selectedFile)
    End Sub

    ''' <summary>
    ''' Reuses one viewer window for every preview and creates it only when GlyphWindow is Nothing.
    ''' The Closed handler resets the field because a closed WPF window cannot be shown again.
    ''' </summary>
    Public Sub ShowBitmapInSingleWindow(bmp As WriteableBitmap, fileName As String)
        ' Create a window only once
        If GlyphWindow Is Nothing Then
            GlyphWindow = New Window()
            GlyphWindow.Title = "Glyph Viewer : " & fileName
            GlyphWindow.Background = Windows.Media.Brushes.Black
            GlyphWindow.ResizeMode = ResizeMode.CanResize
            GlyphWindow.WindowStartupLocation = WindowStartupLocation.CenterScreen
            AddHandler GlyphWindow.Closed, AddressOf Me.GlyphWindow_Closed
        Else
            GlyphWindow.Title = "Glyph Viewer : " & fileName
        End If

        ' Image control for the bitmap
        Dim img As New Image()
        img.Source = bmp
        img.Stretch = Media.Stretch.None
        img.HorizontalAlignment = HorizontalAlignment.Left
        img.VerticalAlignment = VerticalAlignment.Top
        img.SetValue(RenderOptions.BitmapScalingModeProperty, BitmapScalingMode.NearestNeighbor)

        ' ScrollViewer always
        Dim viewer As New ScrollViewer()
        viewer.HorizontalScrollBarVisibility = ScrollBarVisibility.Auto
        viewer.VerticalScrollBarVisibility = ScrollBarVisibility.Auto
        viewer.Background = Media.Brushes.Black
        viewer.Content = img

        ' Set content once
        GlyphWindow.Content = viewer

        ' Determine if window should take the TFT size
        Dim bitmapWidth As Double = bmp.PixelWidth
        Dim bitmapHeight As Double = bmp.PixelHeight
        ' IsChecked is a nullable Boolean, so an unchecked or indeterminate preview box falls
        ' through to the clamped size. When fitting, both TFT boxes must hold integers or
        ' Integer.Parse throws.
        Dim shouldFit As Boolean? = Cb_Preview.IsChecked AndAlso Not String.IsNullOrWhiteSpace(TB_TFT_Width.Text)
        If shouldFit AndAlso Not String.IsNullOrWhiteSpace(TB_TFT_Height.Text) Then
            ' Set window size if fitting
            GlyphWindow.Width = Integer.Parse(TB_TFT_Width.Text)
            GlyphWindow.Height = Integer.Parse(TB_TFT_Height.Text)
        Else
            ' Still enforce minimum of 480 if not fitting
            ' Set minimum width/height
            GlyphWindow.Width = Math.Max(480, Math.Min(600, bitmapWidth))
            GlyphWindow.Height = Math.Max(480, Math.Min(600, bitmapHeight))
        End If
        ' Show window if not already visible
        If Not GlyphWindow.IsVisible Then
            GlyphWindow.Show()
        Else
            ' If already visible, refresh content
            GlyphWindow.Content = viewer
        End If
        ' Make sure window is in front
        GlyphWindow.Topmost = True
        ' Topmost keeps the viewer above the main window, and focus goes back to the main window
        ' so keyboard browsing of the font list can continue while the preview updates.
        Application.Current.MainWindow.Focus()
        Keyboard.Focus(Application.Current.MainWindow)
    End Sub

    ''' <summary>
    ''' Clearing the field lets ShowBitmapInSingleWindow and the close checks in this class treat a
    ''' closed viewer as absent.
    ''' </summary>
    Private Sub GlyphWindow_Closed(ByVal sender As Object, ByVal e As EventArgs)
        ' When the Glyph Viewer window is closed, set it to Nothing so that a new window can be created later.
        GlyphWindow = Nothing
    End Sub
End Class
