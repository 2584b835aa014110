' Builds the generated source text for the TFT screen section of MainWindow, one builder method
' per supported TFT controller. Each builder overwrites the shared text fields TftICText,
' TftIncludeText and TftComText, and, when memory or an SD card is selected,
' MemoryDeviceIncludeText and SdCardDeviceIncludeText. It also refills the bus list in CB_TFT_COM
' and relabels and enables the pin boxes. It then calls HandleSpriteSelectionChange and, last,
' TftScreenUpdate, so the refresh sees the finished fields. The four text-change handlers store
' data-pin defines only for the PAR_FSW bus and always ask UpdateTextBoxOutputText to rebuild the
' output.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Resources
Imports System.Runtime.CompilerServices

Imports Microsoft.Win32

Partial Public Class MainWindow
    Inherits Window

#Region "TEXT CHANGE HANDLERS"

    ' PAR 2*8 bits
    Private Sub TB_TFT_B3_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TB_TFT_B3.TextChanged
        ' The define is rebuilt only when a controller is chosen in CB_TFT_IC and the bus is
        ' PAR_FSW. In every other case TB_TFT_B3_Text keeps the value it already had. If
        ' CB_TFT_COM has no selection, the late-bound comparison with "PAR_FSW" is False, so
        ' nothing is written.
        If CB_TFT_IC.SelectedIndex > -1 Then
            If CB_TFT_COM.SelectedItem = "PAR_FSW" Then
                ' The pin text is trimmed and upper-cased, then padded to line up with the other
                ' defines. For example, typing " pb3 " stores "$define TFT_B3               PB3"
                ' followed by CRLF.
                TB_TFT_B3_Text = "$define TFT_B3               " + TB_TFT_B3.Text.Trim.ToUpper() + vbCrLf
            End If
        End If

        ' This runs whether or not the gate above passed, so the output view is refreshed on every
        ' keystroke from whatever text is currently stored.
        UpdateTextBoxOutputText()
    End Sub
    ''' <summary>
    ''' Same rule as the B3 handler, applied to TB_TFT_B2 and stored in TB_TFT_B2_Text.
    ''' </summary>
    Private Sub TB_TFT_B2_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TB_TFT_B2.TextChanged
        If CB_TFT_IC.SelectedIndex > -1 Then
            If CB_TFT_COM.SelectedItem = "PAR_FSW" Then
                ' Trimmed, upper-cased text with the same padding as the other pin defines; for
                ' example "pb2" becomes "$define TFT_B2               PB2".
                TB_TFT_B2_Text = "$define TFT_B2               " + TB_TFT_B2.Text.Trim.ToUpper() + vbCrLf
            End If
        End If

        ' Refreshes the output even when the bus is not PAR_FSW.
        UpdateTextBoxOutputText()
    End Sub
    ''' <summary>
    ''' Same rule as the B3 handler, applied to TB_TFT_B1 and stored in TB_TFT_B1_Text.
    ''' </summary>
    Private Sub TB_TFT_B1_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TB_TFT_B1.TextChanged
        If CB_TFT_IC.SelectedIndex > -1 Then
            If CB_TFT_COM.SelectedItem = "PAR_FSW" Then
                TB_TFT_B1_Text = "$define TFT_B1               " + TB_TFT_B1.Text.Trim.ToUpper() + vbCrLf
            End If
        End If

        ' Refreshes the output even when the bus is not PAR_FSW.
        UpdateTextBoxOutputText()
    End Sub
    ''' <summary>
    ''' Same rule as the B3 handler, applied to TB_TFT_B0 and stored in TB_TFT_B0_Text.
    ''' </summary>
    Private Sub TB_TFT_B0_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TB_TFT_B0.TextChanged
        If CB_TFT_IC.SelectedIndex > -1 Then
            If CB_TFT_COM.SelectedItem = "PAR_FSW" Then
                TB_TFT_B0_Text = "$define TFT_B0               " + TB_TFT_B0.Text.Trim.ToUpper() + vbCrLf
            End If
        End If

        ' Refreshes the output even when the bus is not PAR_FSW.
        UpdateTextBoxOutputText()
    End Sub

#End Region
#Region "GC9A01"

    ''' <summary>
    ''' SPI setup for the GC9A01. The include texts are built first, then the bus list and pins,
    ''' then the optional memory and SD card includes, then the sprite and screen refresh. The same
    ''' sequence is repeated in every builder below.
    ''' </summary>
    Public Sub SetGC9A01()
        ' Plain assignment, not an append, so choosing another controller replaces the earlier
        ' header and TFT_IC define instead of adding to them.
        TftICText = "'================ TFT SCREEN ================" + vbCrLf
        TftICText = TftICText + "$define TFT_IC               GC9A01" + vbCrLf

        ' The first assignment discards any earlier include list. Chr(34) wraps each path in
        ' double quotes inside the generated Include line.
        TftIncludeText = "Include                      " + Chr(34) + "TftLib\Colors\Colors.inc" + Chr(34) + vbCrLf
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\Drivers\Drivers.inc" + Chr(34) + vbCrLf
        ' This driver include is the line that makes the list specific to this controller. Colors,
        ' Drivers, System and Shapes appear in every builder.
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\Drivers\GC9A01.inc" + Chr(34) + vbCrLf
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\System\System.inc" + Chr(34) + vbCrLf
        ' GC9A01, GC9107, GC9307 and GC9203 all pair System_SPI_V1 with Shapes_SPI_V1.
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\System\System_SPI_V1.inc" + Chr(34) + vbCrLf
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\Shapes\Shapes.inc" + Chr(34) + vbCrLf
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\Shapes\Shapes_SPI_V1.inc" + Chr(34) + vbCrLf

        ' COM ================================================================    
        ResetTftCom()

        ' COM
        CB_TFT_COM.Items.Clear()
        ' The list is cleared and refilled, so bus modes left over from an earlier controller,
        ' such as the parallel modes, are removed.
        CB_TFT_COM.Items.Add("SPI_1")
        CB_TFT_COM.Items.Add("SPI_2")
        CB_TFT_COM.Items.Add("SPI_SW")
        ' Index 2 is the third item added, SPI_SW, so every SPI controller starts on the software
        ' SPI entry.
        CB_TFT_COM.SelectedIndex = 2

        ' Built after the selection is set, so it reads the selected item: "$define TFT_COM
        ' SPI_SW" followed by CRLF.
        TftComText = "$define TFT_COM              " & CB_TFT_COM.SelectedItem & vbCrLf

        ' PERIPHERAL
        ' CS, DC, RST pins are Not SPI bus specifics. So They are used bh All TFT IC.
        ' RST
        LB_TFT_RST.Content = "TFT-RST"
        ' CS, DC and RST are enabled for every SPI builder, regardless of the bus chosen.
        TB_TFT_RST.IsEnabled = True

        ' CS
        LB_TFT_CS.Content = "TFT-CS"
        TB_TFT_CS.IsEnabled = True

        ' DC
        LB_TFT_DC.Content = "TFT-DC"
        TB_TFT_DC.IsEnabled = True

        ' SPI pinout depends of SPI bus
        ' MOSI
        LB_TFT_MOSI_WR.Content = "TFT-MOSI"
        TB_TFT_MOSI_WR.IsEnabled = True

        ' MISO
        LB_TFT_MISO_RD.Content = "TFT-MISO"
        ' MISO is enabled but made read-only and grey, so it is visible but cannot be edited for
        ' this controller.
        TB_TFT_MISO_RD.IsEnabled = True
        TB_TFT_MISO_RD.IsReadOnly = True
        TB_TFT_MISO_RD.Background = Media.Brushes.LightGray

        ' SCLK
        LB_TFT_SCLK_HB_LB_B15.Content = "TFT-SCLK"
        TB_TFT_SCLK_HB_LB_B15.IsEnabled = True

        ' MEMORY
        If CB_MEM_MAIN.SelectedItem <> "NOT_USED" Then
            ' Any memory choice other than NOT_USED adds the SPI_V1 memory include. With NOT_USED,
            ' MemoryDeviceIncludeText is not assigned here and keeps its previous value.
            MemoryDeviceIncludeText = "Include                      " + Chr(34) + "TftLib\Memory\Memory_SPI_V1.inc" + Chr(34) + vbCrLf
            ' FLASH adds a second include line after the memory one. Any other memory choice keeps
            ' only the memory line.
            If CB_MEM_MAIN.SelectedItem = "FLASH" Then
                MemoryDeviceIncludeText = MemoryDeviceIncludeText + "Include                      " + Chr(34) + "TftLib\Memory\Flash_SPI_V1.inc" + Chr(34) + vbCrLf
            End If
        End If

        ' SD CARD
        If CB_SD_Card.SelectedIndex > 0 Then SdCardDeviceIncludeText = "Include                      " + Chr(34) + "TftLib\SdCard\SdCard_SPI_V1.inc" + Chr(34) + vbCrLf

        ' SPRITE
        Call HandleSpriteSelectionChange()

        ' Called last so the screen is refreshed from the include, bus and sprite state set above.
        TftScreenUpdate()
    End Sub

