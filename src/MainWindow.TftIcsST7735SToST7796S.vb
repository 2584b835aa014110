' Builds per-chip text fragments for a generated program and reconfigures the window's TFT
' pin-entry controls to match the chosen display controller and bus. Each SetST77xx method
' rebuilds TftICText and TftIncludeText for one controller, then calls ResetTftCom to blank and
' disable every pin control. It then refills CB_TFT_COM with the buses that chip accepts and
' relabels and enables only the pins that bus uses. After that, memory and SD-card include text is
' chosen from CB_MEM_MAIN and CB_SD_Card, and HandleSpriteSelectionChange and TftScreenUpdate run
' last. Only ST7796S offers parallel buses: SetST7796SBusIncludes picks its memory, SD and sprite
' handling, and SetPAR_2x8b and SetPAR_16b relabel pins for two parallel modes.
Imports System.IO.Ports
Imports System.Runtime
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports System.Windows.Markup
Imports System.Windows.Media
Imports System.Windows.Media.Animation

Partial Public Class MainWindow
    Inherits Window

#Region "TFT MCUs Initialization Methods"

    ''' <summary>
    ''' Sets up the ST7735S over SPI with the driver, System_SPI_V1 and Shapes_SPI_V1 includes. The
    ''' bus list has three entries and defaults to software SPI, and six SPI pins are enabled with
    ''' MISO shown but read-only.
    ''' </summary>
    Public Sub SetST7735S()
        ' TftICText is rebuilt with = rather than &=, so any earlier chip's header is discarded.
        ' The define is padded so its value starts at column 30, the same column as the Include
        ' paths below, since both prefixes are 29 characters long.
        TftICText = "'================ TFT SCREEN ================" & vbCrLf
        TftICText &= "$define TFT_IC               ST7735S" & vbCrLf
        ' Doubled quotes inside the literal emit single quotes, so the line written is Include
        ' "TftLib\Colors\Colors.inc" with the path at column 30.
        TftIncludeText = "Include                      ""TftLib\Colors\Colors.inc""" & vbCrLf
        TftIncludeText &= "Include                      ""TftLib\Drivers\Drivers.inc""" & vbCrLf
        ' The third Include is the only chip-specific driver file; the System and Shapes lines
        ' vary only with the bus family.
        TftIncludeText &= "Include                      ""TftLib\Drivers\ST7735S.inc""" & vbCrLf
        TftIncludeText &= "Include                      ""TftLib\System\System.inc""" & vbCrLf
        TftIncludeText &= "Include                      ""TftLib\System\System_SPI_V1.inc""" & vbCrLf
        TftIncludeText &= "Include                      ""TftLib\Shapes\Shapes.inc""" & vbCrLf
        TftIncludeText &= "Include                      ""TftLib\Shapes\Shapes_SPI_V1.inc""" & vbCrLf
        ' ResetTftCom must run before the pin labels are set below, because it blanks and disables
        ' every pin control and clears TftComText; called afterwards it would wipe this setup.
        ResetTftCom()
        CB_TFT_COM.Items.Clear()
        CB_TFT_COM.Items.Add("SPI_1")
        CB_TFT_COM.Items.Add("SPI_2")
        CB_TFT_COM.Items.Add("SPI_SW")
        ' Index 2 is SPI_SW in the three-item list just built, so software SPI becomes the default
        ' bus.
        CB_TFT_COM.SelectedIndex = 2
        ' SelectedItem is an Object joined as text; with index 2 this yields the padded define
        ' followed by SPI_SW and a CRLF.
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
        ' ResetTftCom left this box editable with a white background, so it is switched back to
        ' read-only grey here and MISO cannot be typed for this chip.
        TB_TFT_MISO_RD.IsReadOnly = True
        TB_TFT_MISO_RD.Background = Brushes.LightGray
        LB_TFT_SCLK_HB_LB_B15.Content = "TFT-SCLK"
        TB_TFT_SCLK_HB_LB_B15.IsEnabled = True

        'Memory Section Settins
        If CB_MEM_MAIN.SelectedItem <> "NOT_USED" Then
            ' This include is built only when the memory choice is not NOT_USED: FLASH gets
            ' Memory_SPI_V1 plus Flash_SPI_V1, and any other choice gets Memory_SPI_V1 alone. With
            ' NOT_USED this method does not assign MemoryDeviceIncludeText, so it keeps its
            ' earlier value.
            MemoryDeviceIncludeText = "Include                      ""TftLib\Memory\Memory_SPI_V1.inc""" & vbCrLf
            If CB_MEM_MAIN.SelectedItem = "FLASH" Then
                MemoryDeviceIncludeText &= "Include                      ""TftLib\Memory\Flash_SPI_V1.inc""" & vbCrLf
            End If
        End If

        'SD Card Section Settings
        If CB_SD_Card.SelectedIndex > 0 Then
            ' The test SelectedIndex > 0 excludes both the first entry and -1 (nothing selected).
            ' In those cases SdCardDeviceIncludeText is not assigned by this method.
            SdCardDeviceIncludeText = "Include                      ""TftLib\SdCard\SdCard_SPI_V1.inc""" & vbCrLf
        End If
        ' These two calls come last, so they run after all of this chip's include text, bus text
        ' and pin states have been assigned.
        HandleSpriteSelectionChange()
        TftScreenUpdate()
    End Sub
    ''' <summary>
    ''' Follows the same sequence as SetST7735S but includes the ST7789 driver; the system, shapes,
    ''' memory and SD includes are the same SPI_V1 files, and MISO again ends read-only grey.
    ''' </summary>
    Public Sub SetST7789()
        TftICText = "'================ TFT SCREEN ================" & vbCrLf
        TftICText &= "$define TFT_IC               ST7789" & vbCrLf
        TftIncludeText = "Include                      ""TftLib\Colors\Colors.inc""" & vbCrLf
        TftIncludeText &= "Include                      ""TftLib\Drivers\Drivers.inc""" & vbCrLf
        TftIncludeText &= "Include                      ""TftLib\Drivers\ST7789.inc""" & vbCrLf
        TftIncludeText &= "Include                      ""TftLib\System\System.inc""" & vbCrLf
        TftIncludeText &= "Include                      ""TftLib\System\System_SPI_V1.inc""" & vbCrLf
        TftIncludeText &= "Include                      ""TftLib\Shapes\Shapes.inc""" & vbCrLf
        TftIncludeText &= "Include                      ""TftLib\Shapes\Shapes_SPI_V1.inc""" & vbCrLf
        ResetTftCom()
        CB_TFT_COM.Items.Clear()
        CB_TFT_COM.Items.Add("SPI_1")
        CB_TFT_COM.Items.Add("SPI_2")
        CB_TFT_COM.Items.Add("SPI_SW")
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
        TB_TFT_MISO_RD.Background = Brushes.LightGray
        LB_TFT_SCLK_HB_LB_B15.Content = "TFT-SCLK"
        TB_TFT_SCLK_HB_LB_B15.IsEnabled = True

        'Memory Section Settins
        If CB_MEM_MAIN.SelectedItem <> "NOT_USED" Then
            MemoryDeviceIncludeText = "Include                      ""TftLib\Memory\Memory_SPI_V1.inc""" & vbCrLf
            If CB_MEM_MAIN.SelectedItem = "FLASH" Then
                MemoryDeviceIncludeText &= "Include                      ""TftLib\Memory\Flash_SPI_V1.inc""" & vbCrLf
            End If
        End If

        'SD Card Section Settings
        If CB_SD_Card.SelectedIndex > 0 Then
            SdCardDeviceIncludeText = "Include                      ""TftLib\SdCard\SdCard_SPI_V1.inc""" & vbCrLf
        End If
        HandleSpriteSelectionChange()
        TftScreenUpdate()
    End Sub
    ''' <summary>
    ''' Differs from the ST7789 setup in the driver file and in System_SPI_V4, Memory_SPI_V3 and
    ''' SdCard_SPI_V4, and its MISO box stays editable.
    ''' </summary>
    Public Sub SetST7789V()
        TftICText = "'================ TFT SCREEN ================" & vbCrLf
        TftICText &= "$define TFT_IC               ST7789V" & vbCrLf
        TftIncludeText = "Include                      ""TftLib\Colors\Colors.inc""" & vbCrLf
        TftIncludeText &= "Include                      ""TftLib\Drivers\Drivers.inc""" & vbCrLf
        TftIncludeText &= "Include                      ""TftLib\Drivers\ST7789V.inc""" & vbCrLf
        TftIncludeText &= "Include                      ""TftLib\System\System.inc""" & vbCrLf
        TftIncludeText &= "Include                      ""TftLib\System\System_SPI_V4.inc""" & vbCrLf
        TftIncludeText &= "Include                      ""TftLib\Shapes\Shapes.inc""" & vbCrLf
        TftIncludeText &= "Include                      ""TftLib\Shapes\Shapes_SPI_V1.inc""" & vbCrLf
        ResetTftCom()
        CB_TFT_COM.Items.Clear()
        CB_TFT_COM.Items.Add("SPI_1")
        CB_TFT_COM.Items.Add("SPI_2")
        CB_TFT_COM.Items.Add("SPI_SW")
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
        ' Unlike the two earlier chips, MISO stays writable with a white background, which is the
        ' same state ResetTftCom produced.
        TB_TFT_MISO_RD.IsReadOnly = False
        TB_TFT_MISO_RD.Background = Brushes.White
        LB_TFT_SCLK_HB_LB_B15.Content = "TFT-SCLK"
        TB_TFT_SCLK_HB_LB_B15.IsEnabled = True

        'Memory Section Settins
        If CB_MEM_MAIN.SelectedItem <> "NOT_USED" Then
            ' Memory_SPI_V3 is paired with the unchanged Flash_SPI_V1 when FLASH is chosen.
            MemoryDeviceIncludeText = "Include                      ""TftLib\Memory\Memory_SPI_V3.inc""" & vbCrLf
            If CB_MEM_MAIN.SelectedItem = "FLASH" Then
                MemoryDeviceIncludeText &= "Include                      ""TftLib\Memory\Flash_SPI_V1.inc""" & vbCrLf
            End If
        End If

        'SD Card Section Settings
        If CB_SD_Card.SelectedIndex > 0 Then
            SdCardDeviceIncludeText = "Include                      ""TftLib\SdCard\SdCard_SPI_V4.inc""" & vbCrLf
        End If
        HandleSpriteSelectionChange()
        TftScreenUpdate()
    End Sub
    ''' <summary>
    ''' Because the include set depends on the bus family, the header is written first and
    ''' TftIncludeText is only assigned inside the Select below. Memory, SD and sprite handling is
    ''' left to SetST7796SBusIncludes.
    ''' </summary>
    Public Sub SetST7796S()
        TftICText = "'================ TFT SCREEN ================" & vbCrLf
        TftICText &= "$define TFT_IC               ST7796S" & vbCrLf
        ResetTftCom()

        CB_TFT_COM.Items.Clear()
        ' The bus list depends on the MCU: index 0 gets seven buses, and every other index gets
        ' the same seven plus PAR_16b. In both lists SPI_SW is the third item, at index 2.
        If CB_MCU.SelectedIndex = 0 Then
            CB_TFT_COM.Items.Add("SPI_1")
            CB_TFT_COM.Items.Add("SPI_2")
            CB_TFT_COM.Items.Add("SPI_SW")
            CB_TFT_COM.Items.Add("PAR_FSW")
            CB_TFT_COM.Items.Add("PAR_HSW")
            CB_TFT_COM.Items.Add("PAR_LSW")
            CB_TFT_COM.Items.Add("PAR_2x8b")
        Else
            CB_TFT_COM.Items.Add("SPI_1")
            CB_TFT_COM.Items.Add("SPI_2")
            CB_TFT_COM.Items.Add("SPI_SW")
            CB_TFT_COM.Items.Add("PAR_FSW")
            CB_TFT_COM.Items.Add("PAR_HSW")
            CB_TFT_COM.Items.Add("PAR_LSW")
            CB_TFT_COM.Items.Add("PAR_2x8b")
            CB_TFT_COM.Items.Add("PAR_16b")
        End If

        ' This selects by value rather than by index, because both bus lists start with SPI_SW.
        ' The Select block below and SetST7796SBusIncludes therefore take the SPI branch.
        CB_TFT_COM.SelectedItem = "SPI_SW"
        ' For either MCU list this produces the padded TFT_COM define followed by SPI_SW and a
        ' CRLF.
        TftComText = "$define TFT_COM              " & CB_TFT_COM.SelectedItem & vbCrLf

        ' The three SPI names share one branch that enables six pins and sets the SPI include set.
        ' Every parallel name falls to Case Else.
        Select Case CB_TFT_COM.SelectedItem
            Case "SPI_SW", "SPI_1", "SPI_2"
                LB_TFT_RST.Content = "TFT-RST"
                TB_TFT_RST.IsEnabled = True
                LB_TFT_CS.Content = "TFT-CS"
                TB_TFT_CS.IsEnabled = True
                LB_TFT_DC.Content = "TFT-DC"
                TB_TFT_DC.IsEnabled = True
                LB_TFT_MOSI_WR.Content = "TFT-MOSI"
                TB_TFT_MOSI_WR.IsEnabled = True
                LB_TFT_MISO_RD.Content = "TFT-MISO"

                ' MISO stays editable here, as it does for ST7789V.
                TB_TFT_MISO_RD.IsEnabled = True
                TB_TFT_MISO_RD.IsReadOnly = False
                TB_TFT_MISO_RD.Background = Brushes.White

                LB_TFT_SCLK_HB_LB_B15.Content = "TFT-SCLK"
                TB_TFT_SCLK_HB_LB_B15.IsEnabled = True

                TftIncludeText = "Include                      ""TftLib\Colors\Colors.inc""" & vbCrLf
                TftIncludeText &= "Include                      ""TftLib\Drivers\Drivers.inc""" & vbCrLf
                TftIncludeText &= "Include                      ""TftLib\Drivers\ST7796S.inc""" & vbCrLf
                TftIncludeText &= "Include                      ""TftLib\System\System.inc""" & vbCrLf
                ' The SPI branch uses System_SPI_V4 with Shapes_SPI_V1, the same pair as ST7789V.
                TftIncludeText &= "Include                      ""TftLib\System\System_SPI_V4.inc""" & vbCrLf
                TftIncludeText &= "Include                      ""TftLib\Shapes\Shapes.inc""" & vbCrLf
                TftIncludeText &= "Include                      ""TftLib\Shapes\Shapes_SPI_V1.inc""" & vbCrLf
            ' The parallel branch swaps in System_PAR_V2 and Shapes_PAR_V1 but assigns no pin
            ' labels, so every pin control stays as ResetTftCom left it.
            Case Else
                TftIncludeText = "Include                      ""TftLib\Colors\Colors.inc""" & vbCrLf
                TftIncludeText &= "Include                      ""TftLib\Drivers\Drivers.inc""" & vbCrLf
                TftIncludeText &= "Include                      ""TftLib\Drivers\ST7796S.inc""" & vbCrLf
                TftIncludeText &= "Include                      ""TftLib\System\System.inc""" & vbCrLf
                TftIncludeText &= "Include                      ""TftLib\System\System_PAR_V2.inc""" & vbCrLf
                TftIncludeText &= "Include                      ""TftLib\Shapes\Shapes.inc""" & vbCrLf
                TftIncludeText &= "Include                      ""TftLib\Shapes\Shapes_PAR_V1.inc""" & vbCrLf
        End Select

        ' SetST7796SBusIncludes branches on CB_TFT_COM.SelectedItem, so it must follow the bus
        ' selection above. TftScreenUpdate then runs last.
        SetST7796SBusIncludes()
        TftScreenUpdate()
    End Sub

    ''' <summary>
    ''' Sets ST7796S's memory, SD card and sprite includes for the bus selected in CB_TFT_COM.
    ''' </summary>
    Public Sub SetST7796SBusIncludes()
        ' Branches on the current bus only, so it can be called again after CB_TFT_COM changes
        ' without rebuilding the chip header. The SPI branch uses the same files as ST7789V:
        ' Memory_SPI_V3, Flash_SPI_V1 and SdCard_SPI_V4.
        Select Case CB_TFT_COM.SelectedItem
            Case "SPI_SW", "SPI_1", "SPI_2"
                'Memory Section Settins
                If CB_MEM_MAIN.SelectedItem <> "NOT_USED" Then
                    MemoryDeviceIncludeText = "Include                      ""TftLib\Memory\Memory_SPI_V3.inc""" & vbCrLf
                    If CB_MEM_MAIN.SelectedItem = "FLASH" Then
                        MemoryDeviceIncludeText &= "Include                      ""TftLib\Memory\Flash_SPI_V1.inc""" & vbCrLf
                    End If
                End If

                'SD Card Section Settings
                If CB_SD_Card.SelectedIndex > 0 Then
                    ' As in the other chips, SelectedIndex of -1 or 0 leaves
                    ' SdCardDeviceIncludeText unassigned here.
                    SdCardDeviceIncludeText = "Include                      ""TftLib\SdCard\SdCard_SPI_V4.inc""" & vbCrLf
                End If
                ' HandleSpriteSelectionChange is called in both branches, so it runs once
                ' whichever bus family is selected. This method does not call TftScreenUpdate;
                ' SetST7796S calls it right after.
                HandleSpriteSelectionChange()
            Case Else
                'Memory Section Settins
                If CB_MEM_MAIN.SelectedItem <> "NOT_USED" Then
                    ' Parallel buses take Memory_PAR_V1, plus Flash_PAR_V2 when FLASH is chosen.
                    MemoryDeviceIncludeText = "Include                      ""TftLib\Memory\Memory_PAR_V1.inc""" & vbCrLf
                    If CB_MEM_MAIN.SelectedItem = "FLASH" Then
                        MemoryDeviceIncludeText &= "Include                      ""TftLib\Memory\Flash_PAR_V2.inc""" & vbCrLf
                    End If
                End If

                'SD Card Section Settings
                If CB_SD_Card.SelectedIndex > 0 Then
                    ' Parallel buses take SdCard_PAR_V2 in place of the SPI_V4 file.
                    SdCardDeviceIncludeText = "Include                      ""TftLib\SdCard\SdCard_PAR_V2.inc""" & vbCrLf
                End If
                HandleSpriteSelectionChange()

        End Select
    End Sub

    ''' <summary>
    ''' Returns every TFT pin control to a blank, disabled state and empties TftComText and all
    ''' stored pin-text strings. Each chip or bus setup therefore starts from the same baseline and
    ''' enables only what it needs.
    ''' </summary>
    Public Sub ResetTftCom()
        LB_TFT_RST.Content = ""
        TB_TFT_RST.IsEnabled = False
        LB_TFT_CS.Content = ""
        TB_TFT_CS.IsEnabled = False
        LB_TFT_DC.Content = ""
        TB_TFT_DC.IsEnabled = False
        LB_TFT_MOSI_WR.Content = ""
        TB_TFT_MOSI_WR.IsEnabled = False
        LB_TFT_MISO_RD.Content = ""
        TB_TFT_MISO_RD.IsEnabled = False
        ' MISO is reset to editable and white, so a caller that wants it read-only must set that
        ' after this call, as SetST7735S and SetST7789 do.
        TB_TFT_MISO_RD.IsReadOnly = False
        TB_TFT_MISO_RD.Background = Brushes.White
        LB_TFT_SCLK_HB_LB_B15.Content = ""
        TB_TFT_SCLK_HB_LB_B15.IsEnabled = False
        ' The parallel data-bit controls are blanked and disabled here along with the SPI ones,
        ' whatever bus comes next.
        LB_TFT_LB_B15_B14_B7.Content = ""
        TB_TFT_LB_B15_B14_B7.IsEnabled = False
        LB_TFT_B14_B13_B6.Content = ""
        TB_TFT_B14_B13_B6.IsEnabled = False
        LB_TFT_B13_B12_B5.Content = ""
        TB_TFT_B13_B12_B5.IsEnabled = False
        LB_TFT_B12_B11_B4.Content = ""
        TB_TFT_B12_B11_B4.IsEnabled = False
        LB_TFT_B11_B10_B3.Content = ""
        TB_TFT_B11_B10_B3.IsEnabled = False
        LB_TFT_B10_B9_B2.Content = ""
        TB_TFT_B10_B9_B2.IsEnabled = False
        LB_TFT_B9_B8_B1.Content = ""
        TB_TFT_B9_B8_B1.IsEnabled = False
        LB_TFT_B8_B7_B0.Content = ""
        TB_TFT_B8_B7_B0.IsEnabled = False
        LB_TFT_B6.Content = ""
        TB_TFT_B6.IsEnabled = False
        LB_TFT_B5.Content = ""
        TB_TFT_B5.IsEnabled = False
        LB_TFT_B4.Content = ""
        TB_TFT_B4.IsEnabled = False
        LB_TFT_B3.Content = ""
        TB_TFT_B3.IsEnabled = False
        LB_TFT_B2.Content = ""
        TB_TFT_B2.IsEnabled = False
        LB_TFT_B1.Content = ""
        TB_TFT_B1.IsEnabled = False
        LB_TFT_B0.Content = ""
        TB_TFT_B0.IsEnabled = False

        ' Clearing Text is separate from disabling, because a disabled TextBox would still show
        ' the previous chip's pin values.
        TB_TFT_RST.Text = ""
        TB_TFT_CS.Text = ""
        TB_TFT_DC.Text = ""
        TB_TFT_MOSI_WR.Text = ""
        TB_TFT_MISO_RD.Text = ""
        TB_TFT_SCLK_HB_LB_B15.Text = ""
        TB_TFT_LB_B15_B14_B7.Text = ""
        TB_TFT_B14_B13_B6.Text = ""
        TB_TFT_B13_B12_B5.Text = ""
        TB_TFT_B12_B11_B4.Text = ""
        TB_TFT_B11_B10_B3.Text = ""
        TB_TFT_B10_B9_B2.Text = ""
        TB_TFT_B9_B8_B1.Text = ""
        TB_TFT_B8_B7_B0.Text = ""
        TB_TFT_B6.Text = ""
        TB_TFT_B5.Text = ""
        TB_TFT_B4.Text = ""
        TB_TFT_B3.Text = ""
        TB_TFT_B2.Text = ""
        TB_TFT_B1.Text = ""
        TB_TFT_B0.Text = ""

        ' Callers rebuild TftComText from CB_TFT_COM after this call; until then it is empty.
        TftComText = ""

        ' These string fields are cleared alongside the boxes, including the SPI_SLOW and SPI_FAST
        ' fields, which have no control cleared above.
        TB_TFT_RST_Text = ""
        TB_TFT_CS_Text = ""
        TB_TFT_DC_Text = ""
        TB_TFT_MOSI_WR_Text = ""
        TB_TFT_MISO_RD_Text = ""
        TB_TFT_SCLK_HB_LB_B15_Text = ""
        TB_TFT_LB_B15_B14_B7_Text = ""
        TB_TFT_B14_B13_B6_Text = ""
        TB_TFT_B13_B12_B5_Text = ""
        TB_TFT_B12_B11_B4_Text = ""
        TB_TFT_B11_B10_B3_Text = ""
        TB_TFT_B10_B9_B2_Text = ""
        TB_TFT_B9_B8_B1_Text = ""
        TB_TFT_B8_B7_B0_Text = ""
        TB_TFT_B6_Text = ""
        TB_TFT_B5_Text = ""
        TB_TFT_B4_Text = ""
        TB_TFT_B3_Text = ""
        TB_TFT_B2_Text = ""
        TB_TFT_B1_Text = ""
        TB_TFT_B0_Text = ""
        TB_TFT_B11_B10_B3_SPI_SLOW_Text = ""
        TB_TFT_B4_SPI_FAST_Text = ""
    End Sub

    'Special Cases
    Public Sub SetPAR_2x8b()
        ' Starts from the ResetTftCom baseline and enables seven pins: RST, CS, DC, WR and RD on
        ' the boxes that hold MOSI and MISO for SPI, and HB and LB on the next two boxes. All
        ' remaining data boxes stay disabled.
        ResetTftCom()
        LB_TFT_RST.Content = "TFT-RST"
        LB_TFT_CS.Content = "TFT-CS"
        LB_TFT_DC.Content = "TFT-DC"
        LB_TFT_MOSI_WR.Content = "TFT-WR"
        LB_TFT_MISO_RD.Content = "TFT-RD"
        LB_TFT_SCLK_HB_LB_B15.Content = "TFT-HB"
        LB_TFT_LB_B15_B14_B7.Content = "TFT-LB"
        TB_TFT_RST.IsEnabled = True
        TB_TFT_CS.IsEnabled = True
        TB_TFT_DC.IsEnabled = True
        TB_TFT_MOSI_WR.IsEnabled = True
        ' ResetTftCom left this box writable and white, so RD is editable here.
        TB_TFT_MISO_RD.IsEnabled = True
        TB_TFT_SCLK_HB_LB_B15.IsEnabled = True
        TB_TFT_LB_B15_B14_B7.IsEnabled = True
        ' Reads the bus currently selected rather than a fixed name, so CB_TFT_COM should already
        ' show the parallel mode; for PAR_2x8b the result is the padded define followed by
        ' PAR_2x8b.
        TftComText = "$define TFT_COM              " & CB_TFT_COM.SelectedItem & vbCrLf

        ' TftIncludeText is replaced with the parallel set only when the chip is ST7796S and the
        ' bus is not SPI. With an SPI bus the empty Case leaves it unchanged, and for any other
        ' chip the whole block is skipped.
        If CB_TFT_IC.SelectedItem = "ST7796S" Then
            Select Case CB_TFT_COM.SelectedItem
                Case "SPI_SW", "SPI_1", "SPI_2"
                Case Else
                    TftIncludeText = "Include                      ""TftLib\Colors\Colors.inc""" & vbCrLf
                    TftIncludeText &= "Include                      ""TftLib\Drivers\Drivers.inc""" & vbCrLf
                    TftIncludeText &= "Include                      ""TftLib\Drivers\ST7796S.inc""" & vbCrLf
                    TftIncludeText &= "Include                      ""TftLib\System\System.inc""" & vbCrLf
                    TftIncludeText &= "Include                      ""TftLib\System\System_PAR_V2.inc""" & vbCrLf
                    TftIncludeText &= "Include                      ""TftLib\Shapes\Shapes.inc""" & vbCrLf
                    TftIncludeText &= "Include                      ""TftLib\Shapes\Shapes_PAR_V1.inc""" & vbCrLf
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Follows the same flow as SetPAR_2x8b but enables only six pins, and the box that holds SCLK
    ''' for SPI is labeled TFT-WD. Neither method touches the memory, SD or sprite includes.
    ''' </summary>
    Public Sub SetPAR_16b()
        ResetTftCom()
        LB_TFT_RST.Content = "TFT-RST"
        LB_TFT_CS.Content = "TFT-CS"
        LB_TFT_DC.Content = "TFT-DC"
        LB_TFT_MOSI_WR.Content = "TFT-WR"
        LB_TFT_MISO_RD.Content = "TFT-RD"
        LB_TFT_SCLK_HB_LB_B15.Content = "TFT-WD"
        TB_TFT_RST.IsEnabled = True
        TB_TFT_CS.IsEnabled = True
        TB_TFT_DC.IsEnabled = True
        TB_TFT_MOSI_WR.IsEnabled = True
        TB_TFT_MISO_RD.IsEnabled = True
        TB_TFT_SCLK_HB_LB_B15.IsEnabled = True
        TftComText = "$define TFT_COM              " & CB_TFT_COM.SelectedItem & vbCrLf

        ' This builds the same parallel include set as the Case Else branch in SetST7796S, so this
        ' method sets it without relying on that method having run.
        If CB_TFT_IC.SelectedItem = "ST7796S" Then
            Select Case CB_TFT_COM.SelectedItem
                Case "SPI_SW", "SPI_1", "SPI_2"
                Case Else
                    TftIncludeText = "Include                      ""TftLib\Colors\Colors.inc""" & vbCrLf
                    TftIncludeText &= "Include                      ""TftLib\Drivers\Drivers.inc""" & vbCrLf
                    TftIncludeText &= "Include                      ""TftLib\Drivers\ST7796S.inc""" & vbCrLf
                    TftIncludeText &= "Include                      ""TftLib\System\System.inc""" & vbCrLf
                    TftIncludeText &= "Include                      ""TftLib\System\System_PAR_V2.inc""" & vbCrLf
                    TftIncludeText &= "Include                      ""TftLib\Shapes\Shapes.inc""" & vbCrLf
                    TftIncludeText &= "Include                      ""TftLib\Shapes\Shapes_PAR_V1.inc""" & vbCrLf
            End Select
        End If
    End Sub

#End Region

End Class
