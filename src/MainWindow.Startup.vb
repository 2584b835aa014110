' Sets up the main window when it loads: creates a named mutex, forces US number formatting,
' styles the five action buttons, attaches two-part tooltips, and fills each option combo box with
' its choices, selecting the first entry. Beside most combo boxes it seeds a matching text
' fragment made of a header line and a $define set to 0, and it clears the SND font size counters.
' The three tooltip helpers build the same black popup with a bold blue title over white wrapped
' text; they differ only in the control type they accept. The last steps reset both font sections
' and rebuild the read-only output box, so that call runs once all defaults above are in place.
Imports System.IO
Imports System.Threading
Imports System.Globalization
Imports System.Xaml
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Documents

Partial Public Class MainWindow
    Inherits System.Windows.Window

    'windows define---------------------------------------------------------------------------------------------------------------------------------------------
    Dim version As Double = 1.04


    ''' <summary>
    ''' Parallel tables declared with bounds 0 to 256, so each holds 257 entries and one index can
    ''' address a slot in all four SND arrays at once; the Byte tables can only hold values from 0
    ''' to 255.
    ''' </summary>
    Dim SndFontAddedArray(256) As Byte
    Dim SndFontFileNameArray(256) As String
    Dim SndFontMaxHeightArray(256) As Byte
    Dim SndFontMaxWidthArray(256) As Byte

    ''' <summary>
    ''' Same 0-to-256 bounds as the SND tables, giving the BDF side 257 slots per array.
    ''' </summary>
    Dim BdfFontAddedArray(256) As Byte
    Dim BdfFontFileNameArray(256) As String

    ''' <summary>
    ''' Starts False and is not changed anywhere in this startup code.
    ''' </summary>
    Dim isUpdatingTextBoxes As Boolean = False

    ''' <summary>
    ''' These three flags also start False and are left untouched during loading, so the first
    ''' handlers to run afterwards see them cleared.
    ''' </summary>
    Dim UserChangingSND As Boolean = False
    Dim UserChangingBDF As Boolean = False
    Dim FileOpened As Boolean = False

    'Windows -------------------------------------------------------------------------------------------------------------------------Windows
    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        ' A named mutex is an operating-system object, so any process that opens one with this
        ' exact name gets the same mutex. Passing False means the window does not take ownership
        ' when creating it; code must wait on it before relying on exclusive access.
        objMutex = New Mutex(False, "SdCardWriteRGB565")
        InitializeComponent()
        ' Only this thread's culture changes. It matters for the title on the next line: under
        ' en-US, version 1.04 prints as "1.04", whereas under a culture that uses a comma as
        ' decimal separator it would print "1,04".
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
        Title = "TFT_Graphic_Lib " & version.ToString
        ' Each of the five action buttons gets hit testing switched on and the same opaque amber
        ' colour, alpha 255, red 162, green 108, blue 13; a separate brush object is created for
        ' every button rather than one shared brush.
        Button_Open.IsHitTestVisible = True
        Button_Open.Background = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromArgb(255, 162, 108, 13))
        Button_Save.IsHitTestVisible = True
        Button_Save.Background = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromArgb(255, 162, 108, 13))
        Button_Font_Add_SND.IsHitTestVisible = True
        Button_Font_Add_SND.Background = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromArgb(255, 162, 108, 13))
        Button_Font_Add_BDF.IsHitTestVisible = True
        Button_Font_Add_BDF.Background = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromArgb(255, 162, 108, 13))
        Button_Clipboard.IsHitTestVisible = True
        Button_Clipboard.Background = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromArgb(255, 162, 108, 13))

        ' Define button tooltips dictionary
        Dim buttonTooltips As New Dictionary(Of Button, (Title As String, Description As String)) From {
            {Button_Open, ("OPEN PROFILE FILE", "Open and load an existing profile." & vbCrLf & vbCrLf & "Full description at www.displaylib.example")},
            {Button_Save, ("SAVE PROFILE FILE", "Save the current settings to a profile file." & vbCrLf & vbCrLf & "Full description at www.displaylib.example")},
            {Button_Font_Add_SND, ("ADD/REMOVE SND FONT", "Add the selected SND font if it's not in the list, or remove it if it already exists." & vbCrLf & vbCrLf & "Full description at www.displaylib.example")},
            {Button_Font_Add_BDF, ("ADD/REMOVE BDF FONT", "Add the selected BDF font if it's not in the list, or remove it if it already exists." & vbCrLf & vbCrLf & "Full description at www.displaylib.example")},
            {Button_Clipboard, ("COPY TO CLIPBOARD", "Copies the library setup info so you can paste it elsewhere.")}
                                                    }

        ' Define combobox tooltips dictionary
        Dim combotooltips As New Dictionary(Of ComboBox, (Title As String, Description As String)) From {
            {CB_MCU, ("MICROCONTROLLER TYPE", "Select the type of microcontroller: 8-bit PICs or 16-bit PICs." & vbCrLf & vbCrLf & "Full description at www.displaylib.example")},
            {CB_Sprites, ("SPRITES (GRAPHIC BUFFER)", "Select whether sprites are used. If used, declare RAM buffer size in pixels. Each pixel takes 2 bytes." & vbCrLf & vbCrLf & "Full description at www.displaylib.example")},
            {CB_TFT_IC, ("TFT DRIVER TYPE", "Select the appropriate graphic driver IC used by your TFT display module." & vbCrLf & vbCrLf & "Full description at www.displaylib.example")},
            {CB_Pixel_Check, ("PIXEL CHECK", "Enable or disable pixel verification at screen boundaries. Verification may reduce performance." & vbCrLf & vbCrLf & "Full description at www.displaylib.example")},
            {CB_TFT_COM, ("TFT MODULE COMMUNICATION",
             "Select how pixels are transferred from MCU to TFT:" & vbCrLf &
             "SPI_1/SPI_2 - hardware SPI" & vbCrLf &
             "SPI_SW - software SPI (bitbanging)" & vbCrLf &
             "PAR_2x8b - 2x8-bit Parallel (8-bit MCUs)" & vbCrLf &
             "PAR_16b - 16-bit Parallel (16-bit MCUs)" & vbCrLf &
             "PAR_FSW - full software parallel" & vbCrLf &
             "PAR_HSW - high byte software, low byte hardware" & vbCrLf &
             "PAR_LSW - low byte software, high byte hardware" & vbCrLf & vbCrLf &
             "Full description at www.displaylib.example")},
            {CB_Touch_IC, ("TOUCH SCREEN", "Select the touch driver used. Currently only XPT2046 and its analogs are supported." & vbCrLf & vbCrLf & "Full description at www.displaylib.example")},
            {CB_Touch_COM, ("TOUCH COMMUNICATION", "Select how MCU communicates with the touch driver. Currently only software SPI (bitbanging) is used." & vbCrLf & vbCrLf & "Full description at www.displaylib.example")},
            {CB_SD_Card, ("SD CARD", "Select whether an SD card is used. Can store bitmaps, raw video, screenshots, or other data." & vbCrLf & vbCrLf & "Full description at www.displaylib.example")},
            {CB_SD_FAT, ("FAT SYSTEM", "Select FAT16/FAT32 for standard file access or RAW for fast indexed storage of large data sets." & vbCrLf & vbCrLf & "Full description at www.displaylib.example")},
            {CB_SD_COM, ("SD CARD COMMUNICATION",
             "Select how MCU communicates with SD card:" & vbCrLf &
             "SPI_1/SPI_2 - hardware SPI" & vbCrLf &
             "SPI_SW - software SPI (bitbanging)" & vbCrLf &
             vbCrLf &
             "Full description at www.displaylib.example")},
            {CB_MEM_MAIN, ("MEMORY", "Select memory type. FLASH currently supported. Can store bitmaps Or screenshots." & vbCrLf & vbCrLf & "Full description at www.displaylib.example")},
            {CB_MEM_COM, ("MEMORY COMMUNICATION",
             "Select how MCU communicates with memory:" & vbCrLf &
             "SPI_1/ SPI_2 - hardware SPI" & vbCrLf &
             "SPI_SW - software SPI (bitbanging)" & vbCrLf &
             vbCrLf &
             "Full description at www.displaylib.example")},
            {CB_Font_SND, ("SND (REGULAR) FONT", "Select a standard font. Add or remove font using the 'A/R SND' button. Multiple fonts increase MCU memory usage." & vbCrLf & vbCrLf & "Full description at www.displaylib.example")},
            {CB_Font_Smooth, ("SND FONT SMOOTH RESIZE", "Enable smoothing when resizing standard fonts. May appear bolder and reduce display speed. Practical on memory-limited MCUs." & vbCrLf & vbCrLf & "Full description at www.displaylib.example")},
            {CB_Font_BDF, ("BDF FONT", "Select a TTF-converted BDF font. Add or remove font using the 'A/R BDF' button. Multiple fonts increase MCU memory usage." & vbCrLf & vbCrLf & "Full description at www.displaylib.example")}
                                                    }

        ' Apply tooltips to buttons
        For Each entry In buttonTooltips
            ' Entries are keyed by the control instance, so a control can appear only once; the
            ' tuple's named fields supply the bold title and the body. Each tooltip is
            ' independent, so the order the dictionary yields entries does not matter.
            SetFormattedTooltipB(entry.Key, entry.Value.Title, entry.Value.Description)
        Next


        ' Apply tooltips to combo boxes
        For Each entry In combotooltips
            ' Same pattern as for the buttons, routed through the ComboBox-typed helper.
            SetFormattedTooltipC(entry.Key, entry.Value.Title, entry.Value.Description)
        Next


        'for textbox
        AddTooltip(TB_Sprites_BufferSize, "RAM BUFFER SIZE", "Defines the total RAM buffer size in pixels." & vbCrLf & "Each pixel uses 2 bytes of RAM.")
        ' AddTooltip accepts any Control, so text boxes go straight through without a dictionary;
        ' every call replaces whatever tooltip that control had before.
        AddTooltip(TB_Sprites_BufferNumber, "NUMBER OF BUFFERS", "Defines the maximum number of virtual buffers to manage." & vbCrLf & "Each buffer requires additional system variables.")

        ' Width is always the larger dimension and height the smaller, whatever way the panel is
        ' mounted.
        AddTooltip(TB_TFT_Width, "SCREEN WIDTH", "Specifies the TFT module width. Use the larger dimension regardless of the screen’s physical orientation.")
        AddTooltip(TB_TFT_Height, "SCREEN HEIGHT", "Specifies the TFT module height. Use the smaller dimension regardless of the screen’s physical orientation.")

        AddTooltip(TB_Width_Offset, "WIDTH OFFSET", "Number of pixels to shift the image horizontally to align it with the display’s outer edges.")
        AddTooltip(TB_Height_Offset, "HEIGHT OFFSET", "Number of pixels to shift the image vertically to align it with the display’s outer edges.")

        AddTooltip(TB_SD_CS, "CHIP SELECT", "SD card chip-select pin.")
        AddTooltip(TB_SD_MOSI, "MASTER OUTPUT SLAVE INPUT", "SD card MOSI (data output from MCU) pin.")
        AddTooltip(TB_SD_MISO, "MASTER INPUT SLAVE OUTPUT", "SD card MISO (data input to MCU) pin.")
        AddTooltip(TB_SD_SCLK, "CLOCK", "SD card serial clock pin.")

        AddTooltip(TB_MEM_CS, "CHIP SELECT", "Memory chip-select pin.")
        AddTooltip(TB_MEM_MOSI, "MASTER OUTPUT SLAVE INPUT", "Memory MOSI (data output from MCU) pin.")
        AddTooltip(TB_MEM_MISO, "MASTER INPUT SLAVE OUTPUT", "Memory MISO (data input to MCU) pin.")
        AddTooltip(TB_MEM_SCLK, "CLOCK", "Memory serial clock pin.")

        AddTooltip(TB_MEM_Page_Size, "PAGE SIZE", "Internal memory page size in bytes." & vbCrLf & "Common values: 128 or 256 bytes.")
        AddTooltip(TB_MEM_Sector_Size, "SECTOR SIZE", "Internal memory sector size in bytes." & vbCrLf & "Common values: 2048 or 4096 bytes.")
        AddTooltip(TB_MEM_Sector_Count, "NUMBER OF SECTORS", "Total number of memory sectors, depending on the chip size.")
        ' The minimum of 256 and step of 128 appear only in the help text; nothing in this method
        ' enforces them.
        AddTooltip(TB_MEM_File_Count, "MAXIMUM NUMBER OF FILES", "Specifies the maximum number of files the system should manage." & vbCrLf & "Min 256, increments by 128")


        AddTooltip(TB_MEM_Write_Delay, "PAGE WRITE DELAY", "Delay in milliseconds after a page write starts." & vbCrLf & "Typical range: 5–10 ms.")

        AddTooltip(TB_Font_H_Space, "MAXIMUM FONT HORIZONTAL SPACE", "Automatically detected by TFT_Graphic_Lib from included SND fonts." & vbCrLf & "Can be set manually, 8, 16, 24, or 32 pixels.")
        AddTooltip(TB_Font_V_Space, "MAXIMUM FONT VERTICAL SPACE", "Automatically detected by TFT_Graphic_Lib from included SND fonts." & vbCrLf & "Can be set manually, 8, 16, 24, or 32 pixels.")


        AddTooltip(TB_TFT_RST, "CHIP RESET", "TFT module reset (RST) pin.")
        AddTooltip(TB_TFT_CS, "CHIP SELECT", "TFT module chip-select (CS) pin.")
        AddTooltip(TB_TFT_DC, "DATA/COMMAND", "TFT module data/command (DC) pin.")

        AddTooltip(TB_TFT_MOSI_WR, "MASTER OUTPUT SLAVE INPUT / WRITE", "For SPI: TFT MOSI or SDA pin." & vbCrLf & "For parallel: WR pin." & vbCrLf & "Note: For 4-pin SPI, this is SDA.")
        AddTooltip(TB_TFT_MISO_RD, "MASTER INPUT SLAVE OUTPUT / READ", "For SPI: TFT MISO pin." & vbCrLf & "For parallel: RD pin." & vbCrLf & "Note: Not used in 4-pin SPI, set equal to MOSI.")

        ' These pin boxes are reused across protocols, so each tooltip lists every role its box
        ' can play, one line per transfer mode offered in CB_TFT_COM.
        AddTooltip(TB_TFT_SCLK_HB_LB_B15, "CLOCK / HIGH BYTE / LOW BYTE / DATA WORD / BIT.15", "Depending on protocol:" & vbCrLf & "SPI_x → SCLK" & vbCrLf & "PAR_16b → TFT data word (ex 16b: PORTB)" & vbCrLf & "PAR_2x8b → high byte of TFT data word" & vbCrLf & "(ex 8b: PORTD or ex 16b: PORTD.LowByte)" & vbCrLf & "PAR_LSW → high byte of TFT data word" & vbCrLf & "(ex 16b: PORTD.LowByte or PORTD.HighByte)" & vbCrLf & "PAR_HSW → low byte of TFT data word" & vbCrLf & "(ex 16b: PORTD.LowByte or PORTD.HighByte)" & vbCrLf & "PAR_FSW → bit 15 of TFT data word")
        AddTooltip(TB_TFT_LB_B15_B14_B7, "LOW BYTE / BIT.15 / BIT.14 / BIT.7", "Depending on protocol:" & vbCrLf & "PAR_2x8b → low byte of TFT data word" & vbCrLf & "(ex 8b: PORTB or ex 16b: PORTB.HighByte)" & vbCrLf & "PAR_LSW → bit 7 of TFT data word" & vbCrLf & "PAR_HSW → bit 15 of TFT data word" & vbCrLf & "PAR_FSW → bit 14 of TFT data word")
        AddTooltip(TB_TFT_B14_B13_B6, "BIT.14 / BIT.13 / BIT.6", "Depending on protocol:" & vbCrLf & "PAR_LSW → bit 6 of TFT data word" & vbCrLf & "PAR_HSW → bit 14 of TFT data word" & vbCrLf & "PAR_FSW → bit 13 of TFT data word")
        AddTooltip(TB_TFT_B13_B12_B5, "BIT.13 / BIT.12 / BIT.5", "Depending on protocol:" & vbCrLf & "PAR_LSW → bit 5 of TFT data word" & vbCrLf & "PAR_HSW → bit 13 of TFT data word" & vbCrLf & "PAR_FSW → bit 12 of TFT data word")
        AddTooltip(TB_TFT_B12_B11_B4, "BIT.12 / BIT.11 / BIT.4", "Depending on protocol:" & vbCrLf & "PAR_LSW → bit 4 of TFT data word" & vbCrLf & "PAR_HSW → bit 12 of TFT data word" & vbCrLf & "PAR_FSW → bit 11 of TFT data word")
        ' This box doubles as the slow command string when hardware SPI is chosen, and TB_TFT_B4
        ' below holds the fast one.
        AddTooltip(TB_TFT_B11_B10_B3, "BIT.11 / BIT.10 / BIT.3 / TFT_COM_Slow", "Depending on protocol:" & vbCrLf & "PAR_LSW → bit 3 of TFT data word" & vbCrLf & "PAR_HSW → bit 11 of TFT data word" & vbCrLf & "PAR_FSW → bit 10 of TFT data word" & vbCrLf & "SPI_1/SPI_2 → TFT COM Slow Command String")
        AddTooltip(TB_TFT_B10_B9_B2, "BIT.10 / BIT.9 / BIT.2", "Depending on protocol:" & vbCrLf & "PAR_LSW → bit 2 of TFT data word" & vbCrLf & "PAR_HSW → bit 10 of TFT data word" & vbCrLf & "PAR_FSW → bit 9 of TFT data word")
        AddTooltip(TB_TFT_B9_B8_B1, "BIT.9 / BIT.8 / BIT.1", "Depending on protocol:" & vbCrLf & "PAR_LSW → bit 1 of TFT data word" & vbCrLf & "PAR_HSW → bit 9 of TFT data word" & vbCrLf & "PAR_FSW → bit 8 of TFT data word")
        AddTooltip(TB_TFT_B8_B7_B0, "BIT.8 / BIT.7 / BIT.0", "Depending on protocol:" & vbCrLf & "PAR_LSW → bit 0 of TFT data word" & vbCrLf & "PAR_HSW → bit 8 of TFT data word" & vbCrLf & "PAR_FSW → bit 7 of TFT data word")
        AddTooltip(TB_TFT_B6, "BIT.6", "PAR_FSW → bit 6 of TFT data word.")
        AddTooltip(TB_TFT_B5, "BIT.5", "PAR_FSW → bit 5 of TFT data word.")
        AddTooltip(TB_TFT_B4, "BIT.4 / TFT_COM_Fast", "PAR_FSW → bit 4 of TFT data word." & vbCrLf & "SPI_1/SPI_2 → TFT COM Fast Command String")
        AddTooltip(TB_TFT_B3, "BIT.3", "PAR_FSW → bit 3 of TFT data word.")
        AddTooltip(TB_TFT_B2, "BIT.2", "PAR_FSW → bit 2 of TFT data word.")
        AddTooltip(TB_TFT_B1, "BIT.1", "PAR_FSW → bit 1 of TFT data word.")
        AddTooltip(TB_TFT_B0, "BIT.0", "PAR_FSW → bit 0 of TFT data word.")

        ' Cb_Preview goes through the same Control-typed helper as the text boxes.
        AddTooltip(Cb_Preview, "FONT PREVIEW WINDOW SIZE", "Checked: Sets the preview window to the TFT Width and Height." & vbCrLf & "Unchecked: Uses a larger preview window." & vbCrLf & "When set to the TFT size, the preview shows the glyphs at their actual display size.")


        ' The output box is filled only by code, first by UpdateTextBoxOutputText at the end of
        ' this method.
        TB_Output.IsReadOnly = True

        '--========================== TFT ============================
        CB_TFT_IC.Items.Add("NOT_USED")
        CB_TFT_IC.Items.Add("GC9A01")
        CB_TFT_IC.Items.Add("GC9D01")
        CB_TFT_IC.Items.Add("GC9107")
        CB_TFT_IC.Items.Add("GC9203")
        CB_TFT_IC.Items.Add("GC9307")
        CB_TFT_IC.Items.Add("ILI9225")
        CB_TFT_IC.Items.Add("ILI9225B")
        CB_TFT_IC.Items.Add("ILI9341")
        CB_TFT_IC.Items.Add("ILI9342")
        CB_TFT_IC.Items.Add("ILI9486")
        CB_TFT_IC.Items.Add("ILI9488")
        CB_TFT_IC.Items.Add("JD9853")
        CB_TFT_IC.Items.Add("NV3007")
        CB_TFT_IC.Items.Add("NV3023B")
        CB_TFT_IC.Items.Add("NV3030B")
        CB_TFT_IC.Items.Add("NT35510")
        CB_TFT_IC.Items.Add("ST7735")
        CB_TFT_IC.Items.Add("ST7735S")
        CB_TFT_IC.Items.Add("ST7789")
        CB_TFT_IC.Items.Add("ST7789V")
        CB_TFT_IC.Items.Add("ST7796S")
        ' NOT_USED is added first, so index 0 starts the display driver as disabled. If a
        ' SelectionChanged handler is attached, moving from no selection to index 0 raises it
        ' here.
        CB_TFT_IC.SelectedIndex = 0


        '--========================== TFT PIXEL CHECK ============================
        TftPixelCheckText = ""
        ' The pixel-check text and the four size and offset fields all start as empty strings.
        TB_TFT_Width_Text = ""
        TB_TFT_Height_Text = ""
        TB_Width_Offset_Text = ""
        TB_Height_Offset_Text = ""

        CB_Pixel_Check.Items.Add("NO")
        CB_Pixel_Check.Items.Add("YES")
        CB_Pixel_Check.SelectedIndex = 0


        '--========================== MCU ============================
        CB_MCU.Items.Add("8b PIC")
        CB_MCU.Items.Add("16b PIC")
        ' The default choice, "8b PIC", sits at index 0.
        CB_MCU.SelectedIndex = 0

        ' Assigned with = rather than &=, so it replaces anything stored in MCUText before,
        ' including during the selection above; the 0 in the $define mirrors the index just
        ' selected.
        MCUText = "'================ MCU =======================" & vbCrLf
        MCUText &= "$define McuType              0" & vbCrLf

        ' Chr(34) is a double quote, and + and & both concatenate here because every operand is a
        ' string. The result is Include, padding spaces, then "TftLib\TFT_Graphic_Lib.inc" in
        ' quotes and a line break.
        MainIncludeText = "Include                      " & Chr(34) + "TftLib\TFT_Graphic_Lib.inc" + Chr(34) & vbCrLf

        '--========================== TOUCH IC ============================
        CB_Touch_IC.Items.Add("NOT_USED")
        CB_Touch_IC.Items.Add("XPT2046")
        CB_Touch_IC.Items.Add("ADS7843")
        ' Touch starts at NOT_USED, which matches the TOUCH_IC value of 0 written into the
        ' fragment below.
        CB_Touch_IC.SelectedIndex = 0

        TouchICText = "'================ TFT TOUCH =================" & vbCrLf
        TouchICText &= "$define TOUCH_IC             0" & vbCrLf


        '--========================== SD CARD ============================
        CB_SD_Card.Items.Add("NOT_USED")
        CB_SD_Card.Items.Add("USED")
        CB_SD_Card.SelectedIndex = 0

        ' The fragment is rebuilt from scratch with =, and SDCardUsed 0 matches the NOT_USED entry
        ' at index 0.
        SdCardText = "'================ SD CARD ===================" & vbCrLf
        SdCardText &= "$define SDCardUsed           0" & vbCrLf

        '--============================ MEMORY ==========================================
        CB_MEM_MAIN.Items.Add("NOT_USED")
        CB_MEM_MAIN.Items.Add("FLASH")
        CB_MEM_MAIN.SelectedIndex = 0

        ' Memory follows the same rule: index 0 is NOT_USED and the fragment declares MemoryType
        ' as 0.
        CB_MEM_Text = "'================ MEMORY ====================" & vbCrLf
        CB_MEM_Text &= "$define MemoryType           0" & vbCrLf

        '--============================ FONT 1 ==========================================
        CB_Font_SND.Items.Add("NOT_USED")
        ' NOT_USED is added before the font names are appended, so it keeps index 0 and the
        ' SelectedIndex of 0 below still picks it however many fonts are found, including none.
        GetSndFonts()
        CB_Font_SND.SelectedIndex = 0

        CB_Font_SND_Text = "'=============== SND FONT ===================" & vbCrLf
        CB_Font_SND_Text &= "$define FontSNDUsed          0" & vbCrLf


        ' Counters start at zero: no SND font counted yet, so no maximum glyph width or height
        ' either.
        SndFontUsed = 0
        SndMaxWidth = 0
        SndMaxHeight = 0


        '--============================ FONT 2 BDF ==========================================
        CB_Font_BDF.Items.Add("NOT_USED")
        ' Same order as the SND list: the placeholder first, then the fonts, then index 0
        ' selected.
        GetBdfFonts()
        CB_Font_BDF.SelectedIndex = 0

        CB_Font_BDF_Text = "'=============== BDF FONT ===================" & vbCrLf
        CB_Font_BDF_Text &= "$define FontBDFUsed          0" & vbCrLf

        '--============================ Smooth ==========================================
        CB_Font_Smooth.Items.Add("NOT_USED")
        CB_Font_Smooth.Items.Add("SMOOTH")
        CB_Font_Smooth.SelectedIndex = 0

        '--============================ Sprites ==========================================
        CB_Sprites.Items.Add("NOT_USED")
        CB_Sprites.Items.Add("USED")
        CB_Sprites.SelectedIndex = 0

        ' SpritesUsed 0 matches NOT_USED at index 0 in CB_Sprites.
        CB_Sprites_Text = "'================ SPRITES ===================" & vbCrLf
        CB_Sprites_Text &= "$define SpritesUsed          0" & vbCrLf


        ' Both font sections are reset before the output is built; UpdateTextBoxOutputText comes
        ' last so it works from all the defaults set above.
        ResetFontSnd()
        ResetFontBdf()
        UpdateTextBoxOutputText()


    End Sub
    '-------------------------------------------------------------------------------------------------------------------------End Windows


    Private Sub SetFormattedTooltipB(target As Button, title As String, description As String)

        ' Builds a two-line tooltip for a button: a vertical StackPanel holding a title TextBlock
        ' above a body TextBlock.
        Dim panel As New StackPanel()

        ' Bold DeepSkyBlue title with a 3-pixel gap beneath it; wrapping at a MaxWidth of 350
        ' keeps a long title from widening the popup.
        Dim header As New TextBlock() With {
        .Text = title,
        .FontWeight = FontWeights.Bold,
        .Foreground = Brushes.DeepSkyBlue,
        .Margin = New Thickness(0, 0, 0, 3),
        .TextWrapping = TextWrapping.Wrap,
        .MaxWidth = 350
    }
        panel.Children.Add(header)

        ' White body text wraps at the same 350 width as the title, so both lines align; the
        ' vbCrLf breaks inside descriptions still start new lines.
        Dim body As New TextBlock() With {
        .Text = description,
        .TextWrapping = TextWrapping.Wrap,
        .Foreground = Brushes.White,
        .MaxWidth = 350
    }
        panel.Children.Add(body)

        ' Black background with a 1-pixel DeepSkyBlue border and 6 pixels of padding on every
        ' side; the white body and blue title are what read against the black.
        Dim toolTip As New ToolTip() With {
        .Content = panel,
        .Background = Brushes.Black,
        .BorderBrush = Brushes.DeepSkyBlue,
        .BorderThickness = New Thickness(1),
        .Padding = New Thickness(6)
    }

        ' Fresh panel and text elements are created on every call, since a WPF element can have
        ' only one visual parent and cannot be shared between tooltips.
        target.ToolTip = toolTip

    End Sub

    ''' <summary>
    ''' Same layout as SetFormattedTooltipB, only typed for ComboBox targets; a styling change has
    ''' to be made in all three helpers to keep the tooltips matching.
    ''' </summary>
    Private Sub SetFormattedTooltipC(target As ComboBox, title As String, description As String)

        Dim panel As New StackPanel()

        Dim header As New TextBlock() With {
        .Text = title,
        .FontWeight = FontWeights.Bold,
        .Foreground = Brushes.DeepSkyBlue,
        .Margin = New Thickness(0, 0, 0, 3),
        .TextWrapping = TextWrapping.Wrap,
        .MaxWidth = 350
    }
        panel.Children.Add(header)

        Dim body As New TextBlock() With {
        .Text = description,
        .TextWrapping = TextWrapping.Wrap,
        .Foreground = Brushes.White,
        .MaxWidth = 350
    }
        panel.Children.Add(body)

        Dim toolTip As New ToolTip() With {
        .Content = panel,
        .Background = Brushes.Black,
        .BorderBrush = Brushes.DeepSkyBlue,
        .BorderThickness = New Thickness(1),
        .Padding = New Thickness(6)
    }

        ' Assigning the property replaces any tooltip the combo box already had.
        target.ToolTip = toolTip

    End Sub

    ''' <summary>
    ''' General form taking any Control, used for the text boxes and the preview check box, with the
    ''' same title, body, colours, padding and widths as the two typed helpers.
    ''' </summary>
    Private Sub AddTooltip(ctrl As Control, title As String, text As String)

        Dim panel As New StackPanel()

        Dim header As New TextBlock() With {
      .Text = title,
      .FontWeight = FontWeights.Bold,
      .Foreground = Brushes.DeepSkyBlue,
      .Margin = New Thickness(0, 0, 0, 3),
      .TextWrapping = TextWrapping.Wrap,
      .MaxWidth = 350
  }
        panel.Children.Add(header)

        Dim body As New TextBlock() With {
      .Text = text,
      .TextWrapping = TextWrapping.Wrap,
      .Foreground = Brushes.White,
      .MaxWidth = 350
  }
        panel.Children.Add(body)

        Dim toolTip As New ToolTip() With {
      .Content = panel,
      .Background = Brushes.Black,
      .BorderBrush = Brushes.DeepSkyBlue,
      .BorderThickness = New Thickness(1),
      .Padding = New Thickness(6)
  }

        ' Each control receives its own ToolTip instance, so changing one later does not affect
        ' the others.
        ctrl.ToolTip = toolTip

    End Sub

End Class
