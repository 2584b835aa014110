' Declares the private state of the WPF window's partial MainWindow class: one Mutex, many String
' fields, a few Byte and Integer fields, and one Window reference. None has an initializer, so
' until other members of the partial class assign them, the Mutex, strings and Window hold Nothing
' and the numbers hold 0.
Imports System.Threading
Imports System.Windows

Partial Public Class MainWindow
    Inherits System.Windows.Window

    ''' <summary>
    ''' Only declared here, so a Mutex object must be assigned before any WaitOne or ReleaseMutex
    ''' call; calling either on Nothing throws NullReferenceException.
    ''' </summary>
    Private objMutex As Mutex

    ''' <summary>
    ''' Holds Nothing until assigned; VB's &amp; operator treats Nothing as an empty string, so
    ''' appending to this field never throws.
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

    Private TB_TFT_SCLK_HB_LB_B15_Text As String
    Private TB_TFT_LB_B15_B14_B7_Text As String
    Private TB_TFT_B14_B13_B6_Text As String
    Private TB_TFT_B13_B12_B5_Text As String
    Private TB_TFT_B12_B11_B4_Text As String
    Private TB_TFT_B11_B10_B3_Text As String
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
    ''' Declared as Integer, unlike the Byte fields below, so it can hold negative values or values
    ''' above 255.
    ''' </summary>
    Private SndFontUsed As Integer

    ''' <summary>
    ''' These Byte fields accept only 0 to 255; converting a larger Integer into them raises
    ''' OverflowException under VB's default overflow checking.
    ''' </summary>
    Private TftUsed As Byte
    Private SndMaxWidth As Byte
    Private SndMaxHeight As Byte
    Private BdfFontUsed As Integer

    Private CB_Sprites_Text As String
    Private SpritesSystemInclude As String
    ''' <summary>
    ''' This field and the one below are Strings, so any arithmetic on them needs a conversion such
    ''' as CInt, which throws InvalidCastException on non-numeric text.
    ''' </summary>
    Private TB_Sprites_BufferSize_Text As String
    Private TB_Sprites_BufferNumber_Text As String

    ''' <summary>
    ''' Typed as the base Window, so any Window subclass can be stored here; it starts as Nothing,
    ''' and calling Show or Close on it then throws NullReferenceException.
    ''' </summary>
    Private GlyphWindow As Window

End Class