#End Region
#Region "GC9D01"

    ''' <summary>
    ''' SPI setup for the GC9D01. It follows the GC9A01 sequence but uses its own set of library
    ''' variants throughout.
    ''' </summary>
    Public Sub SetGC9D01()
        TftICText = "'================ TFT SCREEN ================" + vbCrLf
        TftICText = TftICText + "$define TFT_IC               GC9D01" + vbCrLf

        TftIncludeText = "Include                      " + Chr(34) + "TftLib\Colors\Colors.inc" + Chr(34) + vbCrLf
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\Drivers\Drivers.inc" + Chr(34) + vbCrLf
        ' This driver include is the line that makes the list specific to the GC9D01.
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\Drivers\GC9D01.inc" + Chr(34) + vbCrLf
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\System\System.inc" + Chr(34) + vbCrLf
        ' The GC9D01 uses System_SPI_V5 and, below, Shapes_SPI_V3 instead of the V1 pair.
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\System\System_SPI_V5.inc" + Chr(34) + vbCrLf
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\Shapes\Shapes.inc" + Chr(34) + vbCrLf
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\Shapes\Shapes_SPI_V3.inc" + Chr(34) + vbCrLf

        ' COM ================================================================    
        ResetTftCom()

        ' COM
        CB_TFT_COM.Items.Clear()
        CB_TFT_COM.Items.Add("SPI_1")
        CB_TFT_COM.Items.Add("SPI_2")
        CB_TFT_COM.Items.Add("SPI_SW")
        ' Index 2 is SPI_SW, so TftComText below defines TFT_COM as SPI_SW.
        CB_TFT_COM.SelectedIndex = 2

        TftComText = "$define TFT_COM              " & CB_TFT_COM.SelectedItem & vbCrLf

        ' PERIPHERAL
        ' CS, DC, RST pins are Not SPI bus specifics. So They are used bh All TFT IC.
        ' RST
        LB_TFT_RST.Content = "TFT-RST"
        TB_TFT_RST.IsEnabled = True

        ' CS
        LB_TFT_CS.Content = "TFT-CS"
        TB_TFT_CS.IsEnabled = True

        ' DC
        LB_TFT_DC.Content = "TFT-DC"
        TB_TFT_DC.IsEnabled = True

        ' SPI pinout depends of SPI bus
        ' MOSI
        LB_TFT_MOSI_WR.Content = "TFT-MOSI"
        TB_TFT_MOSI_WR.IsEnabled = True

        ' MISO
        LB_TFT_MISO_RD.Content = "TFT-MISO"
        TB_TFT_MISO_RD.IsEnabled = True
        ' MISO stays read-only and grey, as for the GC9A01.
        TB_TFT_MISO_RD.IsReadOnly = True
        TB_TFT_MISO_RD.Background = Media.Brushes.LightGray

        ' SCLK
        LB_TFT_SCLK_HB_LB_B15.Content = "TFT-SCLK"
        TB_TFT_SCLK_HB_LB_B15.IsEnabled = True

        ' MEMORY
        If CB_MEM_MAIN.SelectedItem <> "NOT_USED" Then
            ' The memory include here is Memory_SPI_V2, and the flash include is Flash_SPI_V2. The
            ' SD card include is SdCard_SPI_V2.
            MemoryDeviceIncludeText = "Include                      " + Chr(34) + "TftLib\Memory\Memory_SPI_V2.inc" + Chr(34) + vbCrLf
            If CB_MEM_MAIN.SelectedItem = "FLASH" Then
                MemoryDeviceIncludeText = MemoryDeviceIncludeText + "Include                      " + Chr(34) + "TftLib\Memory\Flash_SPI_V2.inc" + Chr(34) + vbCrLf
            End If

        End If

        ' SD CARD
        If CB_SD_Card.SelectedIndex > 0 Then SdCardDeviceIncludeText = "Include                      " + Chr(34) + "TftLib\SdCard\SdCard_SPI_V2.inc" + Chr(34) + vbCrLf

        ' SPRITE
        Call HandleSpriteSelectionChange()

        ' Refreshes the screen after all fields for the GC9D01 are set.
        TftScreenUpdate()
    End Sub

