Imports System.Threading
Imports System.Windows

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class MainWindow
    Inherits System.Windows.Window
    Implements System.Windows.Markup.IComponentConnector

    ''' <summary>
    ''' A Mutex is owned by the thread that acquires it and must be released on that same
    ''' thread; releasing it from another thread throws.
    ''' </summary>
    Private objMutex As Mutex

    ''' <summary>
    ''' All String fields in this class start as Nothing, not as an empty string. Concatenating
    ''' with &amp; treats Nothing as empty, but calling a member on it, such as Length or Trim,
    ''' throws a NullReferenceException.
    ''' </summary>
    Private TextBoxOutputText As String

    Private TftICText As String
    Private MCUText As String
    Private TftPixelCheckText As String
    Private TftComText As String

    Private TB_TFT_Width_Text As String
    Private TB_TFT_Height_Text As String
    Private TB_Width_Offset_Text As String
    Private TB_Height_Offset_Text As String

    Private TB_TFT_RST_Text As String
    Private TB_TFT_CS_Text As String
    Private TB_TFT_DC_Text As String
    Private TB_TFT_MOSI_WR_Text As String
    Private TB_TFT_MISO_RD_Text As String

    ''' <summary>
    ''' The names of these text fields match the TB_ text boxes declared below, one field per
    ''' box.
    ''' </summary>
    Private TB_TFT_SCLK_HB_LB_B15_Text As String
    Private TB_TFT_LB_B15_B14_B7_Text As String
    Private TB_TFT_B14_B13_B6_Text As String
    Private TB_TFT_B13_B12_B5_Text As String
    Private TB_TFT_B12_B11_B4_Text As String
    Private TB_TFT_B11_B10_B3_Text As String
    ''' <summary>
    ''' Only B11_B10_B3 and B4 have a second field with an SPI suffix, and neither has a text
    ''' box of its own among the controls below.
    ''' </summary>
    Private TB_TFT_B11_B10_B3_SPI_SLOW_Text As String

    Private TB_TFT_B10_B9_B2_Text As String
    Private TB_TFT_B9_B8_B1_Text As String
    Private TB_TFT_B8_B7_B0_Text As String
    Private TB_TFT_B6_Text As String
    Private TB_TFT_B5_Text As String
    Private TB_TFT_B4_Text As String
    Private TB_TFT_B4_SPI_FAST_Text As String
    Private TB_TFT_B3_Text As String
    Private TB_TFT_B2_Text As String
    Private TB_TFT_B1_Text As String
    Private TB_TFT_B0_Text As String

    Private TouchICText As String
    Private TouchComText As String

    Private TB_T_CS_Text As String
    Private TB_T_IRQ_Text As String
    Private TB_T_MOSI_Text As String
    Private TB_T_MISO_Text As String
    Private TB_T_SCLK_Text As String
    Private TB_T_Z_Threshold_Text As String
    Private TB_T_Average_Points_Text As String
    Private TB_T_Median_Distance_Text As String

    Private SdCardText As String
    Private TB_SD_CS_Text As String
    Private TB_SD_MOSI_Text As String
    Private TB_SD_MISO_Text As String
    Private TB_SD_SCLK_Text As String
    Private CB_SD_FAT_Text As String
    Private CB_SD_COM_Text As String

    Private CB_MEM_Text As String
    Private CB_MEM_COM_Text As String
    Private TB_MEM_CS_Text As String
    Private TB_MEM_MOSI_Text As String
    Private TB_MEM_MISO_Text As String
    Private TB_MEM_SCLK_Text As String
    Private TB_MEM_Page_Size_Text As String
    Private TB_MEM_Sector_Size_Text As String
    Private TB_MEM_Sector_Count_Text As String
    Private TB_MEM_File_Count_Text As String
    Private TB_MEM_Write_Delay_Text As String

    Private CB_Font_SND_Text As String
    Private CB_Font_BDF_Text As String
    Private CB_Font_Smooth_Text As String

    Private MainIncludeText As String
    Private TftIncludeText As String
    Private TouchIncludeText As String
    Private MemoryIncludeText As String
    Private MemoryDeviceIncludeText As String
    Private SdCardIncludeText As String
    Private SdCardFatRawIncludeText As String
    Private SdCardDeviceIncludeText As String
    Private FontSndSystemIncludeText As String
    Private FontBdfSystemIncludeText As String
    Private TB_Font_H_Space_Text As String
    Private TB_Font_V_Space_Text As String
    Private SaveProfileText As String

    ''' <summary>
    ''' Integer, so this count is not bound by the 0 to 255 range of the Byte fields below.
    ''' </summary>
    Private SndFontUsed As Integer

    ''' <summary>
    ''' Byte holds only 0 to 255. With the default checked integer arithmetic, Byte + Byte gives
    ''' a Byte, so 200 + 100 throws an OverflowException instead of wrapping to 44. A negative
    ''' value or a value above 255 assigned from a wider type throws in the same way.
    ''' </summary>
    Private TftUsed As Byte
    Private SndMaxWidth As Byte
    Private SndMaxHeight As Byte
    ''' <summary>
    ''' Integer like SndFontUsed, not a Byte like the SND size fields.
    ''' </summary>
    Private BdfFontUsed As Integer

    Private CB_Sprites_Text As String
    Private SpritesSystemInclude As String
    Private TB_Sprites_BufferSize_Text As String
    Private TB_Sprites_BufferNumber_Text As String

    ''' <summary>
    ''' Nothing until a window is assigned.
    ''' </summary>
    Private GlyphWindow As Window

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls. Assigning a different control to
    ''' one of these fields detaches those handlers from the old control and attaches them to
    ''' the new one. Setting a field to Nothing leaves its handlers unbound. The fields are
    ''' filled through the IComponentConnector.Connect method that this class implements, so
    ''' each one is Nothing until that runs.
    ''' </summary>
    Friend WithEvents CB_TFT_IC As System.Windows.Controls.ComboBox
    Friend WithEvents LB_TFT_IC As System.Windows.Controls.Label
    ''' <summary>
    ''' Unlike the other controls, this text box has no matching label field.
    ''' </summary>
    Friend WithEvents TB_Output As System.Windows.Controls.TextBox
    Friend WithEvents CB_TFT_COM As System.Windows.Controls.ComboBox
    Friend WithEvents LB_TFT_COM As System.Windows.Controls.Label
    Friend WithEvents LB_TFT_Width As System.Windows.Controls.Label
    Friend WithEvents TB_TFT_Width As System.Windows.Controls.TextBox
    Friend WithEvents LB_TFT_Height As System.Windows.Controls.Label
    Friend WithEvents TB_TFT_Height As System.Windows.Controls.TextBox
    Friend WithEvents LB_Width_Offset As System.Windows.Controls.Label
    Friend WithEvents TB_Width_Offset As System.Windows.Controls.TextBox
    Friend WithEvents LB_Height_Offset As System.Windows.Controls.Label
    Friend WithEvents TB_Height_Offset As System.Windows.Controls.TextBox
    Friend WithEvents LB_PixelCheck As System.Windows.Controls.Label
    Friend WithEvents CB_Pixel_Check As System.Windows.Controls.ComboBox
    Friend WithEvents LB_TFT_CS As System.Windows.Controls.Label
    Friend WithEvents TB_TFT_CS As System.Windows.Controls.TextBox
    Friend WithEvents LB_TFT_DC As System.Windows.Controls.Label
    Friend WithEvents TB_TFT_DC As System.Windows.Controls.TextBox
    Friend WithEvents LB_TFT_RST As System.Windows.Controls.Label
    Friend WithEvents TB_TFT_RST As System.Windows.Controls.TextBox
    Friend WithEvents LB_TFT_MOSI_WR As System.Windows.Controls.Label
    Friend WithEvents TB_TFT_MOSI_WR As System.Windows.Controls.TextBox
    Friend WithEvents LB_TFT_MISO_RD As System.Windows.Controls.Label
    Friend WithEvents TB_TFT_MISO_RD As System.Windows.Controls.TextBox
    Friend WithEvents LB_TFT_SCLK_HB_LB_B15 As System.Windows.Controls.Label
    Friend WithEvents TB_TFT_SCLK_HB_LB_B15 As System.Windows.Controls.TextBox
    Friend WithEvents LB_TFT_LB_B15_B14_B7 As System.Windows.Controls.Label
    Friend WithEvents TB_TFT_LB_B15_B14_B7 As System.Windows.Controls.TextBox
    Friend WithEvents LB_TFT_B14_B13_B6 As System.Windows.Controls.Label
    Friend WithEvents TB_TFT_B14_B13_B6 As System.Windows.Controls.TextBox
    Friend WithEvents LB_TFT_B13_B12_B5 As System.Windows.Controls.Label
    Friend WithEvents TB_TFT_B13_B12_B5 As System.Windows.Controls.TextBox
    Friend WithEvents LB_TFT_B12_B11_B4 As System.Windows.Controls.Label
    Friend WithEvents TB_TFT_B12_B11_B4 As System.Windows.Controls.TextBox
    Friend WithEvents LB_TFT_B10_B9_B2 As System.Windows.Controls.Label
    Friend WithEvents TB_TFT_B10_B9_B2 As System.Windows.Controls.TextBox
    Friend WithEvents LB_TFT_B9_B8_B1 As System.Windows.Controls.Label
    Friend WithEvents TB_TFT_B9_B8_B1 As System.Windows.Controls.TextBox
    Friend WithEvents LB_TFT_B8_B7_B0 As System.Windows.Controls.Label
    Friend WithEvents TB_TFT_B8_B7_B0 As System.Windows.Controls.TextBox
    Friend WithEvents LB_TFT_B6 As System.Windows.Controls.Label
    Friend WithEvents TB_TFT_B6 As System.Windows.Controls.TextBox
    Friend WithEvents LB_TFT_B5 As System.Windows.Controls.Label
    Friend WithEvents TB_TFT_B5 As System.Windows.Controls.TextBox
    Friend WithEvents LB_TFT_B4 As System.Windows.Controls.Label
    Friend WithEvents TB_TFT_B4 As System.Windows.Controls.TextBox
    Friend WithEvents LB_TFT_B3 As System.Windows.Controls.Label
    Friend WithEvents TB_TFT_B3 As System.Windows.Controls.TextBox
    Friend WithEvents LB_TFT_B2 As System.Windows.Controls.Label
    Friend WithEvents TB_TFT_B2 As System.Windows.Controls.TextBox
    Friend WithEvents LB_TFT_B1 As System.Windows.Controls.Label
    Friend WithEvents TB_TFT_B1 As System.Windows.Controls.TextBox
    Friend WithEvents LB_TFT_B0 As System.Windows.Controls.Label
    Friend WithEvents TB_TFT_B0 As System.Windows.Controls.TextBox
    ''' <summary>
    ''' B11_B10_B3 is declared after B0 here, apart from the other bus pins.
    ''' </summary>
    Friend WithEvents LB_TFT_B11_B10_B3 As System.Windows.Controls.Label
    Friend WithEvents TB_TFT_B11_B10_B3 As System.Windows.Controls.TextBox
    Friend WithEvents LB_MCU As System.Windows.Controls.Label
    Friend WithEvents CB_MCU As System.Windows.Controls.ComboBox
    Friend WithEvents CB_Touch_IC As System.Windows.Controls.ComboBox
    Friend WithEvents LB_Touch_IC As System.Windows.Controls.Label
    Friend WithEvents CB_Touch_COM As System.Windows.Controls.ComboBox
    Friend WithEvents LB_Touch_COM As System.Windows.Controls.Label
    Friend WithEvents LB_T_IRQ As System.Windows.Controls.Label
    Friend WithEvents TB_T_IRQ As System.Windows.Controls.TextBox
    Friend WithEvents LB_T_MOSI As System.Windows.Controls.Label
    Friend WithEvents TB_T_MOSI As System.Windows.Controls.TextBox
    Friend WithEvents LB_T_CS As System.Windows.Controls.Label
    Friend WithEvents TB_T_CS As System.Windows.Controls.TextBox
    Friend WithEvents LB_T_MISO As System.Windows.Controls.Label
    Friend WithEvents TB_T_MISO As System.Windows.Controls.TextBox
    Friend WithEvents LB_T_SCLK As System.Windows.Controls.Label
    Friend WithEvents TB_T_SCLK As System.Windows.Controls.TextBox
    Friend WithEvents LB_T_Z_Threshold As System.Windows.Controls.Label
    Friend WithEvents TB_T_Z_Threshold As System.Windows.Controls.TextBox
    Friend WithEvents LB_T_Average_Points As System.Windows.Controls.Label
    Friend WithEvents TB_T_Average_Points As System.Windows.Controls.TextBox
    Friend WithEvents LB_T_Median_Distance As System.Windows.Controls.Label
    Friend WithEvents TB_T_Median_Distance As System.Windows.Controls.TextBox
    Friend WithEvents CB_SD_Card As System.Windows.Controls.ComboBox
    Friend WithEvents LB_SD_Card As System.Windows.Controls.Label
    Friend WithEvents CB_SD_FAT As System.Windows.Controls.ComboBox
    Friend WithEvents LB_SD_FAT As System.Windows.Controls.Label
    Friend WithEvents CB_SD_COM As System.Windows.Controls.ComboBox
    Friend WithEvents LB_SD_COM As System.Windows.Controls.Label
    Friend WithEvents LB_SD_CS As System.Windows.Controls.Label
    Friend WithEvents TB_SD_CS As System.Windows.Controls.TextBox
    Friend WithEvents LB_SD_MOSI As System.Windows.Controls.Label
    Friend WithEvents TB_SD_MOSI As System.Windows.Controls.TextBox
    Friend WithEvents LB_SD_MISO As System.Windows.Controls.Label
    Friend WithEvents TB_SD_MISO As System.Windows.Controls.TextBox
    Friend WithEvents LB_SD_SCLK As System.Windows.Controls.Label
    Friend WithEvents TB_SD_SCLK As System.Windows.Controls.TextBox
    Friend WithEvents Button_Open As System.Windows.Controls.Button
    Friend WithEvents Button_Save As System.Windows.Controls.Button
    ''' <summary>
    ''' The control is named CB_MEM_MAIN, but its text field above is named CB_MEM_Text.
    ''' </summary>
    Friend WithEvents CB_MEM_MAIN As System.Windows.Controls.ComboBox
    Friend WithEvents LB_Mem As System.Windows.Controls.Label
    Friend WithEvents CB_MEM_COM As System.Windows.Controls.ComboBox
    Friend WithEvents LB_MEM_COM As System.Windows.Controls.Label
    Friend WithEvents LB_MEM_CS As System.Windows.Controls.Label
    Friend WithEvents TB_MEM_CS As System.Windows.Controls.TextBox
    Friend WithEvents LB_MEM_MOSI As System.Windows.Controls.Label
    Friend WithEvents TB_MEM_MOSI As System.Windows.Controls.TextBox
    Friend WithEvents LB_MEM_MISO As System.Windows.Controls.Label
    Friend WithEvents TB_MEM_MISO As System.Windows.Controls.TextBox
    Friend WithEvents LB_MEM_SCLK As System.Windows.Controls.Label
    Friend WithEvents TB_MEM_SCLK As System.Windows.Controls.TextBox
    Friend WithEvents LB_MEM_Page_Size As System.Windows.Controls.Label
    Friend WithEvents TB_MEM_Page_Size As System.Windows.Controls.TextBox
    Friend WithEvents LB_MEM_Sector_Size As System.Windows.Controls.Label
    Friend WithEvents TB_MEM_Sector_Size As System.Windows.Controls.TextBox
    Friend WithEvents LB_MEM_Sector_Count As System.Windows.Controls.Label
    Friend WithEvents TB_MEM_Sector_Count As System.Windows.Controls.TextBox
    Friend WithEvents LB_MEM_File_Count As System.Windows.Controls.Label
    Friend WithEvents TB_MEM_File_Count As System.Windows.Controls.TextBox
    Friend WithEvents LB_MEM_Write_Delay As System.Windows.Controls.Label
    Friend WithEvents TB_MEM_Write_Delay As System.Windows.Controls.TextBox
    Friend WithEvents CB_Font_SND As System.Windows.Controls.ComboBox
    Friend WithEvents LB_Font_SND As System.Windows.Controls.Label
    Friend WithEvents LB_Font_H_Space As System.Windows.Controls.Label
    Friend WithEvents TB_Font_H_Space As System.Windows.Controls.TextBox
    Friend WithEvents LB_Font_V_Space As System.Windows.Controls.Label
    Friend WithEvents TB_Font_V_Space As System.Windows.Controls.TextBox
    Friend WithEvents CB_Font_Smooth As System.Windows.Controls.ComboBox
    Friend WithEvents LB_Font_Smooth As System.Windows.Controls.Label
    Friend WithEvents Button_Font_Add_SND As System.Windows.Controls.Button
    Friend WithEvents CB_Font_BDF As System.Windows.Controls.ComboBox
    Friend WithEvents LB_Font_BDF As System.Windows.Controls.Label
    Friend WithEvents Button_Font_Add_BDF As System.Windows.Controls.Button
    Friend WithEvents LB_Sprites_BufferSize As System.Windows.Controls.Label
    Friend WithEvents TB_Sprites_BufferSize As System.Windows.Controls.TextBox
    Friend WithEvents CB_Sprites As System.Windows.Controls.ComboBox
    Friend WithEvents LB_Sprites As System.Windows.Controls.Label
    Friend WithEvents LB_Sprites_BufferNumber As System.Windows.Controls.Label
    Friend WithEvents TB_Sprites_BufferNumber As System.Windows.Controls.TextBox
    ''' <summary>
    ''' This is a CheckBox, so its IsChecked is a nullable Boolean that can be Nothing when
    ''' three-state is enabled.
    ''' </summary>
    Friend WithEvents Cb_Preview As System.Windows.Controls.CheckBox
    Friend WithEvents LB_Preview As System.Windows.Controls.Label
    Friend WithEvents Button_Clipboard As System.Windows.Controls.Button
    Friend WithEvents LB_Clipboard As System.Windows.Controls.Label

    ''' <summary>
    ''' Starts as False.
    ''' </summary>
    Private _contentLoaded As Boolean

End Class
