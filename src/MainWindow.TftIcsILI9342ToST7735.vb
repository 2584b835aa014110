' Switches the window between TFT controller chips: each public method rewrites the shared text
' fields that become the generated header (chip define, include list, bus define, and optionally
' memory and SD card includes), refills CB_TFT_COM with the bus modes that chip allows, and sets
' up the pin boxes. SPI chips are offered SPI_1, SPI_2 and SPI_SW, default to SPI_SW, and set
' their pin captions inline. The two parallel chips are offered PAR_ modes, default to PAR_2x8b,
' and hand pin setup to SetPAR_2x8b. Every method runs in the same order: texts, bus list, pins,
' memory and SD includes, then HandleSpriteSelectionChange and TftScreenUpdate last, after all the
' new state is in place.
Imports System
Imports System.IO.Ports
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Partial Public Class MainWindow
    Inherits Window

    ''' <summary>
    ''' Sets up an ILI9342 panel on SPI, using the SPI_V1 system and shapes includes and the SPI_V1
    ''' memory, flash and SD card variants.
    ''' </summary>
    Public Sub SetILI9342()

        ' The first assignment uses = rather than +=, so the banner and chip define replace
        ' whatever an earlier chip setup left in TftICText; every generated line ends in vbCrLf so
        ' the fields can be joined one after another.
        TftICText = "'================ TFT SCREEN ================" & vbCrLf
        TftICText += "$define TFT_IC               ILI9342" & vbCrLf
        ' Chr(34) wraps each path in double quotes, so a line reads Include followed by spaces and
        ' "TftLib\Colors\Colors.inc"; the list also restarts with = so no include from a previous
        ' chip survives.
        TftIncludeText = "Include                      " & Chr(34) & "TftLib\Colors\Colors.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\Drivers\Drivers.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\Drivers\ILI9342.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\System\System.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\System\System_SPI_V1.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\Shapes\Shapes.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\Shapes\Shapes_SPI_V1.inc" & Chr(34) & vbCrLf

        ' ResetTftCom runs before the bus list is cleared, while CB_TFT_COM still holds the
        ' previous chip's entries.
        ResetTftCom()
        CB_TFT_COM.Items.Clear()
        CB_TFT_COM.Items.Add("SPI_1")
        CB_TFT_COM.Items.Add("SPI_2")
        CB_TFT_COM.Items.Add("SPI_SW")
        ' Index 2 is the third item added, so the default bus is SPI_SW and the define built next
        ' reads "$define TFT_COM" padded with spaces and then SPI_SW.
        CB_TFT_COM.SelectedIndex = 2
        TftComText = "$define TFT_COM              " & CB_TFT_COM.SelectedItem & vbCrLf

        ' Each pin caption is set to its SPI name and its box is enabled, whatever state an
        ' earlier setup left these controls in.
        LB_TFT_RST.Content = "TFT-RST"
        TB_TFT_RST.IsEnabled = True
        LB_TFT_CS.Content = "TFT-CS"
        TB_TFT_CS.IsEnabled = True
        LB_TFT_DC.Content = "TFT-DC"
        TB_TFT_DC.IsEnabled = True
        LB_TFT_MOSI_WR.Content = "TFT-MOSI"
        TB_TFT_MOSI_WR.IsEnabled = True
        LB_TFT_MISO_RD.Content = "TFT-MISO"
        TB_TFT_MISO_RD.IsEnabled = True
        ' The MISO box stays enabled but becomes read-only and LightGray, so it shows a value the
        ' user cannot type into.
        TB_TFT_MISO_RD.IsReadOnly = True
        TB_TFT_MISO_RD.Background = Brushes.LightGray
        LB_TFT_SCLK_HB_LB_B15.Content = "TFT-SCLK"
        TB_TFT_SCLK_HB_LB_B15.IsEnabled = True

        ' Memory includes are written only when the main memory choice is not NOT_USED. FLASH
        ' gives two Include lines (Memory_SPI_V1 then Flash_SPI_V1), any other choice gives one,
        ' and with NOT_USED this method does not assign MemoryDeviceIncludeText at all.
        If (CB_MEM_MAIN.SelectedItem <> "NOT_USED") Then
            MemoryDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\Memory\Memory_SPI_V1.inc" & Chr(34) & vbCrLf
            If (CB_MEM_MAIN.SelectedItem = "FLASH") Then
                MemoryDeviceIncludeText += "Include                      " & Chr(34) & "TftLib\Memory\Flash_SPI_V1.inc" & Chr(34) & vbCrLf
            End If
        End If

        ' SelectedIndex > 0 skips both the first SD card entry (index 0) and having no selection
        ' (-1); only in this case is SdCardDeviceIncludeText assigned.
        If (CB_SD_Card.SelectedIndex > 0) Then
            SdCardDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\SdCard\SdCard_SPI_V1.inc" & Chr(34) & vbCrLf
        End If

        ' These two calls come last so that they run only after every text field and control for
        ' the new chip has been set.
        HandleSpriteSelectionChange()
        TftScreenUpdate()

    End Sub

    ''' <summary>
    ''' Sets up an ILI9486 panel on a parallel bus, with the PAR_V2 system and PAR_V1 shapes
    ''' includes; pin captions are left to SetPAR_2x8b rather than set here.
    ''' </summary>
    Public Sub SetILI9486()

        TftICText = "'================ TFT SCREEN ================" & vbCrLf
        TftICText += "$define TFT_IC               ILI9486" & vbCrLf
        TftIncludeText = "Include                      " & Chr(34) & "TftLib\Colors\Colors.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\Drivers\Drivers.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\Drivers\ILI9486.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\System\System.inc" & Chr(34) & vbCrLf
        ' The system include is the PAR_V2 variant, while the shapes include below is PAR_V1.
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\System\System_PAR_V2.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\Shapes\Shapes.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\Shapes\Shapes_PAR_V1.inc" & Chr(34) & vbCrLf

        ResetTftCom()
        CB_TFT_COM.Items.Clear()
        ' With the MCU at index 0, four parallel modes are offered; any other MCU selection also
        ' gets PAR_16b as a fifth entry. Both lists share the same first four items in the same
        ' order.
        If (CB_MCU.SelectedIndex = 0) Then
            CB_TFT_COM.Items.Add("PAR_FSW")
            CB_TFT_COM.Items.Add("PAR_HSW")
            CB_TFT_COM.Items.Add("PAR_LSW")
            CB_TFT_COM.Items.Add("PAR_2x8b")
        Else
            CB_TFT_COM.Items.Add("PAR_FSW")
            CB_TFT_COM.Items.Add("PAR_HSW")
            CB_TFT_COM.Items.Add("PAR_LSW")
            CB_TFT_COM.Items.Add("PAR_2x8b")
            CB_TFT_COM.Items.Add("PAR_16b")
        End If
        ' Index 3 is PAR_2x8b in either branch, so the default does not depend on the MCU;
        ' PAR_16b, at index 4, is never the default.
        CB_TFT_COM.SelectedIndex = 3
        TftComText = "$define TFT_COM              " & CB_TFT_COM.SelectedItem & vbCrLf

        ' SetPAR_2x8b is called because PAR_2x8b is the chosen default, so the pin boxes match
        ' that mode. It runs after TftComText is built and before the memory and SD includes.
        SetPAR_2x8b()

        If (CB_MEM_MAIN.SelectedItem <> "NOT_USED") Then
            ' Parallel memory includes here are Memory_PAR_V1, plus Flash_PAR_V2 when FLASH is
            ' selected.
            MemoryDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\Memory\Memory_PAR_V1.inc" & Chr(34) & vbCrLf
            If (CB_MEM_MAIN.SelectedItem = "FLASH") Then
                MemoryDeviceIncludeText += "Include                      " & Chr(34) & "TftLib\Memory\Flash_PAR_V2.inc" & Chr(34) & vbCrLf
            End If
        End If

        If (CB_SD_Card.SelectedIndex > 0) Then
            ' For this chip the SD card include is the PAR_V2 variant, added under the same index
            ' > 0 rule.
            SdCardDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\SdCard\SdCard_PAR_V2.inc" & Chr(34) & vbCrLf
        End If

        HandleSpriteSelectionChange()
        TftScreenUpdate()

    End Sub

    ''' <summary>
    ''' Sets up an ILI9488 panel on SPI. It uses the V2 system and shapes includes, V3 memory and
    ''' flash includes and the V5 SD card include, where the other SPI chips shown here use V1
    ''' throughout.
    ''' </summary>
    Public Sub SetILI9488()

        TftICText = "'================ TFT SCREEN ================" & vbCrLf
        TftICText += "$define TFT_IC               ILI9488" & vbCrLf
        TftIncludeText = "Include                      " & Chr(34) & "TftLib\Colors\Colors.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\Drivers\Drivers.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\Drivers\ILI9488.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\System\System.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\System\System_SPI_V2.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\Shapes\Shapes.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\Shapes\Shapes_SPI_V2.inc" & Chr(34) & vbCrLf

        ResetTftCom()
        CB_TFT_COM.Items.Clear()
        CB_TFT_COM.Items.Add("SPI_1")
        CB_TFT_COM.Items.Add("SPI_2")
        CB_TFT_COM.Items.Add("SPI_SW")
        ' As with the other SPI chips, index 2 selects SPI_SW as the starting bus.
        CB_TFT_COM.SelectedIndex = 2
        TftComText = "$define TFT_COM              " & CB_TFT_COM.SelectedItem & vbCrLf

        LB_TFT_RST.Content = "TFT-RST"
        TB_TFT_RST.IsEnabled = True
        LB_TFT_CS.Content = "TFT-CS"
        TB_TFT_CS.IsEnabled = True
        LB_TFT_DC.Content = "TFT-DC"
        TB_TFT_DC.IsEnabled = True
        LB_TFT_MOSI_WR.Content = "TFT-MOSI"
        TB_TFT_MOSI_WR.IsEnabled = True
        LB_TFT_MISO_RD.Content = "TFT-MISO"
        ' Unlike the other SPI setups shown here, the MISO box is only enabled: IsReadOnly and
        ' Background are not assigned, so they keep whatever values they had before this call.
        TB_TFT_MISO_RD.IsEnabled = True
        LB_TFT_SCLK_HB_LB_B15.Content = "TFT-SCLK"
        TB_TFT_SCLK_HB_LB_B15.IsEnabled = True

        If (CB_MEM_MAIN.SelectedItem <> "NOT_USED") Then
            ' Memory_SPI_V3 is written first and Flash_SPI_V3 is appended only for FLASH, so the
            ' memory include text is one or two lines long.
            MemoryDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\Memory\Memory_SPI_V3.inc" & Chr(34) & vbCrLf
            If (CB_MEM_MAIN.SelectedItem = "FLASH") Then
                MemoryDeviceIncludeText += "Include                      " & Chr(34) & "TftLib\Memory\Flash_SPI_V3.inc" & Chr(34) & vbCrLf
            End If
        End If

        If (CB_SD_Card.SelectedIndex > 0) Then
            ' The SD include uses the SPI_V5 variant, still under the index > 0 rule.
            SdCardDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\SdCard\SdCard_SPI_V5.inc" & Chr(34) & vbCrLf
        End If

        ' Sprite handling and the screen refresh run after all ILI9488 settings are in place.
        HandleSpriteSelectionChange()
        TftScreenUpdate()

    End Sub

    ''' <summary>
    ''' Sets up a JD9853 panel on SPI; step for step it matches the ILI9342 setup and differs only
    ''' in the TFT_IC define and the driver include.
    ''' </summary>
    Public Sub SetJD9853()

        TftICText = "'================ TFT SCREEN ================" & vbCrLf
        TftICText += "$define TFT_IC               JD9853" & vbCrLf
        TftIncludeText = "Include                      " & Chr(34) & "TftLib\Colors\Colors.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\Drivers\Drivers.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\Drivers\JD9853.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\System\System.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\System\System_SPI_V1.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\Shapes\Shapes.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\Shapes\Shapes_SPI_V1.inc" & Chr(34) & vbCrLf

        ResetTftCom()
        CB_TFT_COM.Items.Clear()
        CB_TFT_COM.Items.Add("SPI_1")
        CB_TFT_COM.Items.Add("SPI_2")
        CB_TFT_COM.Items.Add("SPI_SW")
        ' SPI_SW, at index 2, becomes the starting bus, and TftComText is built from the selected
        ' item, so it always names that mode.
        CB_TFT_COM.SelectedIndex = 2
        TftComText = "$define TFT_COM              " & CB_TFT_COM.SelectedItem & vbCrLf

        LB_TFT_RST.Content = "TFT-RST"
        TB_TFT_RST.IsEnabled = True
        LB_TFT_CS.Content = "TFT-CS"
        TB_TFT_CS.IsEnabled = True
        LB_TFT_DC.Content = "TFT-DC"
        TB_TFT_DC.IsEnabled = True
        LB_TFT_MOSI_WR.Content = "TFT-MOSI"
        TB_TFT_MOSI_WR.IsEnabled = True
        LB_TFT_MISO_RD.Content = "TFT-MISO"
        TB_TFT_MISO_RD.IsEnabled = True
        ' The MISO box is made read-only and grey, as for the other V1 SPI chips.
        TB_TFT_MISO_RD.IsReadOnly = True
        TB_TFT_MISO_RD.Background = Brushes.LightGray
        LB_TFT_SCLK_HB_LB_B15.Content = "TFT-SCLK"
        TB_TFT_SCLK_HB_LB_B15.IsEnabled = True

        ' The memory and flash includes follow the same NOT_USED and FLASH rules as the other SPI
        ' chips, with the V1 variants.
        If (CB_MEM_MAIN.SelectedItem <> "NOT_USED") Then
            MemoryDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\Memory\Memory_SPI_V1.inc" & Chr(34) & vbCrLf
            If (CB_MEM_MAIN.SelectedItem = "FLASH") Then
                MemoryDeviceIncludeText += "Include                      " & Chr(34) & "TftLib\Memory\Flash_SPI_V1.inc" & Chr(34) & vbCrLf
            End If
        End If

        If (CB_SD_Card.SelectedIndex > 0) Then
            SdCardDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\SdCard\SdCard_SPI_V1.inc" & Chr(34) & vbCrLf
        End If

        ' Called last so they see this chip's final texts and controls.
        HandleSpriteSelectionChange()
        TftScreenUpdate()

    End Sub


    ''' <summary>
    ''' Sets up an NV3007 panel on SPI. Apart from the chip define and the driver include, the
    ''' sequence is the same as for the ILI9342.
    ''' </summary>
    Public Sub SetNV3007()

        TftICText = "'================ TFT SCREEN ================" & vbCrLf
        TftICText += "$define TFT_IC               NV3007" & vbCrLf
        TftIncludeText = "Include                      " & Chr(34) & "TftLib\Colors\Colors.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\Drivers\Drivers.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\Drivers\NV3007.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\System\System.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\System\System_SPI_V1.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\Shapes\Shapes.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\Shapes\Shapes_SPI_V1.inc" & Chr(34) & vbCrLf

        ResetTftCom()
        CB_TFT_COM.Items.Clear()
        CB_TFT_COM.Items.Add("SPI_1")
        CB_TFT_COM.Items.Add("SPI_2")
        CB_TFT_COM.Items.Add("SPI_SW")
        ' The bus list is rebuilt with three SPI modes and SPI_SW, at index 2, is selected.
        CB_TFT_COM.SelectedIndex = 2
        TftComText = "$define TFT_COM              " & CB_TFT_COM.SelectedItem & vbCrLf

        LB_TFT_RST.Content = "TFT-RST"
        TB_TFT_RST.IsEnabled = True
        LB_TFT_CS.Content = "TFT-CS"
        TB_TFT_CS.IsEnabled = True
        LB_TFT_DC.Content = "TFT-DC"
        TB_TFT_DC.IsEnabled = True
        LB_TFT_MOSI_WR.Content = "TFT-MOSI"
        TB_TFT_MOSI_WR.IsEnabled = True
        LB_TFT_MISO_RD.Content = "TFT-MISO"
        TB_TFT_MISO_RD.IsEnabled = True
        ' Read-only with a LightGray background, so the MISO value is shown but cannot be edited.
        TB_TFT_MISO_RD.IsReadOnly = True
        TB_TFT_MISO_RD.Background = Brushes.LightGray
        LB_TFT_SCLK_HB_LB_B15.Content = "TFT-SCLK"
        TB_TFT_SCLK_HB_LB_B15.IsEnabled = True

        ' One Include line for any memory other than NOT_USED, and a second for FLASH.
        If (CB_MEM_MAIN.SelectedItem <> "NOT_USED") Then
            MemoryDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\Memory\Memory_SPI_V1.inc" & Chr(34) & vbCrLf
            If (CB_MEM_MAIN.SelectedItem = "FLASH") Then
                MemoryDeviceIncludeText += "Include                      " & Chr(34) & "TftLib\Memory\Flash_SPI_V1.inc" & Chr(34) & vbCrLf
            End If
        End If

        ' The SD include is added only when an entry after the first is selected.
        If (CB_SD_Card.SelectedIndex > 0) Then
            SdCardDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\SdCard\SdCard_SPI_V1.inc" & Chr(34) & vbCrLf
        End If

        HandleSpriteSelectionChange()
        TftScreenUpdate()

    End Sub

    ''' <summary>
    ''' Sets up an NV3023B panel on SPI; this is the shared V1 SPI sequence with only the chip
    ''' define and the driver include changed.
    ''' </summary>
    Public Sub SetNV3023B()

        TftICText = "'================ TFT SCREEN ================" & vbCrLf
        TftICText += "$define TFT_IC               NV3023B" & vbCrLf
        TftIncludeText = "Include                      " & Chr(34) & "TftLib\Colors\Colors.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\Drivers\Drivers.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\Drivers\NV3023B.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\System\System.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\System\System_SPI_V1.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\Shapes\Shapes.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\Shapes\Shapes_SPI_V1.inc" & Chr(34) & vbCrLf

        ResetTftCom()
        CB_TFT_COM.Items.Clear()
        CB_TFT_COM.Items.Add("SPI_1")
        CB_TFT_COM.Items.Add("SPI_2")
        CB_TFT_COM.Items.Add("SPI_SW")
        ' With the list freshly cleared and refilled, index 2 always lands on SPI_SW.
        CB_TFT_COM.SelectedIndex = 2
        TftComText = "$define TFT_COM              " & CB_TFT_COM.SelectedItem & vbCrLf

        LB_TFT_RST.Content = "TFT-RST"
        TB_TFT_RST.IsEnabled = True
        LB_TFT_CS.Content = "TFT-CS"
        TB_TFT_CS.IsEnabled = True
        LB_TFT_DC.Content = "TFT-DC"
        TB_TFT_DC.IsEnabled = True
        LB_TFT_MOSI_WR.Content = "TFT-MOSI"
        TB_TFT_MOSI_WR.IsEnabled = True
        LB_TFT_MISO_RD.Content = "TFT-MISO"
        TB_TFT_MISO_RD.IsEnabled = True
        ' Same read-only grey MISO box as the other V1 SPI chips.
        TB_TFT_MISO_RD.IsReadOnly = True
        TB_TFT_MISO_RD.Background = Brushes.LightGray
        LB_TFT_SCLK_HB_LB_B15.Content = "TFT-SCLK"
        TB_TFT_SCLK_HB_LB_B15.IsEnabled = True

        ' Memory_SPI_V1 is written for any memory choice but NOT_USED, and Flash_SPI_V1 is
        ' appended for FLASH.
        If (CB_MEM_MAIN.SelectedItem <> "NOT_USED") Then
            MemoryDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\Memory\Memory_SPI_V1.inc" & Chr(34) & vbCrLf
            If (CB_MEM_MAIN.SelectedItem = "FLASH") Then
                MemoryDeviceIncludeText += "Include                      " & Chr(34) & "TftLib\Memory\Flash_SPI_V1.inc" & Chr(34) & vbCrLf
            End If
        End If

        ' SdCard_SPI_V1 is written only when the SD selection index is above zero.
        If (CB_SD_Card.SelectedIndex > 0) Then
            SdCardDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\SdCard\SdCard_SPI_V1.inc" & Chr(34) & vbCrLf
        End If

        HandleSpriteSelectionChange()
        TftScreenUpdate()

    End Sub

    ''' <summary>
    ''' Sets up an NV3030B panel on SPI, following the same V1 SPI sequence as the ILI9342 with its
    ''' own define and driver include.
    ''' </summary>
    Public Sub SetNV3030B()

        TftICText = "'================ TFT SCREEN ================" & vbCrLf
        TftICText += "$define TFT_IC               NV3030B" & vbCrLf
        TftIncludeText = "Include                      " & Chr(34) & "TftLib\Colors\Colors.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\Drivers\Drivers.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\Drivers\NV3030B.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\System\System.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\System\System_SPI_V1.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\Shapes\Shapes.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\Shapes\Shapes_SPI_V1.inc" & Chr(34) & vbCrLf

        ResetTftCom()
        CB_TFT_COM.Items.Clear()
        CB_TFT_COM.Items.Add("SPI_1")
        CB_TFT_COM.Items.Add("SPI_2")
        CB_TFT_COM.Items.Add("SPI_SW")
        ' SPI_SW, at index 2, is the default, and the TFT_COM define is taken from it.
        CB_TFT_COM.SelectedIndex = 2
        TftComText = "$define TFT_COM              " & CB_TFT_COM.SelectedItem & vbCrLf

        LB_TFT_RST.Content = "TFT-RST"
        TB_TFT_RST.IsEnabled = True
        LB_TFT_CS.Content = "TFT-CS"
        TB_TFT_CS.IsEnabled = True
        LB_TFT_DC.Content = "TFT-DC"
        TB_TFT_DC.IsEnabled = True
        LB_TFT_MOSI_WR.Content = "TFT-MOSI"
        TB_TFT_MOSI_WR.IsEnabled = True
        LB_TFT_MISO_RD.Content = "TFT-MISO"
        TB_TFT_MISO_RD.IsEnabled = True
        ' The MISO box is enabled but read-only and grey.
        TB_TFT_MISO_RD.IsReadOnly = True
        TB_TFT_MISO_RD.Background = Brushes.LightGray
        LB_TFT_SCLK_HB_LB_B15.Content = "TFT-SCLK"
        TB_TFT_SCLK_HB_LB_B15.IsEnabled = True

        ' These memory includes follow the same NOT_USED and FLASH rules as the other SPI setups.
        If (CB_MEM_MAIN.SelectedItem <> "NOT_USED") Then
            MemoryDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\Memory\Memory_SPI_V1.inc" & Chr(34) & vbCrLf
            If (CB_MEM_MAIN.SelectedItem = "FLASH") Then
                MemoryDeviceIncludeText += "Include                      " & Chr(34) & "TftLib\Memory\Flash_SPI_V1.inc" & Chr(34) & vbCrLf
            End If
        End If

        If (CB_SD_Card.SelectedIndex > 0) Then
            SdCardDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\SdCard\SdCard_SPI_V1.inc" & Chr(34) & vbCrLf
        End If

        ' These refresh steps run last, after every NV3030B setting is in place.
        HandleSpriteSelectionChange()
        TftScreenUpdate()

    End Sub
    ''' <summary>
    ''' Sets up an NT35510 panel on a parallel bus. It follows the ILI9486 setup except for the
    ''' define and driver, the PAR_V3 system include, Memory_PAR_V2 in place of Memory_PAR_V1, and
    ''' the PAR_V3 SD include.
    ''' </summary>
    Public Sub SetNT35510()

        TftICText = "'================ TFT SCREEN ================" & vbCrLf
        TftICText += "$define TFT_IC               NT35510" & vbCrLf
        TftIncludeText = "Include                      " & Chr(34) & "TftLib\Colors\Colors.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\Drivers\Drivers.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\Drivers\NT35510.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\System\System.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\System\System_PAR_V3.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\Shapes\Shapes.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\Shapes\Shapes_PAR_V1.inc" & Chr(34) & vbCrLf

        ResetTftCom()
        CB_TFT_COM.Items.Clear()
        ' Four PAR_ modes when the MCU index is 0; any other MCU also gets PAR_16b.
        If (CB_MCU.SelectedIndex = 0) Then
            CB_TFT_COM.Items.Add("PAR_FSW")
            CB_TFT_COM.Items.Add("PAR_HSW")
            CB_TFT_COM.Items.Add("PAR_LSW")
            CB_TFT_COM.Items.Add("PAR_2x8b")
        Else
            CB_TFT_COM.Items.Add("PAR_FSW")
            CB_TFT_COM.Items.Add("PAR_HSW")
            CB_TFT_COM.Items.Add("PAR_LSW")
            CB_TFT_COM.Items.Add("PAR_2x8b")
            CB_TFT_COM.Items.Add("PAR_16b")
        End If
        ' Index 3 is PAR_2x8b in both lists, which is why SetPAR_2x8b is the matching pin setup
        ' called next.
        CB_TFT_COM.SelectedIndex = 3
        TftComText = "$define TFT_COM              " & CB_TFT_COM.SelectedItem & vbCrLf

        SetPAR_2x8b()

        If (CB_MEM_MAIN.SelectedItem <> "NOT_USED") Then
            ' For any memory other than NOT_USED, Memory_PAR_V2 is written, and FLASH appends
            ' Flash_PAR_V2.
            MemoryDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\Memory\Memory_PAR_V2.inc" & Chr(34) & vbCrLf
            If (CB_MEM_MAIN.SelectedItem = "FLASH") Then
                MemoryDeviceIncludeText += "Include                      " & Chr(34) & "TftLib\Memory\Flash_PAR_V2.inc" & Chr(34) & vbCrLf
            End If
        End If

        If (CB_SD_Card.SelectedIndex > 0) Then
            ' The SD card include is the PAR_V3 variant, written only when the SD index is above
            ' zero.
            SdCardDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\SdCard\SdCard_PAR_V3.inc" & Chr(34) & vbCrLf
        End If

        HandleSpriteSelectionChange()
        TftScreenUpdate()

    End Sub

    ''' <summary>
    ''' Sets up an ST7735 panel on SPI with the same V1 SPI includes and steps as the ILI9342; only
    ''' the chip define and the driver include differ.
    ''' </summary>
    Public Sub SetST7735()

        TftICText = "'================ TFT SCREEN ================" & vbCrLf
        TftICText += "$define TFT_IC               ST7735" & vbCrLf
        TftIncludeText = "Include                      " & Chr(34) & "TftLib\Colors\Colors.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\Drivers\Drivers.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\Drivers\ST7735.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\System\System.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\System\System_SPI_V1.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\Shapes\Shapes.inc" & Chr(34) & vbCrLf
        TftIncludeText += "Include                      " & Chr(34) & "TftLib\Shapes\Shapes_SPI_V1.inc" & Chr(34) & vbCrLf

        ResetTftCom()
        CB_TFT_COM.Items.Clear()
        CB_TFT_COM.Items.Add("SPI_1")
        CB_TFT_COM.Items.Add("SPI_2")
        CB_TFT_COM.Items.Add("SPI_SW")
        ' Index 2 selects SPI_SW among the three modes just added.
        CB_TFT_COM.SelectedIndex = 2
        TftComText = "$define TFT_COM              " & CB_TFT_COM.SelectedItem & vbCrLf

        LB_TFT_RST.Content = "TFT-RST"
        TB_TFT_RST.IsEnabled = True
        LB_TFT_CS.Content = "TFT-CS"
        TB_TFT_CS.IsEnabled = True
        LB_TFT_DC.Content = "TFT-DC"
        TB_TFT_DC.IsEnabled = True
        LB_TFT_MOSI_WR.Content = "TFT-MOSI"
        TB_TFT_MOSI_WR.IsEnabled = True
        LB_TFT_MISO_RD.Content = "TFT-MISO"
        TB_TFT_MISO_RD.IsEnabled = True
        TB_TFT_MISO_RD.IsReadOnly = True
        ' The MISO box is enabled but kept read-only and LightGray.
        TB_TFT_MISO_RD.Background = Brushes.LightGray
        LB_TFT_SCLK_HB_LB_B15.Content = "TFT-SCLK"
        TB_TFT_SCLK_HB_LB_B15.IsEnabled = True

        ' Memory and flash includes are written only when main memory is in use, and the flash
        ' line only for FLASH.
        If (CB_MEM_MAIN.SelectedItem <> "NOT_USED") Then
            MemoryDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\Memory\Memory_SPI_V1.inc" & Chr(34) & vbCrLf
            If (CB_MEM_MAIN.SelectedItem = "FLASH") Then
                MemoryDeviceIncludeText += "Include                      " & Chr(34) & "TftLib\Memory\Flash_SPI_V1.inc" & Chr(34) & vbCrLf
            End If
        End If

        If (CB_SD_Card.SelectedIndex > 0) Then
            SdCardDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\SdCard\SdCard_SPI_V1.inc" & Chr(34) & vbCrLf
        End If

        ' Both calls come after the ST7735 texts, bus list and pin boxes are set.
        HandleSpriteSelectionChange()
        TftScreenUpdate()

    End Sub

End Class