#End Region
#Region "GC9107"

    ''' <summary>
    ''' SPI setup for the GC9107. It is the GC9A01 setup with only the TFT_IC define and the driver
    ''' include changed. Every V1 variant is kept, including the memory, flash and SD card includes.
    ''' </summary>
    Public Sub SetGC9107()
        TftICText = "'================ TFT SCREEN ================" + vbCrLf
        TftICText = TftICText + "$define TFT_IC               GC9107" + vbCrLf

        TftIncludeText = "Include                      " + Chr(34) + "TftLib\Colors\Colors.inc" + Chr(34) + vbCrLf
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\Drivers\Drivers.inc" + Chr(34) + vbCrLf
        ' This driver include is the line that makes the list specific to the GC9107.
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\Drivers\GC9107.inc" + Chr(34) + vbCrLf
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\System\System.inc" + Chr(34) + vbCrLf
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\System\System_SPI_V1.inc" + Chr(34) + vbCrLf
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\Shapes\Shapes.inc" + Chr(34) + vbCrLf
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\Shapes\Shapes_SPI_V1.inc" + Chr(34) + vbCrLf

        ' COM ================================================================    
        ResetTftCom()

        ' COM
        CB_TFT_COM.Items.Clear()
        CB_TFT_COM.Items.Add("SPI_1")
        CB_TFT_COM.Items.Add("SPI_2")
        CB_TFT_COM.Items.Add("SPI_SW")
        ' Index 2 is SPI_SW.
        CB_TFT_COM.SelectedIndex = 2

        TftComText = "$define TFT_COM              " & CB_TFT_COM.SelectedItem & vbCrLf

        ' PERIPHERAL
        ' CS, DC, RST pins are Not SPI bus specifics. So They are used bh All TFT IC.
        ' RST
        LB_TFT_RST.Content = "TFT-RST"
        TB_TFT_RST.IsEnabled = True

        ' CS
        LB_TFT_CS.Content = "TFT-CS"
        TB_TFT_CS.IsEnabled = True

        ' DC
        LB_TFT_DC.Content = "TFT-DC"
        TB_TFT_DC.IsEnabled = True

        ' SPI pinout depends of SPI bus
        ' MOSI
        LB_TFT_MOSI_WR.Content = "TFT-MOSI"
        TB_TFT_MOSI_WR.IsEnabled = True

        ' MISO
        LB_TFT_MISO_RD.Content = "TFT-MISO"
        TB_TFT_MISO_RD.IsEnabled = True
        ' MISO is read-only and grey for this controller.
        TB_TFT_MISO_RD.IsReadOnly = True
        TB_TFT_MISO_RD.Background = Media.Brushes.LightGray

        ' SCLK
        LB_TFT_SCLK_HB_LB_B15.Content = "TFT-SCLK"
        TB_TFT_SCLK_HB_LB_B15.IsEnabled = True

        ' MEMORY
        If CB_MEM_MAIN.SelectedItem <> "NOT_USED" Then
            MemoryDeviceIncludeText = "Include                      " + Chr(34) + "TftLib\Memory\Memory_SPI_V1.inc" + Chr(34) + vbCrLf
            If CB_MEM_MAIN.SelectedItem = "FLASH" Then
                MemoryDeviceIncludeText = MemoryDeviceIncludeText + "Include                      " + Chr(34) + "TftLib\Memory\Flash_SPI_V1.inc" + Chr(34) + vbCrLf
            End If

        End If

        ' SD CARD
        If CB_SD_Card.SelectedIndex > 0 Then SdCardDeviceIncludeText = "Include                      " + Chr(34) + "TftLib\SdCard\SdCard_SPI_V1.inc" + Chr(34) + vbCrLf

        ' SPRITE
        Call HandleSpriteSelectionChange()

        ' Refreshes the screen after all fields for the GC9107 are set.
        TftScreenUpdate()
    End Sub

