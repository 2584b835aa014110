' Builds a configuration listing of "$define" and "Include" lines for a TFT display library from
' the choices made in the window's controls. Each handler here stores its own text fragment in a
' field, and most then call UpdateTextBoxOutputText, which joins every fragment into TB_Output in
' a fixed order. Picking a TFT IC sets TftUsed and hands off to a setter for that chip. Picking
' NOT_USED instead empties the TFT fragments and resets the font, sprite and device includes that
' depend on it. The bus choice shows or hides pin boxes, relabels them, and for SPI writes the
' slow and fast command strings. Fragments keep their last value between calls, so a section drops
' out of the output only when its fields are set back to "".
Imports System.Windows.Controls
Imports System.Windows.Media
Imports TFT_Defines.sdc
Imports TFT_Defines.mem
Imports TFT_Defines.Fonts

Partial Public Class MainWindow
    Inherits System.Windows.Window

    ''' <summary>
    ''' Rebuilds the whole text from scratch on every call, starting from MCUText. The order of the
    ''' output therefore follows this sequence, not the order in which the user edited things. Any
    ''' fragment holding "" adds nothing, which is how an unused section disappears.
    ''' </summary>
    Public Sub UpdateTextBoxOutputText()
        'in main window
        TextBoxOutputText = MCUText

        'TFT
        'TFT IC
        TextBoxOutputText += TftICText
        ' Size and offset fragments are filled by the TextChanged handlers further down and
        ' emptied by the NOT_USED case of the IC selection.
        TextBoxOutputText += TB_TFT_Width_Text
        TextBoxOutputText += TB_TFT_Height_Text
        TextBoxOutputText += TB_Width_Offset_Text
        TextBoxOutputText += TB_Height_Offset_Text
        TextBoxOutputText += TftPixelCheckText
        TextBoxOutputText += TftComText
        ' The SPI slow and fast command strings come before the pin lines. They are filled only
        ' for SPI_1 or SPI_2 and emptied for SPI_SW in CB_TFT_COM_SelectionHandle.
        TextBoxOutputText += TB_TFT_B11_B10_B3_SPI_SLOW_Text
        TextBoxOutputText += TB_TFT_B4_SPI_FAST_Text
        TextBoxOutputText += TB_TFT_RST_Text
        TextBoxOutputText += TB_TFT_CS_Text
        TextBoxOutputText += TB_TFT_DC_Text
        TextBoxOutputText += TB_TFT_MOSI_WR_Text
        TextBoxOutputText += TB_TFT_MISO_RD_Text
        ' Several of these boxes carry different pins depending on the bus. For SPI the COM
        ' handler relabels one of them TFT-SCLK and hides the rest of the data-bit boxes.
        TextBoxOutputText += TB_TFT_SCLK_HB_LB_B15_Text
        TextBoxOutputText += TB_TFT_LB_B15_B14_B7_Text
        TextBoxOutputText += TB_TFT_B14_B13_B6_Text
        TextBoxOutputText += TB_TFT_B13_B12_B5_Text
        TextBoxOutputText += TB_TFT_B12_B11_B4_Text
        TextBoxOutputText += TB_TFT_B11_B10_B3_Text
        TextBoxOutputText += TB_TFT_B10_B9_B2_Text
        TextBoxOutputText += TB_TFT_B9_B8_B1_Text
        TextBoxOutputText += TB_TFT_B8_B7_B0_Text
        TextBoxOutputText += TB_TFT_B6_Text
        TextBoxOutputText += TB_TFT_B5_Text
        TextBoxOutputText += TB_TFT_B4_Text
        TextBoxOutputText += TB_TFT_B3_Text
        TextBoxOutputText += TB_TFT_B2_Text
        TextBoxOutputText += TB_TFT_B1_Text
        TextBoxOutputText += TB_TFT_B0_Text
        TextBoxOutputText += MainIncludeText
        TextBoxOutputText += TftIncludeText

        'SD CARD
        TextBoxOutputText += SdCardText
        TextBoxOutputText += CB_SD_FAT_Text
        TextBoxOutputText += CB_SD_COM_Text
        TextBoxOutputText += TB_SD_CS_Text
        TextBoxOutputText += TB_SD_MOSI_Text
        TextBoxOutputText += TB_SD_MISO_Text
        TextBoxOutputText += TB_SD_SCLK_Text
        TextBoxOutputText += SdCardIncludeText
        TextBoxOutputText += SdCardFatRawIncludeText
        TextBoxOutputText += SdCardDeviceIncludeText

        'MEMORY
        TextBoxOutputText += CB_MEM_Text
        TextBoxOutputText += TB_MEM_Page_Size_Text
        TextBoxOutputText += TB_MEM_Sector_Size_Text
        TextBoxOutputText += TB_MEM_Sector_Count_Text
        TextBoxOutputText += TB_MEM_File_Count_Text
        TextBoxOutputText += TB_MEM_Write_Delay_Text
        TextBoxOutputText += CB_MEM_COM_Text
        TextBoxOutputText += TB_MEM_CS_Text
        TextBoxOutputText += TB_MEM_MOSI_Text
        TextBoxOutputText += TB_MEM_MISO_Text
        TextBoxOutputText += TB_MEM_SCLK_Text
        TextBoxOutputText += MemoryIncludeText
        TextBoxOutputText += MemoryDeviceIncludeText

        'TOUCH
        TextBoxOutputText += TouchICText
        TextBoxOutputText += TB_T_Z_Threshold_Text
        TextBoxOutputText += TB_T_Average_Points_Text
        TextBoxOutputText += TB_T_Median_Distance_Text
        TextBoxOutputText += TouchComText
        TextBoxOutputText += TB_T_CS_Text
        TextBoxOutputText += TB_T_IRQ_Text
        TextBoxOutputText += TB_T_MOSI_Text
        TextBoxOutputText += TB_T_MISO_Text
        TextBoxOutputText += TB_T_SCLK_Text
        TextBoxOutputText += TouchIncludeText

        'SPRITES
        TextBoxOutputText += CB_Sprites_Text
        ' Runs after the sprite header and before the buffer fragments are appended. Any change it
        ' makes to those fragments therefore shows up in this same pass.
        CheckSpriteBuffer()
        TextBoxOutputText += TB_Sprites_BufferSize_Text
        TextBoxOutputText += TB_Sprites_BufferNumber_Text
        TextBoxOutputText += SpritesSystemInclude

        'FONTS
        If SndFontUsed = 0 Then
            ResetFontSnd()
            Array.Clear(SndFontFileNameArray, 0, SndFontFileNameArray.Length)
        End If
        If BdfFontUsed = 0 Then
            ResetFontBdf()
            Array.Clear(BdfFontFileNameArray, 0, BdfFontFileNameArray.Length)
        End If
        'SND
        TextBoxOutputText += CB_Font_SND_Text
        ' Entries are joined with no separator, so each file name entry needs its own trailing
        ' line break to appear on a separate line.
        TextBoxOutputText += String.Join("", SndFontFileNameArray)
        TextBoxOutputText += CB_Font_Smooth_Text
        TextBoxOutputText += TB_Font_H_Space_Text
        TextBoxOutputText += TB_Font_V_Space_Text
        TextBoxOutputText += FontSndSystemIncludeText
        'BDF
        TextBoxOutputText += CB_Font_BDF_Text
        TextBoxOutputText += String.Join("", BdfFontFileNameArray)
        TextBoxOutputText += FontBdfSystemIncludeText


        ' The visible text box is written only here, after every fragment has been assembled.
        TB_Output.Text = TextBoxOutputText

    End Sub

    '======== TFT IC SELECTION================================================
    Private Sub CB_TFT_IC_DropDownClosed(sender As Object, e As EventArgs) Handles CB_TFT_IC.DropDownClosed

    End Sub

    ''' <summary>
    ''' The event only forwards the call, and the logic sits in a Public method so other code can
    ''' rerun the IC selection without a selection event.
    ''' </summary>
    Private Sub CB_TFT_IC_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles CB_TFT_IC.SelectionChanged
        CB_TFT_IC_SelectionHandle()
    End Sub

    Public Sub CB_TFT_IC_SelectionHandle()
        ' SelectedIndex is -1 when nothing is selected, for example after the items are cleared;
        ' in that case no state or output changes.
        If (CB_TFT_IC.SelectedIndex > -1) Then
            'any selection but NOT_USED add Include Files for TFT
            If (CB_TFT_IC.SelectedItem <> "NOT_USED") Then
                TftUsed = 1
                HandleSpriteSelectionChange() 'sprite use TFT params, Throghput need to be in MainWindow only
            Else
                TftUsed = 0
            End If
            ' Item text must match these case labels exactly. A name with no label runs no setter,
            ' and only the flag and font steps below apply to it.
            Select Case CB_TFT_IC.SelectedItem
                '  "GC9A01", "GC9D01", "GC9107", "GC9307", "GC9203", "ILI9225", "ILI9225B",
                '  "ILI9341", "ILI9342", "ILI9486", "ILI9488", "JD9853", "NV3007", "NV3023B", "NV3030B",
                '  "NT35510", "ST7735", "ST7735S", "ST7789", "ST7789V", "ST7796S"
                Case "NOT_USED"
                    ' Empties every TFT fragment and the bus list. Because CB_TFT_COM has no items
                    ' afterwards, a bus must be chosen again after another chip is picked.
                    TftICText = ""
                    TftIncludeText = ""
                    ResetTftCom()
                    CB_TFT_COM.Items.Clear()
                    TftPixelCheckText = ""
                    TB_TFT_Width_Text = ""
                    TB_TFT_Height_Text = ""
                    TB_Width_Offset_Text = ""
                    TB_Height_Offset_Text = ""
                    ' The memory device include is emptied only while a memory chip is selected,
                    ' and the SD device include only when SD index 1 is chosen. Those includes
                    ' depend on the display.
                    If CB_MEM_MAIN.SelectedItem <> "NOT_USED" Then MemoryDeviceIncludeText = ""
                    If CB_SD_Card.SelectedIndex = 1 Then SdCardDeviceIncludeText = "" 'disable dipendency
                    ' Changing SelectedIndex raises the combo box's SelectionChanged event when
                    ' the index actually changes. The explicit reset calls that follow clear the
                    ' state even when the index was already 0.
                    CB_Font_SND.SelectedIndex = 0
                    ResetFontSnd() 'disable dipendency
                    CB_Font_BDF.SelectedIndex = 0
                    ResetFontBdf() 'disable dipendency
                    CB_Sprites.SelectedIndex = 0
                    HandleSpriteSelectionChange() 'disable dipendency


                    UpdateTextBoxOutputText()
                Case "GC9A01"
                    SetGC9A01()
                Case "GC9D01"
                    SetGC9D01()
                Case "GC9107"
                    SetGC9107()
                Case "GC9307"
                    SetGC9307()
                Case "GC9203"
                    SetGC9203()
                Case "ILI9225"
                    SetILI9225()
                Case "ILI9225B"
                    SetILI9225B()
                Case "ILI9341"
                    SetILI9341()
                Case "ILI9342"
                    SetILI9342()
                Case "ILI9486"
                    SetILI9486()
                Case "ILI9488"
                    SetILI9488()
                Case "JD9853"
                    SetJD9853()
                Case "NV3007"
                    SetNV3007()
                Case "NV3023B"
                    SetNV3023B()
                Case "NV3030B"
                    SetNV3030B()
                Case "NT35510"
                    SetNT35510()
                Case "ST7735"
                    SetST7735()
                Case "ST7735S"
                    SetST7735S()
                Case "ST7789"
                    SetST7789()
                Case "ST7789V"
                    SetST7789V()
                Case "ST7796S"
                    SetST7796S()
            End Select
            'for each chip that have a font set include only if Font are used
            If SndFontUsed > 0 And CB_TFT_IC.SelectedIndex > 0 Then SetSndFontSystemIncludeIcSpecific()
            If BdfFontUsed > 0 And CB_TFT_IC.SelectedIndex > 0 Then SetBdfFontSystemIncludeIcSpecific()
            ' Rebuilds the output again after the chip setter and font includes have updated their
            ' fragments.
            UpdateTextBoxOutputText()
        End If
    End Sub

    Private Sub CB_Pixel_Check_DropDownClosed(sender As Object, e As EventArgs) Handles CB_Pixel_Check.DropDownClosed

    End Sub

    Private Sub CB_Pixel_Check_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles CB_Pixel_Check.SelectionChanged
        CB_Pixel_Check_SelectionHandle()
    End Sub

    ''' <summary>
    ''' Acts only when an IC after the first item is chosen. Pixel check index 0 writes 0 and any
    ''' other index writes 1.
    ''' </summary>
    Public Sub CB_Pixel_Check_SelectionHandle()
        If (CB_TFT_IC.SelectedIndex > 0) Then
            If (CB_Pixel_Check.SelectedIndex = 0) Then
                TftPixelCheckText = "$define TftPixelCheck        0" & vbNewLine
            Else
                TftPixelCheckText = "$define TftPixelCheck        1" & vbNewLine
            End If
            If CB_TFT_IC.SelectedIndex > -1 Then
                UpdateTextBoxOutputText()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Text is only trimmed, not checked, so " 240 " becomes "$define TftScreenWidth       240".
    ''' The spaces after each name line the values up in one column with the other defines.
    ''' </summary>
    Private Sub TB_TFT_Width_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TB_TFT_Width.TextChanged
        If (CB_TFT_IC.SelectedIndex > -1) Then
            TB_TFT_Width_Text = "$define TftScreenWidth       " & TB_TFT_Width.Text.Trim & vbNewLine
            UpdateTextBoxOutputText()
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as the width handler. Nothing is stored while no IC is selected, so edits made
    ''' then are not saved until the next change to this box.
    ''' </summary>
    Private Sub TB_TFT_Height_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TB_TFT_Height.TextChanged
        If (CB_TFT_IC.SelectedIndex > -1) Then
            TB_TFT_Height_Text = "$define TftScreenHeight      " & TB_TFT_Height.Text.Trim & vbNewLine
            UpdateTextBoxOutputText()
        End If
    End Sub

    ''' <summary>
    ''' Offset text is passed through trimmed, exactly as typed, the same way as the screen size.
    ''' </summary>
    Private Sub TB_Width_Offset_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TB_Width_Offset.TextChanged
        If (CB_TFT_IC.SelectedIndex > -1) Then
            TB_Width_Offset_Text = "$define TftWidthOffset       " & TB_Width_Offset.Text.Trim & vbNewLine
            UpdateTextBoxOutputText()
        End If
    End Sub

    Private Sub TB_Height_Offset_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TB_Height_Offset.TextChanged
        If (CB_TFT_IC.SelectedIndex > -1) Then
            TB_Height_Offset_Text = "$define TftHeightOffset      " & TB_Height_Offset.Text.Trim & vbNewLine
            UpdateTextBoxOutputText()
        End If
    End Sub

    Private Sub CB_TFT_COM_DropDownClosed(sender As Object, e As EventArgs) Handles CB_TFT_COM.DropDownClosed

    End Sub

    ''' <summary>
    ''' Forwards to the Public handle so the bus logic can also be run from code.
    ''' </summary>
    Private Sub CB_TFT_COM_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles CB_TFT_COM.SelectionChanged
        CB_TFT_COM_SelectionHandle()
    End Sub

    ''' <summary>
    ''' Applies the bus choice in three steps: box layout, the SPI command strings, and then
    ''' chip-specific work for the chips that need it. It ends by always rebuilding the output, even
    ''' when no IC is selected.
    ''' </summary>
    Public Sub CB_TFT_COM_SelectionHandle()
        ' ST7796S resets its pins before the layout and speed strings below are set, so the reset
        ' doesn't undo them.
        If CB_TFT_IC.SelectedItem = "ST7796S" Then ResetTftCom()

        ' For the three SPI choices, the parallel data-bit boxes are hidden and two boxes are
        ' widened to 300 and relabelled to hold command strings.
        If (CB_TFT_COM.SelectedItem = "SPI_1" Or CB_TFT_COM.SelectedItem = "SPI_2" Or CB_TFT_COM.SelectedItem = "SPI_SW") Then
            TB_TFT_LB_B15_B14_B7.Visibility = Windows.Visibility.Hidden
            TB_TFT_B14_B13_B6.Visibility = Windows.Visibility.Hidden
            TB_TFT_B13_B12_B5.Visibility = Windows.Visibility.Hidden
            TB_TFT_B12_B11_B4.Visibility = Windows.Visibility.Hidden
            TB_TFT_B10_B9_B2.Visibility = Windows.Visibility.Hidden
            TB_TFT_B9_B8_B1.Visibility = Windows.Visibility.Hidden
            TB_TFT_B8_B7_B0.Visibility = Windows.Visibility.Hidden
            TB_TFT_B6.Visibility = Windows.Visibility.Hidden
            TB_TFT_B5.Visibility = Windows.Visibility.Hidden
            TB_TFT_B3.Visibility = Windows.Visibility.Hidden
            TB_TFT_B2.Visibility = Windows.Visibility.Hidden
            TB_TFT_B1.Visibility = Windows.Visibility.Hidden
            TB_TFT_B0.Visibility = Windows.Visibility.Hidden

            LB_TFT_B11_B10_B3.Width = 300
            LB_TFT_B11_B10_B3.Content = "TFT COM Slow Command String"
            TB_TFT_B11_B10_B3.Width = 300
            LB_TFT_B4.Width = 300
            LB_TFT_B4.Content = "TFT COM Fast Command String"
            TB_TFT_B4.Width = 300
        Else
            TB_TFT_LB_B15_B14_B7.Visibility = Windows.Visibility.Visible
            TB_TFT_B14_B13_B6.Visibility = Windows.Visibility.Visible
            TB_TFT_B13_B12_B5.Visibility = Windows.Visibility.Visible
            TB_TFT_B12_B11_B4.Visibility = Windows.Visibility.Visible
            TB_TFT_B10_B9_B2.Visibility = Windows.Visibility.Visible
            TB_TFT_B9_B8_B1.Visibility = Windows.Visibility.Visible
            TB_TFT_B8_B7_B0.Visibility = Windows.Visibility.Visible
            TB_TFT_B6.Visibility = Windows.Visibility.Visible
            TB_TFT_B5.Visibility = Windows.Visibility.Visible
            TB_TFT_B3.Visibility = Windows.Visibility.Visible
            TB_TFT_B2.Visibility = Windows.Visibility.Visible
            TB_TFT_B1.Visibility = Windows.Visibility.Visible
            TB_TFT_B0.Visibility = Windows.Visibility.Visible

            LB_TFT_B11_B10_B3.Width = 60
            LB_TFT_B11_B10_B3.Content = ""
            TB_TFT_B11_B10_B3.Width = 60
            LB_TFT_B4.Width = 60
            LB_TFT_B4.Content = ""
            TB_TFT_B4.Width = 60
        End If

        ' For SPI_1 and SPI_2 the boxes' contents are trimmed and uppercased into the defines, so
        ' " fast1 " becomes "FAST1". For parallel buses neither branch runs, so both fragments
        ' keep their previous values.
        If (CB_TFT_COM.SelectedItem = "SPI_1" Or CB_TFT_COM.SelectedItem = "SPI_2") Then
            TB_TFT_B11_B10_B3.IsEnabled = True
            TB_TFT_B4.IsEnabled = True
            TB_TFT_B11_B10_B3_SPI_SLOW_Text = "$define TFT_COM_Slow         " & TB_TFT_B11_B10_B3.Text.Trim.ToUpper & vbNewLine
            TB_TFT_B4_SPI_FAST_Text = "$define TFT_COM_Fast         " & TB_TFT_B4.Text.Trim.ToUpper & vbNewLine
        ElseIf (CB_TFT_COM.SelectedItem = "SPI_SW") Then
            ' Software SPI takes no command strings, so both boxes are emptied and disabled, and
            ' their fragments become "".
            TB_TFT_B11_B10_B3.Text = ""
            TB_TFT_B11_B10_B3.IsEnabled = False
            TB_TFT_B4.Text = ""
            TB_TFT_B4.IsEnabled = False
            TB_TFT_B11_B10_B3_SPI_SLOW_Text = ""
            TB_TFT_B4_SPI_FAST_Text = ""
        End If
        If CB_TFT_IC.SelectedIndex > -1 Then
            Select Case CB_TFT_IC.SelectedItem
                'selection index all except pareallel
                Case "GC9A01", "GC9D01", "GC9107", "GC9307", "GC9203", "ILI9225", "ILI9341", "ILI9342", "ILI9488", "NV3007",
                     "NV3023B", "NV3030B", "ST7735", "ST7735S", "ST7789", "ST7789V", "JD9853"
                    ' Chips listed here only get the TFT_COM define rewritten; none of their pins
                    ' or includes are changed in this method.
                    TftComText = "$define TFT_COM              " & CB_TFT_COM.SelectedItem & vbNewLine
                    'selection index that support only parallel 
                Case "ILI9225B", "ILI9486", "NT35510"
                    ' Parallel-only chips also get their pin layout from the setter that matches
                    ' the chosen parallel mode.
                    TftComText = "$define TFT_COM              " & CB_TFT_COM.SelectedItem & vbNewLine
                    Select Case CB_TFT_COM.SelectedItem
                        Case "PAR_FSW"
                            SetPAR_FSW()
                        Case "PAR_HSW"
                            SetPAR_HSW()
                        Case "PAR_LSW"
                            SetPAR_LSW()
                        Case "PAR_2x8b"
                            SetPAR_2x8b()
                        Case "PAR_16b"
                            SetPAR_16b()
                    End Select
                ' ST7796S accepts both SPI and parallel buses, so its pins and includes are
                ' rebuilt for whichever bus was chosen, after the reset at the top.
                Case "ST7796S"
                    TftComText = "$define TFT_COM              " & CB_TFT_COM.SelectedItem & vbNewLine
                    If CB_TFT_COM.SelectedItem = "SPI_SW" Or CB_TFT_COM.SelectedItem = "SPI_1" Or CB_TFT_COM.SelectedItem = "SPI_2" Then
                        ' Pin labels and states were reset at the top, and are set again for SPI.
                        '<RST> TFT-RST
                        LB_TFT_RST.Content = "TFT-RST"
                        TB_TFT_RST.IsEnabled = True
                        '<CS> TFT-CS
                        LB_TFT_CS.Content = "TFT-CS"
                        TB_TFT_CS.IsEnabled = True
                        '<DC> TFT-DC
                        LB_TFT_DC.Content = "TFT-DC"
                        TB_TFT_DC.IsEnabled = True
                        '<MO/SI> TFT-MOSI
                        LB_TFT_MOSI_WR.Content = "TFT-MOSI"
                        TB_TFT_MOSI_WR.IsEnabled = True
                        '<MI/SO> TFT-MISO
                        LB_TFT_MISO_RD.Content = "TFT-MISO"
                        TB_TFT_MISO_RD.IsEnabled = True
                        TB_TFT_MISO_RD.IsReadOnly = False
                        ' The MISO box is made writable and given a white background again,
                        ' because the reset at the top may have left it read-only.
                        TB_TFT_MISO_RD.Background = Brushes.White
                        '<SCLK> TFT-SCLK
                        LB_TFT_SCLK_HB_LB_B15.Content = "TFT-SCLK"
                        TB_TFT_SCLK_HB_LB_B15.IsEnabled = True

                        ' The first assignment replaces any earlier include list, and the lines
                        ' after it add colours, drivers, the chip driver, system, SPI system and
                        ' shapes, in that order.
                        TftIncludeText = "Include                      ""TftLib\Colors\Colors.inc""" & vbNewLine
                        TftIncludeText += "Include                      ""TftLib\Drivers\Drivers.inc""" & vbNewLine
                        TftIncludeText += "Include                      ""TftLib\Drivers\ST7796S.inc""" & vbNewLine
                        TftIncludeText += "Include                      ""TftLib\System\System.inc""" & vbNewLine
                        TftIncludeText += "Include                      ""TftLib\System\System_SPI_V4.inc""" & vbNewLine
                        TftIncludeText += "Include                      ""TftLib\Shapes\Shapes.inc""" & vbNewLine
                        TftIncludeText += "Include                      ""TftLib\Shapes\Shapes_SPI_V1.inc""" & vbNewLine

                    Else
                        Select Case CB_TFT_COM.SelectedItem
                            Case "PAR_FSW"
                                SetPAR_FSW()
                            Case "PAR_HSW"
                                SetPAR_HSW()
                            Case "PAR_LSW"
                                SetPAR_LSW()
                            Case "PAR_2x8b"
                                SetPAR_2x8b()
                            Case "PAR_16b"
                                SetPAR_16b()
                        End Select
                    End If
                    ' Memory, SD card, sprite and font includes follow the bus as well.
                    SetST7796SBusIncludes()
                    ' Font includes are chip- and bus-specific, so they are chosen again whenever
                    ' the ST7796S bus changes, but only while a font of that kind is in use.
                    If SndFontUsed > 0 Then SetSndFontSystemIncludeIcSpecific()
                    If BdfFontUsed > 0 Then SetBdfFontSystemIncludeIcSpecific()
            End Select
        End If
        UpdateTextBoxOutputText()
    End Sub

End Class
