' Sets up the TFT, MCU and touch sections of the window and builds the text fragments that make up
' the generated configuration. Each handler or setup method rewrites only its own shared string
' fields, such as TftComText, TftIncludeText, MCUText, TouchICText and the per-pin touch
' fragments, and then calls UpdateTextBoxOutputText. The three parallel bus setups follow the same
' order: ResetTftCom first, then the pin labels and enabled text boxes, then the bus define and
' the ST7796S include list. The MCU handler adds PAR_16b to the TFT bus list or removes it. The
' touch handler rebuilds the touch bus list, and the pin handlers only write their defines while
' that list has a selection.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Media3D
Imports Microsoft.Win32

Partial Public Class MainWindow
    Inherits Window

    ''' <summary>
    ''' Full 16-bit word bus: the five control pins plus sixteen data pins B15..B0, so all 21 text
    ''' boxes are enabled.
    ''' </summary>
    Public Sub SetPAR_FSW()
        ' Runs before any enabling so that this mode's settings are applied on top of whatever the
        ' reset leaves.
        ResetTftCom()
        LB_TFT_B11_B10_B3.IsEnabled = True
        ' This box stays hidden in the serial layouts and must be shown again for every parallel
        ' mode.
        LB_TFT_B11_B10_B3.Visibility = Windows.Visibility.Visible
        ' Only this mode sets LB_TFT_B4 here; the half-word modes leave it in whatever state
        ' ResetTftCom leaves it.
        LB_TFT_B4.IsEnabled = True
        LB_TFT_B4.Visibility = Windows.Visibility.Visible
        LB_TFT_RST.Content = "TFT-RST"
        LB_TFT_CS.Content = "TFT-CS"
        LB_TFT_DC.Content = "TFT-DC"
        LB_TFT_MOSI_WR.Content = "TFT-WR"
        LB_TFT_MISO_RD.Content = "TFT-RD"
        ' The slot labels shift with the mode. In this mode the SCLK_HB_LB_B15 slot carries B15
        ' and each following slot carries one bit lower. For example, LB_TFT_B11_B10_B3 reads
        ' TFT-B10 here, TFT-B11 in the upper half-word mode and TFT-B3 in the lower one.
        LB_TFT_SCLK_HB_LB_B15.Content = "TFT-B15"
        LB_TFT_LB_B15_B14_B7.Content = "TFT-B14"
        LB_TFT_B14_B13_B6.Content = "TFT-B13"
        LB_TFT_B13_B12_B5.Content = "TFT-B12"
        LB_TFT_B12_B11_B4.Content = "TFT-B11"
        LB_TFT_B11_B10_B3.Content = "TFT-B10"
        LB_TFT_B10_B9_B2.Content = "TFT-B9"
        LB_TFT_B9_B8_B1.Content = "TFT-B8"
        LB_TFT_B8_B7_B0.Content = "TFT-B7"
        LB_TFT_B6.Content = "TFT-B6"
        LB_TFT_B5.Content = "TFT-B5"
        LB_TFT_B4.Content = "TFT-B4"
        LB_TFT_B3.Content = "TFT-B3"
        LB_TFT_B2.Content = "TFT-B2"
        LB_TFT_B1.Content = "TFT-B1"
        LB_TFT_B0.Content = "TFT-B0"
        TB_TFT_RST.IsEnabled = True
        TB_TFT_CS.IsEnabled = True
        TB_TFT_DC.IsEnabled = True
        TB_TFT_MOSI_WR.IsEnabled = True
        TB_TFT_MISO_RD.IsEnabled = True
        TB_TFT_SCLK_HB_LB_B15.IsEnabled = True
        TB_TFT_LB_B15_B14_B7.IsEnabled = True
        TB_TFT_B14_B13_B6.IsEnabled = True
        TB_TFT_B13_B12_B5.IsEnabled = True
        TB_TFT_B12_B11_B4.IsEnabled = True
        TB_TFT_B11_B10_B3.IsEnabled = True
        TB_TFT_B10_B9_B2.IsEnabled = True
        TB_TFT_B9_B8_B1.IsEnabled = True
        TB_TFT_B8_B7_B0.IsEnabled = True
        TB_TFT_B6.IsEnabled = True
        TB_TFT_B5.IsEnabled = True
        TB_TFT_B4.IsEnabled = True
        TB_TFT_B3.IsEnabled = True
        TB_TFT_B2.IsEnabled = True
        TB_TFT_B1.IsEnabled = True
        TB_TFT_B0.IsEnabled = True

        ' The padding lines the value up with the other defines. SelectedItem is concatenated with
        ' &, so no selection leaves the line ending right after the padding.
        TftComText = "$define TFT_COM              " & CB_TFT_COM.SelectedItem & vbCrLf

        ' The include list is built only for the ST7796S. An SPI bus name leaves TftIncludeText as
        ' it was, and so does any other controller.
        If CB_TFT_IC.SelectedItem = "ST7796S" Then
            Select Case CB_TFT_COM.SelectedItem
                Case "SPI_SW", "SPI_1", "SPI_2"
                Case Else
                    ' The first line assigns with = and replaces any earlier include text; the
                    ' remaining lines append. The doubled quotes write literal quote marks around
                    ' each path.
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
    ''' Upper half-word bus: the five control pins, an LB select pin in the first data slot, then
    ''' B15..B8. That makes 14 enabled text boxes; the slots B6..B0 are neither relabeled nor
    ''' enabled here.
    ''' </summary>
    Public Sub SetPAR_HSW()
        ResetTftCom()
        LB_TFT_B11_B10_B3.IsEnabled = True
        LB_TFT_B11_B10_B3.Visibility = Windows.Visibility.Visible
        LB_TFT_RST.Content = "TFT-RST"
        LB_TFT_CS.Content = "TFT-CS"
        LB_TFT_DC.Content = "TFT-DC"
        LB_TFT_MOSI_WR.Content = "TFT-WR"
        LB_TFT_MISO_RD.Content = "TFT-RD"
        ' In this mode the SCLK_HB_LB_B15 slot becomes the LB select pin, so every data label
        ' moves one slot down compared with SetPAR_FSW.
        LB_TFT_SCLK_HB_LB_B15.Content = "TFT-LB"
        LB_TFT_LB_B15_B14_B7.Content = "TFT-B15"
        LB_TFT_B14_B13_B6.Content = "TFT-B14"
        LB_TFT_B13_B12_B5.Content = "TFT-B13"
        LB_TFT_B12_B11_B4.Content = "TFT-B12"
        LB_TFT_B11_B10_B3.Content = "TFT-B11"
        LB_TFT_B10_B9_B2.Content = "TFT-B10"
        LB_TFT_B9_B8_B1.Content = "TFT-B9"
        LB_TFT_B8_B7_B0.Content = "TFT-B8"

        TB_TFT_RST.IsEnabled = True
        TB_TFT_CS.IsEnabled = True
        TB_TFT_DC.IsEnabled = True
        TB_TFT_MOSI_WR.IsEnabled = True
        TB_TFT_MISO_RD.IsEnabled = True
        TB_TFT_SCLK_HB_LB_B15.IsEnabled = True
        TB_TFT_LB_B15_B14_B7.IsEnabled = True
        TB_TFT_B14_B13_B6.IsEnabled = True
        TB_TFT_B13_B12_B5.IsEnabled = True
        TB_TFT_B12_B11_B4.IsEnabled = True
        TB_TFT_B11_B10_B3.IsEnabled = True
        TB_TFT_B10_B9_B2.IsEnabled = True
        TB_TFT_B9_B8_B1.IsEnabled = True
        TB_TFT_B8_B7_B0.IsEnabled = True

        TftComText = "$define TFT_COM              " & CB_TFT_COM.SelectedItem & vbCrLf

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
    ''' Lower half-word bus: the same 14 slots as SetPAR_HSW, with an HB select pin in the first
    ''' data slot and B7..B0 after it.
    ''' </summary>
    Public Sub SetPAR_LSW()
        ResetTftCom()
        LB_TFT_B11_B10_B3.IsEnabled = True
        LB_TFT_B11_B10_B3.Visibility = Windows.Visibility.Visible
        LB_TFT_RST.Content = "TFT-RST"
        LB_TFT_CS.Content = "TFT-CS"
        LB_TFT_DC.Content = "TFT-DC"
        LB_TFT_MOSI_WR.Content = "TFT-WR"
        LB_TFT_MISO_RD.Content = "TFT-RD"
        LB_TFT_SCLK_HB_LB_B15.Content = "TFT-HB"
        LB_TFT_LB_B15_B14_B7.Content = "TFT-B7"
        LB_TFT_B14_B13_B6.Content = "TFT-B6"
        LB_TFT_B13_B12_B5.Content = "TFT-B5"
        LB_TFT_B12_B11_B4.Content = "TFT-B4"
        LB_TFT_B11_B10_B3.Content = "TFT-B3"
        LB_TFT_B10_B9_B2.Content = "TFT-B2"
        LB_TFT_B9_B8_B1.Content = "TFT-B1"
        LB_TFT_B8_B7_B0.Content = "TFT-B0"

        TB_TFT_RST.IsEnabled = True
        TB_TFT_CS.IsEnabled = True
        TB_TFT_DC.IsEnabled = True
        TB_TFT_MOSI_WR.IsEnabled = True
        TB_TFT_MISO_RD.IsEnabled = True
        TB_TFT_SCLK_HB_LB_B15.IsEnabled = True
        TB_TFT_LB_B15_B14_B7.IsEnabled = True
        TB_TFT_B14_B13_B6.IsEnabled = True
        TB_TFT_B13_B12_B5.IsEnabled = True
        TB_TFT_B12_B11_B4.IsEnabled = True
        TB_TFT_B11_B10_B3.IsEnabled = True
        TB_TFT_B10_B9_B2.IsEnabled = True
        TB_TFT_B9_B8_B1.IsEnabled = True
        TB_TFT_B8_B7_B0.IsEnabled = True

        TftComText = "$define TFT_COM              " & CB_TFT_COM.SelectedItem & vbCrLf

        ' The same seven-file include list as the other two parallel modes.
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
    ''' Rebuilds every screen, MCU, touch, SD card and memory fragment from the current control
    ''' state in one pass. The sprite handler and the output refresh run last, after all fragments
    ''' are set.
    ''' </summary>
    Public Sub TftScreenUpdate()
        ' Index 0 writes 0 and any other selection writes 1.
        If CB_Pixel_Check.SelectedIndex = 0 Then
            TftPixelCheckText = "$define TftPixelCheck        0" & vbCrLf
        Else
            TftPixelCheckText = "$define TftPixelCheck        1" & vbCrLf
        End If

        ' The trimmed box text is copied as it is, with no check. An empty box gives a define with
        ' no value, for example "$define TftScreenWidth       " followed by the line break.
        TB_TFT_Width_Text = "$define TftScreenWidth       " & TB_TFT_Width.Text.Trim & vbCrLf
        TB_TFT_Height_Text = "$define TftScreenHeight      " & TB_TFT_Height.Text.Trim & vbCrLf
        TB_Width_Offset_Text = "$define TftWidthOffset       " & TB_Width_Offset.Text.Trim & vbCrLf
        TB_Height_Offset_Text = "$define TftHeightOffset      " & TB_Height_Offset.Text.Trim & vbCrLf

        If CB_MCU.SelectedIndex = 0 Then
            MCUText = "'================ MCU =======================" & vbCrLf
            MCUText &= "$define McuType              0" & vbCrLf
        Else
            MCUText = "'================ MCU =======================" & vbCrLf
            MCUText &= "$define McuType              1" & vbCrLf
        End If

        ' Index 0 writes TOUCH_IC 0 and no includes. Any other index writes the selected item's
        ' text as the value and adds the two touch includes. TouchComText is not touched here.
        If CB_Touch_IC.SelectedIndex = 0 Then
            TouchICText = "'================ TFT TOUCH =================" & vbCrLf
            TouchICText &= "$define TOUCH_IC             0" & vbCrLf
            TouchIncludeText = ""
        Else
            TouchICText = "'================ TFT TOUCH =================" & vbCrLf
            TouchICText &= "$define TOUCH_IC             " & CB_Touch_IC.SelectedItem & vbCrLf
            TouchIncludeText = "Include                      ""TftLib\Touch\Touch.inc""" & vbCrLf
            TouchIncludeText &= "Include                      ""TftLib\Touch\XPT2046.inc""" & vbCrLf
        End If

        If CB_SD_Card.SelectedIndex = 0 Then
            SdCardText = "'================ SD CARD ===================" & vbCrLf
            SdCardText &= "$define SDCardUsed           0" & vbCrLf
        Else
            SdCardText = "'================ SD CARD ===================" & vbCrLf
            SdCardText &= "$define SDCardUsed           1" & vbCrLf
        End If

        ' Index 0 gives MemoryType 0 and the item "FLASH" gives 2. Any other selection leaves
        ' CB_MEM_Text as it was.
        If CB_MEM_MAIN.SelectedIndex = 0 Then
            CB_MEM_Text = "'================ MEMORY ====================" & vbCrLf
            CB_MEM_Text &= "$define MemoryType           0" & vbCrLf
        ElseIf CB_MEM_MAIN.SelectedItem = "FLASH" Then
            CB_MEM_Text = "'================ MEMORY ====================" & vbCrLf
            CB_MEM_Text &= "$define MemoryType           2" & vbCrLf
        End If

        HandleSpriteSelectionChange()
        UpdateTextBoxOutputText()
    End Sub

    Private Sub CB_MCU_DropDownClosed(sender As Object, e As EventArgs) Handles CB_MCU.DropDownClosed

    End Sub

    ''' <summary>
    ''' Delegates to a public method so the same logic can also run without a selection event.
    ''' </summary>
    Private Sub CB_MCU_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs) Handles CB_MCU.SelectionChanged
        CB_MCU_SelectionHandle()
    End Sub

    ''' <summary>
    ''' Rewrites MCUText. For the four listed controllers it also edits the TFT bus list; for any
    ''' other controller only the MCU define changes.
    ''' </summary>
    Public Sub CB_MCU_SelectionHandle()


        ' With MCU index 0 the PAR_16b bus is not offered. PAR_16b and PAR_2x8b are found by
        ' value, since the bus lists of these chips differ in length and order.
        If CB_MCU.SelectedIndex = 0 Then
            MCUText = "'================ MCU =======================" & vbCrLf
            MCUText &= "$define McuType              0" & vbCrLf

            Select Case CB_TFT_IC.SelectedItem
                Case "ILI9225B", "ILI9486", "NT35510", "ST7796S"
                    ' Checking for PAR_16b first makes repeated calls harmless.
                    If CB_TFT_COM.Items.Contains("PAR_16b") Then
                        ' Example: MCU index 0, controller ILI9486, bus PAR_16b. The bus is reset
                        ' and switched to PAR_2x8b, its layout is applied, TftComText is set to
                        ' PAR_2x8b, and only then is PAR_16b removed. Moving the selection first
                        ' keeps the item being removed from being the selected one.
                        If CB_TFT_COM.SelectedItem = "PAR_16b" Then
                            ResetTftCom()
                            CB_TFT_COM.SelectedItem = "PAR_2x8b"
                            ' Reset the text box content control this way.
                            SetPAR_2x8b()
                            ' Written again after SetPAR_2x8b so that the define names the new
                            ' selection, PAR_2x8b.
                            TftComText = "$define TFT_COM              " & CB_TFT_COM.SelectedItem & vbCrLf
                        End If
                        CB_TFT_COM.Items.Remove("PAR_16b")
                    End If

            End Select
        Else
            MCUText = "'================ MCU =======================" & vbCrLf
            MCUText &= "$define McuType              1" & vbCrLf

            Select Case CB_TFT_IC.SelectedItem
                Case "ILI9225B", "ILI9486", "NT35510", "ST7796S"
                    ' The Contains check keeps repeated calls from adding a second PAR_16b.
                    Select Case CB_TFT_COM.SelectedItem
                        ' PAR_16b is added back only while a parallel bus is selected. With an SPI
                        ' bus selected the list stays without it until a later call.
                        Case "PAR_FSW", "PAR_HSW", "PAR_LSW", "PAR_2x8b"
                            If Not CB_TFT_COM.Items.Contains("PAR_16b") Then
                                ' Add appends the item, which puts it back at the end of the list.
                                CB_TFT_COM.Items.Add("PAR_16b")
                            End If
                    End Select
            End Select
        End If
        ' Runs in both branches and for every controller, so MCUText always reaches the output.
        UpdateTextBoxOutputText()
    End Sub

    Private Sub CB_Touch_IC_DropDownClosed(sender As Object, e As EventArgs) Handles CB_Touch_IC.DropDownClosed

    End Sub

    Private Sub CB_Touch_IC_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs) Handles CB_Touch_IC.SelectionChanged
        CB_Touch_IC_SelectionHandle()
    End Sub
    ''' <summary>
    ''' NOT_USED is matched by value here, while TftScreenUpdate tests the touch chip by index 0.
    ''' </summary>
    Public Sub CB_Touch_IC_SelectionHandle()


        If CB_Touch_IC.SelectedItem = "NOT_USED" Then
            ' ResetTouchCom clears the touch bus list first, so its SelectedIndex is -1. The pin
            ' handlers then skip when their boxes are emptied.
            ResetTouchCom()
            TouchICText = "'================ TFT TOUCH =================" & vbCrLf
            TouchICText &= "$define TOUCH_IC             0" & vbCrLf
            TouchComText = ""
            TouchIncludeText = ""
            UpdateTextBoxOutputText()
            Return
        Else
            TouchICText = "'================ TFT TOUCH =================" & vbCrLf
            TouchICText &= "$define TOUCH_IC             " & CB_Touch_IC.SelectedItem & vbCrLf
            TouchIncludeText = "Include                      ""TftLib\Touch\Touch.inc""" & vbCrLf
            TouchIncludeText &= "Include                      ""TftLib\Touch\XPT2046.inc""" & vbCrLf
            ' The list is rebuilt with SPI_SW as its single entry and selected at once. From this
            ' point the pin TextChanged handlers pass their guard.
            CB_Touch_COM.Items.Clear()
            CB_Touch_COM.Items.Add("SPI_SW")
            CB_Touch_COM.SelectedIndex = 0
            TouchComText = "$define TOUCH_COM            " & CB_Touch_COM.SelectedItem & vbCrLf
            TB_T_CS.IsEnabled = True
            TB_T_IRQ.IsEnabled = True
            TB_T_MOSI.IsEnabled = True
            TB_T_MISO.IsEnabled = True
            TB_T_SCLK.IsEnabled = True
            TB_T_Z_Threshold.IsEnabled = True
            TB_T_Average_Points.IsEnabled = True
            TB_T_Median_Distance.IsEnabled = True
            ' Because the bus list now has a selection, these assignments can fire the pin
            ' handlers, which would write defines with empty values. The fragments are therefore
            ' set back to empty below, after the boxes.
            TB_T_CS.Text = "" ' Clear this so that there is no error on the chip select index.
            TB_T_IRQ.Text = ""
            TB_T_MOSI.Text = ""
            TB_T_MISO.Text = ""
            TB_T_SCLK.Text = ""
            ' These defaults fire their handlers, which are gated on the touch chip index. The
            ' fragments are then set explicitly to the same values, so they match the boxes either
            ' way.
            TB_T_Z_Threshold.Text = "500"
            TB_T_Average_Points.Text = "2"
            TB_T_Median_Distance.Text = "8"
            TB_T_CS_Text = ""
            TB_T_IRQ_Text = ""
            TB_T_MOSI_Text = ""
            TB_T_MISO_Text = ""
            TB_T_SCLK_Text = ""
            TB_T_Z_Threshold_Text = "$define Z_Threshold          500" & vbCrLf
            TB_T_Average_Points_Text = "$define TouchAveragePoints   2" & vbCrLf
            TB_T_Median_Distance_Text = "$define TouchMedianDistance  8" & vbCrLf
            UpdateTextBoxOutputText()

        End If
    End Sub

    ''' <summary>
    ''' Writes only while a touch bus is selected, so clearing the boxes during a reset writes
    ''' nothing. Example: " pb1 " becomes "$define T_CS                 PB1".
    ''' </summary>
    Private Sub TB_T_CS_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TB_T_CS.TextChanged
        If CB_Touch_COM.SelectedIndex > -1 Then
            TB_T_CS_Text = "$define T_CS                 " & TB_T_CS.Text.Trim.ToUpper & vbCrLf
            UpdateTextBoxOutputText()
        End If

    End Sub

    Private Sub TB_T_IRQ_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TB_T_IRQ.TextChanged
        If CB_Touch_COM.SelectedIndex > -1 Then
            TB_T_IRQ_Text = "$define T_IRQ                " & TB_T_IRQ.Text.Trim.ToUpper & vbCrLf
            UpdateTextBoxOutputText()
        End If

    End Sub

    ''' <summary>
    ''' Writes two defines, the second with a leading underscore on both name and value. Example:
    ''' "pb3" gives T_MOSI PB3 and _T_MOSI _PB3.
    ''' </summary>
    Private Sub TB_T_MOSI_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TB_T_MOSI.TextChanged

        If CB_Touch_COM.SelectedIndex > -1 Then
            TB_T_MOSI_Text = "$define T_MOSI               " & TB_T_MOSI.Text.Trim.ToUpper & vbCrLf
            TB_T_MOSI_Text &= "$define _T_MOSI              _" & TB_T_MOSI.Text.Trim.ToUpper & vbCrLf
            UpdateTextBoxOutputText()
        End If
    End Sub

    ''' <summary>
    ''' Same two-define pattern as MOSI.
    ''' </summary>
    Private Sub TB_T_MISO_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TB_T_MISO.TextChanged

        If CB_Touch_COM.SelectedIndex > -1 Then
            TB_T_MISO_Text = "$define T_MISO               " & TB_T_MISO.Text.Trim.ToUpper & vbCrLf
            TB_T_MISO_Text &= "$define _T_MISO              _" & TB_T_MISO.Text.Trim.ToUpper & vbCrLf
            UpdateTextBoxOutputText()
        End If

    End Sub

    ''' <summary>
    ''' Same two-define pattern as MOSI.
    ''' </summary>
    Private Sub TB_T_SCLK_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TB_T_SCLK.TextChanged
        If CB_Touch_COM.SelectedIndex > -1 Then
            TB_T_SCLK_Text = "$define T_SCLK               " & TB_T_SCLK.Text.Trim.ToUpper & vbCrLf
            TB_T_SCLK_Text &= "$define _T_SCLK              _" & TB_T_SCLK.Text.Trim.ToUpper & vbCrLf
            UpdateTextBoxOutputText()
        End If
    End Sub

    ''' <summary>
    ''' Gated on the touch chip index rather than the bus list. Any index above 0 writes, and
    ''' ToUpper leaves digits unchanged.
    ''' </summary>
    Private Sub TB_T_Z_Threshold_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TB_T_Z_Threshold.TextChanged
        If CB_Touch_IC.SelectedIndex > 0 Then
            TB_T_Z_Threshold_Text = "$define Z_Threshold          " & TB_T_Z_Threshold.Text.Trim.ToUpper & vbCrLf
            UpdateTextBoxOutputText()
        End If
    End Sub
    Private Sub TB_T_Average_Points_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TB_T_Average_Points.TextChanged
        If CB_Touch_IC.SelectedIndex > 0 Then
            TB_T_Average_Points_Text = "$define TouchAveragePoints   " & TB_T_Average_Points.Text.Trim.ToUpper & vbCrLf
            UpdateTextBoxOutputText()
        End If
    End Sub
    Private Sub TB_T_Median_Distance_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TB_T_Median_Distance.TextChanged
        If CB_Touch_IC.SelectedIndex > 0 Then
            TB_T_Median_Distance_Text = "$define TouchMedianDistance  " & TB_T_Median_Distance.Text.Trim.ToUpper & vbCrLf
            UpdateTextBoxOutputText()
        End If
    End Sub


    ''' <summary>
    ''' Clears the bus list before the boxes, so the pin handlers see SelectedIndex -1 and skip. The
    ''' fragments are blanked at the end in any case. TouchComText and TouchIncludeText are left for
    ''' the caller to set.
    ''' </summary>
    Public Sub ResetTouchCom()
        CB_Touch_COM.Items.Clear()
        TB_T_CS.Text = ""
        TB_T_IRQ.Text = ""
        TB_T_MOSI.Text = ""
        TB_T_MISO.Text = ""
        TB_T_SCLK.Text = ""
        TB_T_Z_Threshold.Text = ""
        TB_T_Average_Points.Text = ""
        TB_T_Median_Distance.Text = ""
        ' Disabled only after being cleared, so no stale value stays in a box that cannot be
        ' edited.
        TB_T_CS.IsEnabled = False
        TB_T_IRQ.IsEnabled = False
        TB_T_MOSI.IsEnabled = False
        TB_T_MISO.IsEnabled = False
        TB_T_SCLK.IsEnabled = False
        TB_T_Z_Threshold.IsEnabled = False
        TB_T_Average_Points.IsEnabled = False
        TB_T_Median_Distance.IsEnabled = False
        TouchICText = ""
        TB_T_CS_Text = ""
        TB_T_IRQ_Text = ""
        TB_T_MOSI_Text = ""
        TB_T_MISO_Text = ""
        TB_T_SCLK_Text = ""
        TB_T_Z_Threshold_Text = ""
        TB_T_Average_Points_Text = ""
        TB_T_Median_Distance_Text = ""

    End Sub

    Private Sub CB_SD_Card_DropDownClosed(sender As Object, e As EventArgs) Handles CB_SD_Card.DropDownClosed

    End Sub

    ''' <summary>
    ''' Delegates to a public method so the same logic can also run without a selection event.
    ''' </summary>
    Private Sub CB_SD_Card_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs) Handles CB_SD_Card.SelectionChanged
        CB_SD_Card_SelectionHandle()
    End Sub

End Class