#End Region
#Region "GC9307"

    ''' <summary>
    ''' SPI setup for the GC9307. It matches the GC9A01 and GC9107 setups except for the TFT_IC
    ''' define and the driver include.
    ''' </summary>
    Public Sub SetGC9307()
        TftICText = "'================ TFT SCREEN ================" + vbCrLf
        TftICText = TftICText + "$define TFT_IC               GC9307" + vbCrLf

        TftIncludeText = "Include                      " + Chr(34) + "TftLib\Colors\Colors.inc" + Chr(34) + vbCrLf
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\Drivers\Drivers.inc" + Chr(34) + vbCrLf
        ' This driver include is the line that makes the list specific to the GC9307.
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\Drivers\GC9307.inc" + Chr(34) + vbCrLf
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\System\System.inc" + Chr(34) + vbCrLf
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\System\System_SPI_V1.inc" + Chr(34) + vbCrLf
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\Shapes\Shapes.inc" + Chr(34) + vbCrLf
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\Shapes\Shapes_SPI_V1.inc" + Chr(34) + vbCrLf

        ' COM ================================================================    
        ResetTftCom()

        ' COM
        CB_TFT_COM.Items.Clear()
        CB_TFT_COM.Items.Add("SPI_1")
        CB_TFT_COM.Items.Add("SPI_2")
        CB_TFT_COM.Items.Add("SPI_SW")
        ' Index 2 is SPI_SW.
        CB_TFT_COM.SelectedIndex = 2

        TftComText = "$define TFT_COM              " & CB_TFT_COM.SelectedItem & vbCrLf

        ' PERIPHERAL
        ' CS, DC, RST pins are Not SPI bus specifics. So They are used bh All TFT IC.
        ' RST
        LB_TFT_RST.Content = "TFT-RST"
        TB_TFT_RST.IsEnabled = True

        ' CS
        LB_TFT_CS.Content = "TFT-CS"
        TB_TFT_CS.IsEnabled = True

        ' DC
        LB_TFT_DC.Content = "TFT-DC"
        TB_TFT_DC.IsEnabled = True

        ' SPI pinout depends of SPI bus
        ' MOSI
        LB_TFT_MOSI_WR.Content = "TFT-MOSI"
        TB_TFT_MOSI_WR.IsEnabled = True

        ' MISO
        LB_TFT_MISO_RD.Content = "TFT-MISO"
        TB_TFT_MISO_RD.IsEnabled = True
        ' MISO is read-only and grey for this controller.
        TB_TFT_MISO_RD.IsReadOnly = True
        TB_TFT_MISO_RD.Background = Media.Brushes.LightGray

        ' SCLK
        LB_TFT_SCLK_HB_LB_B15.Content = "TFT-SCLK"
        TB_TFT_SCLK_HB_LB_B15.IsEnabled = True

        ' MEMORY
        If CB_MEM_MAIN.SelectedItem <> "NOT_USED" Then
            MemoryDeviceIncludeText = "Include                      " + Chr(34) + "TftLib\Memory\Memory_SPI_V1.inc" + Chr(34) + vbCrLf
            If CB_MEM_MAIN.SelectedItem = "FLASH" Then
                MemoryDeviceIncludeText = MemoryDeviceIncludeText + "Include                      " + Chr(34) + "TftLib\Memory\Flash_SPI_V1.inc" + Chr(34) + vbCrLf
            End If

        End If

        ' SD CARD
        If CB_SD_Card.SelectedIndex > 0 Then SdCardDeviceIncludeText = "Include                      " + Chr(34) + "TftLib\SdCard\SdCard_SPI_V1.inc" + Chr(34) + vbCrLf

        ' SPRITE
        Call HandleSpriteSelectionChange()

        ' Refreshes the screen after all fields for the GC9307 are set.
        TftScreenUpdate()
    End Sub

#End Region
#Region "ILI9225"

    ''' <summary>
    ''' SPI setup for the ILI9225. Most lines match the GC9A01 sequence, but it uses System_SPI_V3
    ''' and SdCard_SPI_V3. It keeps Shapes_SPI_V1, Memory_SPI_V1 and Flash_SPI_V1.
    ''' </summary>
    Public Sub SetILI9225()
        TftICText = "'================ TFT SCREEN ================" + vbCrLf
        TftICText = TftICText + "$define TFT_IC               ILI9225" + vbCrLf

        TftIncludeText = "Include                      " + Chr(34) + "TftLib\Colors\Colors.inc" + Chr(34) + vbCrLf
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\Drivers\Drivers.inc" + Chr(34) + vbCrLf
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\Drivers\ILI9225.inc" + Chr(34) + vbCrLf
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\System\System.inc" + Chr(34) + vbCrLf
        ' System_SPI_V3 is used only by this controller.
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\System\System_SPI_V3.inc" + Chr(34) + vbCrLf
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\Shapes\Shapes.inc" + Chr(34) + vbCrLf
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\Shapes\Shapes_SPI_V1.inc" + Chr(34) + vbCrLf

        ' COM ================================================================    
        ResetTftCom()

        ' COM
        CB_TFT_COM.Items.Clear()
        CB_TFT_COM.Items.Add("SPI_1")
        CB_TFT_COM.Items.Add("SPI_2")
        CB_TFT_COM.Items.Add("SPI_SW")
        ' Index 2 is SPI_SW.
        CB_TFT_COM.SelectedIndex = 2

        TftComText = "$define TFT_COM              " & CB_TFT_COM.SelectedItem & vbCrLf

        ' PERIPHERAL
        ' CS, DC, RST pins are Not SPI bus specifics. So They are used bh All TFT IC.
        ' RST
        LB_TFT_RST.Content = "TFT-RST"
        TB_TFT_RST.IsEnabled = True

        ' CS
        LB_TFT_CS.Content = "TFT-CS"
        TB_TFT_CS.IsEnabled = True

        ' DC
        LB_TFT_DC.Content = "TFT-DC"
        TB_TFT_DC.IsEnabled = True

        ' SPI pinout depends of SPI bus
        ' MOSI
        LB_TFT_MOSI_WR.Content = "TFT-MOSI"
        TB_TFT_MOSI_WR.IsEnabled = True

        ' MISO
        LB_TFT_MISO_RD.Content = "TFT-MISO"
        TB_TFT_MISO_RD.IsEnabled = True
        ' MISO is read-only and grey for this controller.
        TB_TFT_MISO_RD.IsReadOnly = True
        TB_TFT_MISO_RD.Background = Media.Brushes.LightGray

        ' SCLK
        LB_TFT_SCLK_HB_LB_B15.Content = "TFT-SCLK"
        TB_TFT_SCLK_HB_LB_B15.IsEnabled = True

        ' MEMORY
        If CB_MEM_MAIN.SelectedItem <> "NOT_USED" Then
            ' Uses the V1 memory and flash includes, although its SD card include is V3.
            MemoryDeviceIncludeText = "Include                      " + Chr(34) + "TftLib\Memory\Memory_SPI_V1.inc" + Chr(34) + vbCrLf
            If CB_MEM_MAIN.SelectedItem = "FLASH" Then
                MemoryDeviceIncludeText = MemoryDeviceIncludeText + "Include                      " + Chr(34) + "TftLib\Memory\Flash_SPI_V1.inc" + Chr(34) + vbCrLf
            End If
        End If

        ' SD CARD
        If CB_SD_Card.SelectedIndex > 0 Then SdCardDeviceIncludeText = "Include                      " + Chr(34) + "TftLib\SdCard\SdCard_SPI_V3.inc" + Chr(34) + vbCrLf

        ' SPRITE
        Call HandleSpriteSelectionChange()

        ' Refreshes the screen after all fields for the ILI9225 are set.
        TftScreenUpdate()
    End Sub

#End Region
#Region "ILI9225B"

    ''' <summary>
    ''' Parallel-bus setup for the ILI9225B, the only builder here that offers PAR bus modes. It
    ''' uses the PAR variants of System, Shapes, memory, flash and SD card. Instead of setting each
    ''' pin box itself, it hands pin configuration to SetPAR_2x8b.
    ''' </summary>
    Public Sub SetILI9225B()
        TftICText = "'================ TFT SCREEN ================" + vbCrLf
        TftICText = TftICText + "$define TFT_IC               ILI9225B" + vbCrLf

        TftIncludeText = "Include                      " + Chr(34) + "TftLib\Colors\Colors.inc" + Chr(34) + vbCrLf
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\Drivers\Drivers.inc" + Chr(34) + vbCrLf
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\Drivers\ILI9225B.inc" + Chr(34) + vbCrLf
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\System\System.inc" + Chr(34) + vbCrLf
        ' System_PAR_V1 and Shapes_PAR_V1 take the place of the SPI variants.
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\System\System_PAR_V1.inc" + Chr(34) + vbCrLf
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\Shapes\Shapes.inc" + Chr(34) + vbCrLf
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\Shapes\Shapes_PAR_V1.inc" + Chr(34) + vbCrLf

        ' COM ================================================================    
        ResetTftCom()

        ' COM
        CB_TFT_COM.Items.Clear()

        ' MCU index 0 gets four parallel modes. Any other MCU selection also gets PAR_16b.
        If CB_MCU.SelectedIndex = 0 Then
            CB_TFT_COM.Items.Add("PAR_FSW")
            CB_TFT_COM.Items.Add("PAR_HSW")
            CB_TFT_COM.Items.Add("PAR_LSW")
            CB_TFT_COM.Items.Add("PAR_2x8b")
        Else
            CB_TFT_COM.Items.Add("PAR_FSW")
            CB_TFT_COM.Items.Add("PAR_HSW")
            CB_TFT_COM.Items.Add("PAR_LSW")
            CB_TFT_COM.Items.Add("PAR_2x8b")
            ' PAR_16b is offered only when CB_MCU is not at index 0.
            CB_TFT_COM.Items.Add("PAR_16b")
        End If

        ' Index 3 is PAR_2x8b in both lists, so the starting mode is the same whichever branch
        ' ran.
        CB_TFT_COM.SelectedIndex = 3

        ' Reads PAR_2x8b from the selection just made. The following call to SetPAR_2x8b
        ' configures the pins to match, so the define and the pin setup stay in step.
        TftComText = "$define TFT_COM              " & CB_TFT_COM.SelectedItem & vbCrLf

        ' COM ================================================================ 
        Call SetPAR_2x8b()

        ' MEMORY
        If CB_MEM_MAIN.SelectedItem <> "NOT_USED" Then
            ' The parallel memory include is Memory_PAR_V3 and the flash include is Flash_PAR_V1.
            ' The SD card include is SdCard_PAR_V1.
            MemoryDeviceIncludeText = "Include                      " + Chr(34) + "TftLib\Memory\Memory_PAR_V3.inc" + Chr(34) + vbCrLf
            If CB_MEM_MAIN.SelectedItem = "FLASH" Then
                MemoryDeviceIncludeText = MemoryDeviceIncludeText + "Include                      " + Chr(34) + "TftLib\Memory\Flash_PAR_V1.inc" + Chr(34) + vbCrLf
            End If
        End If

        ' SD CARD
        If CB_SD_Card.SelectedIndex > 0 Then SdCardDeviceIncludeText = "Include                      " + Chr(34) + "TftLib\SdCard\SdCard_PAR_V1.inc" + Chr(34) + vbCrLf

        ' SPRITE
        Call HandleSpriteSelectionChange()

        ' Refreshes the screen after all fields for the ILI9225B are set.
        TftScreenUpdate()
    End Sub

#End Region
#Region "GC9203"

    ''' <summary>
    ''' SPI setup for the GC9203. It matches the GC9A01 setup except for the TFT_IC define and the
    ''' driver include, and uses every V1 variant.
    ''' </summary>
    Public Sub SetGC9203()
        TftICText = "'================ TFT SCREEN ================" + vbCrLf
        TftICText = TftICText + "$define TFT_IC               GC9203" + vbCrLf

        TftIncludeText = "Include                      " + Chr(34) + "TftLib\Colors\Colors.inc" + Chr(34) + vbCrLf
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\Drivers\Drivers.inc" + Chr(34) + vbCrLf
        ' This driver include is the line that makes the list specific to the GC9203.
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\Drivers\GC9203.inc" + Chr(34) + vbCrLf
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\System\System.inc" + Chr(34) + vbCrLf
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\System\System_SPI_V1.inc" + Chr(34) + vbCrLf
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\Shapes\Shapes.inc" + Chr(34) + vbCrLf
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\Shapes\Shapes_SPI_V1.inc" + Chr(34) + vbCrLf

        ' COM ================================================================    
        ResetTftCom()

        ' COM
        CB_TFT_COM.Items.Clear()
        CB_TFT_COM.Items.Add("SPI_1")
        CB_TFT_COM.Items.Add("SPI_2")
        CB_TFT_COM.Items.Add("SPI_SW")
        ' Index 2 is SPI_SW.
        CB_TFT_COM.SelectedIndex = 2

        TftComText = "$define TFT_COM              " & CB_TFT_COM.SelectedItem & vbCrLf

        ' PERIPHERAL
        ' CS, DC, RST pins are Not SPI bus specifics. So They are used bh All TFT IC.
        ' RST
        LB_TFT_RST.Content = "TFT-RST"
        TB_TFT_RST.IsEnabled = True

        ' CS
        LB_TFT_CS.Content = "TFT-CS"
        TB_TFT_CS.IsEnabled = True

        ' DC
        LB_TFT_DC.Content = "TFT-DC"
        TB_TFT_DC.IsEnabled = True

        ' SPI pinout depends of SPI bus
        ' MOSI
        LB_TFT_MOSI_WR.Content = "TFT-MOSI"
        TB_TFT_MOSI_WR.IsEnabled = True

        ' MISO
        LB_TFT_MISO_RD.Content = "TFT-MISO"
        TB_TFT_MISO_RD.IsEnabled = True
        ' MISO is read-only and grey for this controller.
        TB_TFT_MISO_RD.IsReadOnly = True
        TB_TFT_MISO_RD.Background = Media.Brushes.LightGray

        ' SCLK
        LB_TFT_SCLK_HB_LB_B15.Content = "TFT-SCLK"
        TB_TFT_SCLK_HB_LB_B15.IsEnabled = True

        ' MEMORY
        If CB_MEM_MAIN.SelectedItem <> "NOT_USED" Then
            MemoryDeviceIncludeText = "Include                      " + Chr(34) + "TftLib\Memory\Memory_SPI_V1.inc" + Chr(34) + vbCrLf
            If CB_MEM_MAIN.SelectedItem = "FLASH" Then
                MemoryDeviceIncludeText = MemoryDeviceIncludeText + "Include                      " + Chr(34) + "TftLib\Memory\Flash_SPI_V1.inc" + Chr(34) + vbCrLf
            End If

        End If

        ' SD CARD
        If CB_SD_Card.SelectedIndex > 0 Then SdCardDeviceIncludeText = "Include                      " + Chr(34) + "TftLib\SdCard\SdCard_SPI_V1.inc" + Chr(34) + vbCrLf

        ' SPRITE
        Call HandleSpriteSelectionChange()

        ' Refreshes the screen after all fields for the GC9203 are set.
        TftScreenUpdate()
    End Sub

#End Region
#Region "ILI9341"

    ''' <summary>
    ''' SPI setup for the ILI9341. It uses System_SPI_V4, Shapes_SPI_V1, Memory_SPI_V3, Flash_SPI_V1
    ''' and SdCard_SPI_V4.
    ''' </summary>
    Public Sub SetILI9341()
        TftICText = "'================ TFT SCREEN ================" + vbCrLf
        TftICText = TftICText + "$define TFT_IC               ILI9341" + vbCrLf

        TftIncludeText = "Include                      " + Chr(34) + "TftLib\Colors\Colors.inc" + Chr(34) + vbCrLf
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\Drivers\Drivers.inc" + Chr(34) + vbCrLf
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\Drivers\ILI9341.inc" + Chr(34) + vbCrLf
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\System\System.inc" + Chr(34) + vbCrLf
        ' System_SPI_V4 is used only by this controller.
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\System\System_SPI_V4.inc" + Chr(34) + vbCrLf
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\Shapes\Shapes.inc" + Chr(34) + vbCrLf
        TftIncludeText = TftIncludeText + "Include                      " + Chr(34) + "TftLib\Shapes\Shapes_SPI_V1.inc" + Chr(34) + vbCrLf

        ' COM ================================================================    
        ResetTftCom()

        ' COM
        CB_TFT_COM.Items.Clear()
        CB_TFT_COM.Items.Add("SPI_1")
        CB_TFT_COM.Items.Add("SPI_2")
        CB_TFT_COM.Items.Add("SPI_SW")
        ' Index 2 is SPI_SW.
        CB_TFT_COM.SelectedIndex = 2

        TftComText = "$define TFT_COM              " & CB_TFT_COM.SelectedItem & vbCrLf

        ' PERIPHERAL
        ' CS, DC, RST pins are Not SPI bus specifics. So They are used bh All TFT IC.
        ' RST
        LB_TFT_RST.Content = "TFT-RST"
        TB_TFT_RST.IsEnabled = True

        ' CS
        LB_TFT_CS.Content = "TFT-CS"
        TB_TFT_CS.IsEnabled = True

        ' DC
        LB_TFT_DC.Content = "TFT-DC"
        TB_TFT_DC.IsEnabled = True

        ' SPI pinout depends of SPI bus
        ' MOSI
        LB_TFT_MOSI_WR.Content = "TFT-MOSI"
        TB_TFT_MOSI_WR.IsEnabled = True

        ' MISO
        LB_TFT_MISO_RD.Content = "TFT-MISO"
        ' Unlike the other SPI builders, this one enables MISO without setting IsReadOnly or
        ' Background, so the box keeps whatever state those properties already had.
        TB_TFT_MISO_RD.IsEnabled = True

        ' SCLK
        LB_TFT_SCLK_HB_LB_B15.Content = "TFT-SCLK"
        TB_TFT_SCLK_HB_LB_B15.IsEnabled = True

        ' MEMORY
        If CB_MEM_MAIN.SelectedItem <> "NOT_USED" Then
            ' The memory include is V3 but the flash include stays V1. With NOT_USED, the memory
            ' text is not assigned.
            MemoryDeviceIncludeText = "Include                      " + Chr(34) + "TftLib\Memory\Memory_SPI_V3.inc" + Chr(34) + vbCrLf
            If CB_MEM_MAIN.SelectedItem = "FLASH" Then
                MemoryDeviceIncludeText = MemoryDeviceIncludeText + "Include                      " + Chr(34) + "TftLib\Memory\Flash_SPI_V1.inc" + Chr(34) + vbCrLf
            End If
        End If

        ' SD CARD
        If CB_SD_Card.SelectedIndex > 0 Then SdCardDeviceIncludeText = "Include                      " + Chr(34) + "TftLib\SdCard\SdCard_SPI_V4.inc" + Chr(34) + vbCrLf

        ' SPRITE
        Call HandleSpriteSelectionChange()

        ' Refreshes the screen after all fields for the ILI9341 are set, including the
        ' SdCard_SPI_V4 include when an SD card is selected.
        TftScreenUpdate()
    End Sub

#End Region


End Class
