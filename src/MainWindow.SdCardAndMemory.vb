' Turns the SD card and memory parts of the form into text fragments of $define and Include lines.
' The fragments live in shared MainWindow fields, and UpdateTextBoxOutputText is called after each
' change. Choosing an SD card or FLASH entry refills the dependent combo boxes, enables and clears
' the pin boxes and writes default fragments. It also picks device include files from the selected
' TFT controller and, for ST7796S, from its bus. The per-control handlers then rewrite single
' fragments, but only while the owning main selection is past index 0, and index 0 or NOT_USED
' writes a disabled header and resets the section.
Imports System.IO.Ports
Imports System.Xml.Serialization
Imports System.Windows.Controls.Primitives
Imports System.Windows
Imports System.Windows.Markup




Partial Public Class MainWindow
    Inherits Window

    ''' <summary>
    ''' Runs when the SD card choice changes: index 0 means no card, and any other index enables it.
    ''' The device include is read from CB_TFT_IC and CB_TFT_COM only at the moment this runs, so
    ''' the TFT controller and bus should already be chosen.
    ''' </summary>
    Public Sub CB_SD_Card_SelectionHandle()
        ' With no card, SdCardText still gets the header plus SDCardUsed 0. ResetSdCard clears
        ' every other SD fragment but does not touch SdCardText, so these two lines are all that
        ' remains of the SD section.
        If CB_SD_Card.SelectedIndex = 0 Then
            SdCardText = "'================ SD CARD ===================" & vbCrLf
            SdCardText += "$define SDCardUsed           0" & vbCrLf
            ResetSdCard()
            UpdateTextBoxOutputText()
            Return
        End If
        ' SdCardText is rebuilt from scratch rather than appended to, so switching between enabled
        ' entries never duplicates the header.
        SdCardText = "'================ SD CARD ===================" & vbCrLf
        SdCardText += "$define SDCardUsed           1" & vbCrLf
        SdCardIncludeText = "Include                      " & Chr(34) & "TftLib\SdCard\SdCard.inc" & Chr(34) & vbCrLf

        ' Items.Clear drops the current selection, and a SelectionChanged raised then reaches
        ' CB_SD_FAT_SelectionHandle with index -1, which takes its RAW branch. Selecting index 0
        ' raises it again with the FAT branch. The explicit assignments below set the same FAT
        ' values, so the result does not rest on those events.
        CB_SD_FAT.Items.Clear()
        CB_SD_FAT.Items.Add("FAT16/32")
        CB_SD_FAT.Items.Add("RAW")
        CB_SD_FAT.SelectedIndex = 0

        ' Written directly as well, matching the FAT16/32 default selected at index 0.
        CB_SD_FAT_Text = "$define SDCardFatUsed        1" & vbCrLf

        SdCardFatRawIncludeText = "Include                      " & Chr(34) & "TftLib\SdCard\Fat.inc" & Chr(34) & vbCrLf

        ' The bus list is rebuilt the same way, with SPI_SW at index 2 as the default. Its
        ' SelectionChanged handler may write the same SD_COM line before the assignment below
        ' does.
        CB_SD_COM.Items.Clear()
        CB_SD_COM.Items.Add("SPI_1")
        CB_SD_COM.Items.Add("SPI_2")
        CB_SD_COM.Items.Add("SPI_SW")
        CB_SD_COM.SelectedIndex = 2

        ' SelectedItem is an Object holding the string and is joined by late binding. With the
        ' SPI_SW default, this gives "$define SD_COM" followed by padding and SPI_SW.
        CB_SD_COM_Text = "$define SD_COM               " & CB_SD_COM.SelectedItem & vbCrLf

        ' Clearing the boxes while a card is enabled raises their TextChanged handlers, which
        ' build lines with an empty pin name. The fragments are emptied afterwards, so no pin
        ' define is written until the user types one. Keep this order: emptying the fragments
        ' first would let the handlers refill them with blank pins.
        TB_SD_CS.Text = ""
        TB_SD_MOSI.Text = ""
        TB_SD_MISO.Text = ""
        TB_SD_SCLK.Text = ""

        TB_SD_CS.IsEnabled = True
        TB_SD_MOSI.IsEnabled = True
        TB_SD_MISO.IsEnabled = True
        TB_SD_SCLK.IsEnabled = True

        TB_SD_CS_Text = ""
        TB_SD_MOSI_Text = ""
        TB_SD_MISO_Text = ""
        TB_SD_SCLK_Text = ""

        ' The include variant follows the TFT controller. With no controller selected, or a name
        ' not listed below, SdCardDeviceIncludeText keeps whatever value it already had.
        If CB_TFT_IC.SelectedIndex > -1 Then
            Select Case CB_TFT_IC.SelectedItem
                Case "NOT_USED"
                    SdCardDeviceIncludeText = ""
                ' Many controllers share a file: GC9A01, GC9107, GC9307, ST7789 and others all map
                ' to SdCard_SPI_V1.inc. ILI9225B, ILI9486 and NT35510 take the PAR variants V1, V2
                ' and V3.
                Case "GC9A01"
                    SdCardDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\SdCard\SdCard_SPI_V1.inc" & Chr(34) & vbCrLf
                Case "GC9D01"
                    SdCardDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\SdCard\SdCard_SPI_V2.inc" & Chr(34) & vbCrLf
                Case "GC9107"
                    SdCardDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\SdCard\SdCard_SPI_V1.inc" & Chr(34) & vbCrLf
                Case "GC9307"
                    SdCardDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\SdCard\SdCard_SPI_V1.inc" & Chr(34) & vbCrLf
                Case "GC9203"
                    SdCardDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\SdCard\SdCard_SPI_V1.inc" & Chr(34) & vbCrLf
                Case "ILI9225"
                    SdCardDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\SdCard\SdCard_SPI_V3.inc" & Chr(34) & vbCrLf
                Case "ILI9225B"
                    SdCardDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\SdCard\SdCard_PAR_V1.inc" & Chr(34) & vbCrLf
                Case "ILI9341"
                    SdCardDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\SdCard\SdCard_SPI_V4.inc" & Chr(34) & vbCrLf
                Case "ILI9342"
                    SdCardDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\SdCard\SdCard_SPI_V1.inc" & Chr(34) & vbCrLf
                Case "ILI9486"
                    SdCardDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\SdCard\SdCard_PAR_V2.inc" & Chr(34) & vbCrLf
                Case "ILI9488"
                    SdCardDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\SdCard\SdCard_SPI_V5.inc" & Chr(34) & vbCrLf
                Case "JD9853"
                    SdCardDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\SdCard\SdCard_SPI_V1.inc" & Chr(34) & vbCrLf
                Case "NV3007"
                    SdCardDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\SdCard\SdCard_SPI_V1.inc" & Chr(34) & vbCrLf
                Case "NV3023B"
                    SdCardDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\SdCard\SdCard_SPI_V1.inc" & Chr(34) & vbCrLf
                Case "NV3030B"
                    SdCardDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\SdCard\SdCard_SPI_V1.inc" & Chr(34) & vbCrLf
                Case "NT35510"
                    SdCardDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\SdCard\SdCard_PAR_V3.inc" & Chr(34) & vbCrLf
                Case "ST7735"
                    SdCardDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\SdCard\SdCard_SPI_V1.inc" & Chr(34) & vbCrLf
                Case "ST7735S"
                    SdCardDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\SdCard\SdCard_SPI_V1.inc" & Chr(34) & vbCrLf
                Case "ST7789"
                    SdCardDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\SdCard\SdCard_SPI_V1.inc" & Chr(34) & vbCrLf
                Case "ST7789V"
                    SdCardDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\SdCard\SdCard_SPI_V4.inc" & Chr(34) & vbCrLf
                ' ST7796S is the only controller whose include also depends on the TFT bus.
                ' SPI_SW, SPI_1 or SPI_2 give SdCard_SPI_V4.inc, and any other bus value,
                ' including no selection (Nothing matches none of the strings), gives
                ' SdCard_PAR_V2.inc.
                Case "ST7796S"
                    Select Case CB_TFT_COM.SelectedItem
                        Case "SPI_SW", "SPI_1", "SPI_2"
                            SdCardDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\SdCard\SdCard_SPI_V4.inc" & Chr(34) & vbCrLf
                        Case Else
                            SdCardDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\SdCard\SdCard_PAR_V2.inc" & Chr(34) & vbCrLf
                    End Select
            End Select
        End If
        ' Called once at the end, after every fragment and control is set. This is in addition to
        ' any calls made by handlers fired along the way.
        UpdateTextBoxOutputText()
    End Sub


    Private Sub CB_SD_FAT_DropDownClosed(sender As Object, e As EventArgs) Handles CB_SD_FAT.DropDownClosed

    End Sub

    Private Sub CB_SD_FAT_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs) Handles CB_SD_FAT.SelectionChanged
        CB_SD_FAT_SelectionHandle()
    End Sub

    ''' <summary>
    ''' Maps the FAT choice to SDCardFatUsed and its include. Index 0 gives 1 with Fat.inc; any
    ''' other index, including -1 after the list is cleared, gives 0 with NoFat.inc. Nothing happens
    ''' while no card is selected, so clearing the list during a reset leaves the emptied fragments
    ''' as they are.
    ''' </summary>
    Public Sub CB_SD_FAT_SelectionHandle()
        If CB_SD_Card.SelectedIndex > 0 Then
            If CB_SD_FAT.SelectedIndex = 0 Then
                CB_SD_FAT_Text = "$define SDCardFatUsed        1" & vbCrLf
                SdCardFatRawIncludeText = "Include                      " & Chr(34) & "TftLib\SdCard\Fat.inc" & Chr(34) & vbCrLf
            Else
                CB_SD_FAT_Text = "$define SDCardFatUsed        0" & vbCrLf
                SdCardFatRawIncludeText = "Include                      " & Chr(34) & "TftLib\SdCard\NoFat.inc" & Chr(34) & vbCrLf
            End If
            UpdateTextBoxOutputText()
        End If
    End Sub

    Private Sub CB_SD_COM_DropDownClosed(sender As Object, e As EventArgs) Handles CB_SD_COM.DropDownClosed

    End Sub

    Private Sub CB_SD_COM_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs) Handles CB_SD_COM.SelectionChanged
        CB_SD_COM_SelectionHandle()
    End Sub

    ''' <summary>
    ''' Rewrites SD_COM from the current bus item while a card is enabled. If no item is selected,
    ''' Nothing joins as an empty string, and the line ends right after the padding.
    ''' </summary>
    Public Sub CB_SD_COM_SelectionHandle()
        If CB_SD_Card.SelectedIndex > 0 Then
            CB_SD_COM_Text = "$define SD_COM               " & CB_SD_COM.SelectedItem & vbCrLf
            UpdateTextBoxOutputText()
        End If
    End Sub

    ''' <summary>
    ''' Pin handlers trim and upper-case the typed name, so " pb2 " becomes PB2 after the SD_CS
    ''' padding. They act only while a card is enabled, so clearing the boxes during a reset does
    ''' not recreate any line.
    ''' </summary>
    Private Sub TB_SD_CS_TextChanged(sender As Object, e As Controls.TextChangedEventArgs) Handles TB_SD_CS.TextChanged
        If CB_SD_Card.SelectedIndex > 0 Then
            TB_SD_CS_Text = "$define SD_CS                " & TB_SD_CS.Text.Trim.ToUpper() & vbCrLf
            UpdateTextBoxOutputText()
        End If
    End Sub

    ''' <summary>
    ''' One pin gives two defines: the plain name and an underscore-prefixed copy. For example,
    ''' "pb3" gives "SD_SDO PB3" and "_SD_SDO _PB3". An empty box still yields both lines, the
    ''' second ending in a lone underscore. The MOSI box feeds the SD_SDO names.
    ''' </summary>
    Private Sub TB_SD_MOSI_TextChanged(sender As Object, e As Controls.TextChangedEventArgs) Handles TB_SD_MOSI.TextChanged
        If CB_SD_Card.SelectedIndex > 0 Then
            TB_SD_MOSI_Text = "$define SD_SDO               " & TB_SD_MOSI.Text.Trim.ToUpper() & vbCrLf
            TB_SD_MOSI_Text += "$define _SD_SDO              _" & TB_SD_MOSI.Text.Trim.ToUpper() & vbCrLf
            UpdateTextBoxOutputText()
        End If
    End Sub

    ''' <summary>
    ''' The MISO box feeds SD_SDI and _SD_SDI with the same two-line pattern.
    ''' </summary>
    Private Sub TB_SD_MISO_TextChanged(sender As Object, e As Controls.TextChangedEventArgs) Handles TB_SD_MISO.TextChanged
        If CB_SD_Card.SelectedIndex > 0 Then
            TB_SD_MISO_Text = "$define SD_SDI               " & TB_SD_MISO.Text.Trim.ToUpper() & vbCrLf
            TB_SD_MISO_Text += "$define _SD_SDI              _" & TB_SD_MISO.Text.Trim.ToUpper() & vbCrLf
            UpdateTextBoxOutputText()
        End If
    End Sub

    ''' <summary>
    ''' The clock box feeds SD_CLK and _SD_CLK in the same way.
    ''' </summary>
    Private Sub TB_SD_SCLK_TextChanged(sender As Object, e As Controls.TextChangedEventArgs) Handles TB_SD_SCLK.TextChanged
        If CB_SD_Card.SelectedIndex > 0 Then
            TB_SD_SCLK_Text = "$define SD_CLK               " & TB_SD_SCLK.Text.Trim.ToUpper() & vbCrLf
            TB_SD_SCLK_Text += "$define _SD_CLK              _" & TB_SD_SCLK.Text.Trim.ToUpper() & vbCrLf
            UpdateTextBoxOutputText()
        End If
    End Sub

    ''' <summary>
    ''' Returns every SD control and fragment except SdCardText to the disabled state. When called
    ''' from CB_SD_Card_SelectionHandle, the card index is already 0. Any SelectionChanged or
    ''' TextChanged handlers fired by the clearing therefore fail their guard, and the fragments are
    ''' emptied only here.
    ''' </summary>
    Public Sub ResetSdCard()
        CB_SD_FAT.Items.Clear()
        CB_SD_COM.Items.Clear()

        TB_SD_CS.Text = ""
        TB_SD_MOSI.Text = ""
        TB_SD_MISO.Text = ""
        TB_SD_SCLK.Text = ""

        ' Disabled boxes keep the user from typing pins that the guarded handlers would ignore
        ' anyway.
        TB_SD_CS.IsEnabled = False
        TB_SD_MOSI.IsEnabled = False
        TB_SD_MISO.IsEnabled = False
        TB_SD_SCLK.IsEnabled = False

        TB_SD_CS_Text = ""
        TB_SD_MOSI_Text = ""
        TB_SD_MISO_Text = ""
        TB_SD_SCLK_Text = ""
        CB_SD_FAT_Text = ""
        CB_SD_COM_Text = ""

        SdCardIncludeText = ""
        SdCardFatRawIncludeText = ""
        SdCardDeviceIncludeText = ""

    End Sub


    Private Sub CB_MEM_MAIN_DropDownClosed(sender As Object, e As EventArgs) Handles CB_MEM_MAIN.DropDownClosed

    End Sub

    Private Sub CB_MEM_MAIN_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs) Handles CB_MEM_MAIN.SelectionChanged
        CB_MEM_MAIN_SelectionHandle()
    End Sub

    ''' <summary>
    ''' Compares the selected item text, not its index. NOT_USED writes MemoryType 0 and resets,
    ''' FLASH writes MemoryType 2 and sets everything up, and any other item changes nothing. The
    ''' handlers below are gated on SelectedIndex &gt; 0 instead, so they act for any item past
    ''' index 0.
    ''' </summary>
    Public Sub CB_MEM_MAIN_SelectionHandle()
        If CB_MEM_MAIN.SelectedItem = "NOT_USED" Then
            CB_MEM_Text = "'================ MEMORY ====================" & vbCrLf
            CB_MEM_Text += "$define MemoryType           0" & vbCrLf
            ResetMemory()
            UpdateTextBoxOutputText()
        ElseIf CB_MEM_MAIN.SelectedItem = "FLASH" Then
            CB_MEM_Text = "'================ MEMORY ====================" & vbCrLf
            CB_MEM_Text += "$define MemoryType           2" & vbCrLf

            ' FLASH always adds the two generic includes, Memory.inc and Flash.inc. The
            ' controller-specific pair follows in MemoryDeviceIncludeText.
            MemoryIncludeText = "Include                      " & Chr(34) & "TftLib\Memory\Memory.inc" & Chr(34) & vbCrLf
            MemoryIncludeText += "Include                      " & Chr(34) & "TftLib\Memory\Flash.inc" & Chr(34) & vbCrLf

            ' Each controller gets one Memory_ and one Flash_ include, and their version numbers
            ' vary independently. For example, ILI9341 takes Memory_SPI_V3 with Flash_SPI_V1,
            ' while ILI9488 takes Memory_SPI_V3 with Flash_SPI_V3. An unlisted controller, or none
            ' selected, leaves the previous value in place.
            If CB_TFT_IC.SelectedIndex > -1 Then
                Select Case CB_TFT_IC.SelectedItem
                    Case "NOT_USED"
                        MemoryDeviceIncludeText = ""
                    Case "GC9A01"
                        MemoryDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\Memory\Memory_SPI_V1.inc" & Chr(34) & vbCrLf
                        MemoryDeviceIncludeText += "Include                      " & Chr(34) & "TftLib\Memory\Flash_SPI_V1.inc" & Chr(34) & vbCrLf
                    Case "GC9D01"
                        MemoryDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\Memory\Memory_SPI_V2.inc" & Chr(34) & vbCrLf
                        MemoryDeviceIncludeText += "Include                      " & Chr(34) & "TftLib\Memory\Flash_SPI_V2.inc" & Chr(34) & vbCrLf
                    Case "GC9107"
                        MemoryDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\Memory\Memory_SPI_V1.inc" & Chr(34) & vbCrLf
                        MemoryDeviceIncludeText += "Include                      " & Chr(34) & "TftLib\Memory\Flash_SPI_V1.inc" & Chr(34) & vbCrLf
                    Case "GC9307"
                        MemoryDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\Memory\Memory_SPI_V1.inc" & Chr(34) & vbCrLf
                        MemoryDeviceIncludeText += "Include                      " & Chr(34) & "TftLib\Memory\Flash_SPI_V1.inc" & Chr(34) & vbCrLf
                    Case "GC9203"
                        MemoryDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\Memory\Memory_SPI_V1.inc" & Chr(34) & vbCrLf
                        MemoryDeviceIncludeText += "Include                      " & Chr(34) & "TftLib\Memory\Flash_SPI_V1.inc" & Chr(34) & vbCrLf
                    Case "ILI9225"
                        MemoryDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\Memory\Memory_SPI_V1.inc" & Chr(34) & vbCrLf
                        MemoryDeviceIncludeText += "Include                      " & Chr(34) & "TftLib\Memory\Flash_SPI_V1.inc" & Chr(34) & vbCrLf
                    ' Parallel-bus controllers take PAR files: ILI9225B uses Memory_PAR_V3 with
                    ' Flash_PAR_V1, and ILI9486 and NT35510 pair Flash_PAR_V2 with different
                    ' Memory versions.
                    Case "ILI9225B"
                        MemoryDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\Memory\Memory_PAR_V3.inc" & Chr(34) & vbCrLf
                        MemoryDeviceIncludeText += "Include                      " & Chr(34) & "TftLib\Memory\Flash_PAR_V1.inc" & Chr(34) & vbCrLf
                    Case "ILI9341"
                        MemoryDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\Memory\Memory_SPI_V3.inc" & Chr(34) & vbCrLf
                        MemoryDeviceIncludeText += "Include                      " & Chr(34) & "TftLib\Memory\Flash_SPI_V1.inc" & Chr(34) & vbCrLf
                    Case "ILI9342"
                        MemoryDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\Memory\Memory_SPI_V1.inc" & Chr(34) & vbCrLf
                        MemoryDeviceIncludeText += "Include                      " & Chr(34) & "TftLib\Memory\Flash_SPI_V1.inc" & Chr(34) & vbCrLf
                    Case "ILI9486"
                        MemoryDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\Memory\Memory_PAR_V1.inc" & Chr(34) & vbCrLf
                        MemoryDeviceIncludeText += "Include                      " & Chr(34) & "TftLib\Memory\Flash_PAR_V2.inc" & Chr(34) & vbCrLf
                    Case "ILI9488"
                        MemoryDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\Memory\Memory_SPI_V3.inc" & Chr(34) & vbCrLf
                        MemoryDeviceIncludeText += "Include                      " & Chr(34) & "TftLib\Memory\Flash_SPI_V3.inc" & Chr(34) & vbCrLf
                    Case "JD9853"
                        MemoryDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\Memory\Memory_SPI_V1.inc" & Chr(34) & vbCrLf
                        MemoryDeviceIncludeText += "Include                      " & Chr(34) & "TftLib\Memory\Flash_SPI_V1.inc" & Chr(34) & vbCrLf
                    Case "NV3007"
                        MemoryDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\Memory\Memory_SPI_V1.inc" & Chr(34) & vbCrLf
                        MemoryDeviceIncludeText += "Include                      " & Chr(34) & "TftLib\Memory\Flash_SPI_V1.inc" & Chr(34) & vbCrLf
                    Case "NV3023B"
                        MemoryDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\Memory\Memory_SPI_V1.inc" & Chr(34) & vbCrLf
                        MemoryDeviceIncludeText += "Include                      " & Chr(34) & "TftLib\Memory\Flash_SPI_V1.inc" & Chr(34) & vbCrLf
                    Case "NV3030B"
                        MemoryDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\Memory\Memory_SPI_V1.inc" & Chr(34) & vbCrLf
                        MemoryDeviceIncludeText += "Include                      " & Chr(34) & "TftLib\Memory\Flash_SPI_V1.inc" & Chr(34) & vbCrLf
                    Case "NT35510"
                        MemoryDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\Memory\Memory_PAR_V2.inc" & Chr(34) & vbCrLf
                        MemoryDeviceIncludeText += "Include                      " & Chr(34) & "TftLib\Memory\Flash_PAR_V2.inc" & Chr(34) & vbCrLf
                    Case "ST7735"
                        MemoryDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\Memory\Memory_SPI_V1.inc" & Chr(34) & vbCrLf
                        MemoryDeviceIncludeText += "Include                      " & Chr(34) & "TftLib\Memory\Flash_SPI_V1.inc" & Chr(34) & vbCrLf
                    Case "ST7735S"
                        MemoryDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\Memory\Memory_SPI_V1.inc" & Chr(34) & vbCrLf
                        MemoryDeviceIncludeText += "Include                      " & Chr(34) & "TftLib\Memory\Flash_SPI_V1.inc" & Chr(34) & vbCrLf
                    Case "ST7789"
                        MemoryDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\Memory\Memory_SPI_V1.inc" & Chr(34) & vbCrLf
                        MemoryDeviceIncludeText += "Include                      " & Chr(34) & "TftLib\Memory\Flash_SPI_V1.inc" & Chr(34) & vbCrLf
                    Case "ST7789V"
                        MemoryDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\Memory\Memory_SPI_V3.inc" & Chr(34) & vbCrLf
                        MemoryDeviceIncludeText += "Include                      " & Chr(34) & "TftLib\Memory\Flash_SPI_V1.inc" & Chr(34) & vbCrLf
                    ' ST7796S switches on the TFT bus again. SPI_SW, SPI_1 or SPI_2 give
                    ' Memory_SPI_V3 and Flash_SPI_V1, and every other value gives Memory_PAR_V1
                    ' and Flash_PAR_V2.
                    Case "ST7796S"
                        Select Case CB_TFT_COM.SelectedItem
                            Case "SPI_SW", "SPI_1", "SPI_2"
                                MemoryDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\Memory\Memory_SPI_V3.inc" & Chr(34) & vbCrLf
                                MemoryDeviceIncludeText += "Include                      " & Chr(34) & "TftLib\Memory\Flash_SPI_V1.inc" & Chr(34) & vbCrLf
                            Case Else
                                MemoryDeviceIncludeText = "Include                      " & Chr(34) & "TftLib\Memory\Memory_PAR_V1.inc" & Chr(34) & vbCrLf
                                MemoryDeviceIncludeText += "Include                      " & Chr(34) & "TftLib\Memory\Flash_PAR_V2.inc" & Chr(34) & vbCrLf
                        End Select
                End Select
            End If

            ' Rebuilding the bus list and selecting SPI_SW raises CB_MEM_COM_SelectionHandle,
            ' which writes MEM_COM only while CB_MEM_MAIN is past index 0. The assignment below
            ' writes the line in any case.
            CB_MEM_COM.Items.Clear()
            CB_MEM_COM.Items.Add("SPI_1")
            CB_MEM_COM.Items.Add("SPI_2")
            CB_MEM_COM.Items.Add("SPI_SW")
            CB_MEM_COM.SelectedIndex = 2

            CB_MEM_COM_Text = "$define MEM_COM              " & CB_MEM_COM.SelectedItem & vbCrLf


            ' Setting these texts fires their TextChanged handlers, which may write fragments. The
            ' assignments further down then overwrite them: they empty the pin lines and rebuild
            ' the size lines from the defaults.
            TB_MEM_CS.Text = ""
            TB_MEM_MOSI.Text = ""
            TB_MEM_MISO.Text = ""
            TB_MEM_SCLK.Text = ""
            ' The defaults are a page size of 256, a sector size of 4096, 2048 sectors, 256 files
            ' and a write delay of 5. With them, 4096 / 256 = 16 pages per sector and 2048 × 4096
            ' = 8388608 in total.
            TB_MEM_Page_Size.Text = "256"
            TB_MEM_Sector_Size.Text = "4096"
            TB_MEM_Sector_Count.Text = "2048"
            TB_MEM_File_Count.Text = "256"
            TB_MEM_Write_Delay.Text = "5"

            TB_MEM_CS.IsEnabled = True
            TB_MEM_MOSI.IsEnabled = True
            TB_MEM_MISO.IsEnabled = True
            TB_MEM_SCLK.IsEnabled = True
            TB_MEM_Page_Size.IsEnabled = True
            TB_MEM_Sector_Size.IsEnabled = True
            TB_MEM_Sector_Count.IsEnabled = True
            TB_MEM_File_Count.IsEnabled = True
            TB_MEM_Write_Delay.IsEnabled = True


            ' Pin fragments start empty, like the SD pins, so no pin define appears until one is
            ' typed.
            TB_MEM_CS_Text = ""
            TB_MEM_MOSI_Text = ""
            TB_MEM_MISO_Text = ""
            TB_MEM_SCLK_Text = ""

            ' These lines skip the Trim and ToUpper that the handlers apply. With the numeric
            ' defaults the text is the same either way, for example "$define MEM_PAGE_SIZE" padded
            ' and then 256.
            TB_MEM_Page_Size_Text = "$define MEM_PAGE_SIZE        " & TB_MEM_Page_Size.Text & vbCrLf
            TB_MEM_Sector_Size_Text = "$define MEM_SECTOR_SIZE      " & TB_MEM_Sector_Size.Text & vbCrLf
            TB_MEM_Sector_Count_Text = "$define MEM_SECTOR_COUNT     " & TB_MEM_Sector_Count.Text & vbCrLf
            TB_MEM_File_Count_Text = "$define MEM_FILE_COUNT       " & TB_MEM_File_Count.Text & vbCrLf
            TB_MEM_Write_Delay_Text = "$define MEM_WRITE_DELAY      " & TB_MEM_Write_Delay.Text & vbCrLf
            UpdateTextBoxOutputText()
        End If
    End Sub

    Private Sub CB_MEM_COM_DropDownClosed(sender As Object, e As EventArgs) Handles CB_MEM_COM.DropDownClosed

    End Sub

    Private Sub CB_MEM_COM_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs) Handles CB_MEM_COM.SelectionChanged
        CB_MEM_COM_SelectionHandle()
    End Sub

    ''' <summary>
    ''' Rewrites MEM_COM from the current bus item while memory is enabled. Index 0 of CB_MEM_MAIN
    ''' blocks it, which keeps a reset from writing a line for the cleared list.
    ''' </summary>
    Public Sub CB_MEM_COM_SelectionHandle()
        If CB_MEM_MAIN.SelectedIndex > 0 Then
            CB_MEM_COM_Text = "$define MEM_COM              " & CB_MEM_COM.SelectedItem & vbCrLf
            UpdateTextBoxOutputText()
        End If
    End Sub

    ''' <summary>
    ''' Size handlers copy the typed text after trimming and upper-casing, with no numeric check. A
    ''' non-number or an empty box goes straight into the define, for example "$define
    ''' MEM_PAGE_SIZE" with nothing after the padding.
    ''' </summary>
    Private Sub TB_MEM_Page_Size_TextChanged(sender As Object, e As Controls.TextChangedEventArgs) Handles TB_MEM_Page_Size.TextChanged
        If CB_MEM_MAIN.SelectedIndex > 0 Then
            TB_MEM_Page_Size_Text = "$define MEM_PAGE_SIZE        " & TB_MEM_Page_Size.Text.Trim.ToUpper() & vbCrLf
            UpdateTextBoxOutputText()
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for the sector size, which replaces the default 4096 line.
    ''' </summary>
    Private Sub TB_MEM_Sector_Size_TextChanged(sender As Object, e As Controls.TextChangedEventArgs) Handles TB_MEM_Sector_Size.TextChanged
        If CB_MEM_MAIN.SelectedIndex > 0 Then
            TB_MEM_Sector_Size_Text = "$define MEM_SECTOR_SIZE      " & TB_MEM_Sector_Size.Text.Trim.ToUpper() & vbCrLf
            UpdateTextBoxOutputText()
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for the sector count, which replaces the default 2048 line.
    ''' </summary>
    Private Sub TB_MEM_Sector_Count_TextChanged(sender As Object, e As Controls.TextChangedEventArgs) Handles TB_MEM_Sector_Count.TextChanged
        If CB_MEM_MAIN.SelectedIndex > 0 Then
            TB_MEM_Sector_Count_Text = "$define MEM_SECTOR_COUNT     " & TB_MEM_Sector_Count.Text.Trim.ToUpper() & vbCrLf
            UpdateTextBoxOutputText()
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for the file count, which replaces the default 256 line.
    ''' </summary>
    Private Sub TB_MEM_File_Count_TextChanged(sender As Object, e As Controls.TextChangedEventArgs) Handles TB_MEM_File_Count.TextChanged
        If CB_MEM_MAIN.SelectedIndex > 0 Then
            TB_MEM_File_Count_Text = "$define MEM_FILE_COUNT       " & TB_MEM_File_Count.Text.Trim.ToUpper() & vbCrLf
            UpdateTextBoxOutputText()
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for the write delay, which replaces the default 5 line.
    ''' </summary>
    Private Sub TB_MEM_Write_Delay_TextChanged(sender As Object, e As Controls.TextChangedEventArgs) Handles TB_MEM_Write_Delay.TextChanged
        If CB_MEM_MAIN.SelectedIndex > 0 Then
            TB_MEM_Write_Delay_Text = "$define MEM_WRITE_DELAY      " & TB_MEM_Write_Delay.Text.Trim.ToUpper() & vbCrLf
            UpdateTextBoxOutputText()
        End If
    End Sub

    ''' <summary>
    ''' Pin handlers follow the SD pattern: the chip select yields a single MEM_CS line with the
    ''' trimmed, upper-cased name.
    ''' </summary>
    Private Sub TB_MEM_CS_TextChanged(sender As Object, e As Controls.TextChangedEventArgs) Handles TB_MEM_CS.TextChanged
        If CB_MEM_MAIN.SelectedIndex > 0 Then
            TB_MEM_CS_Text = "$define MEM_CS               " & TB_MEM_CS.Text.Trim.ToUpper() & vbCrLf
            UpdateTextBoxOutputText()
        End If
    End Sub

    ''' <summary>
    ''' MOSI yields MEM_MOSI plus an underscore-prefixed _MEM_MOSI, so "pa7" gives PA7 and _PA7.
    ''' Unlike the SD section, which writes SD_SDO, the memory names keep MOSI.
    ''' </summary>
    Private Sub TB_MEM_MOSI_TextChanged(sender As Object, e As Controls.TextChangedEventArgs) Handles TB_MEM_MOSI.TextChanged
        If CB_MEM_MAIN.SelectedIndex > 0 Then
            TB_MEM_MOSI_Text = "$define MEM_MOSI             " & TB_MEM_MOSI.Text.Trim.ToUpper() & vbCrLf
            TB_MEM_MOSI_Text += "$define _MEM_MOSI            _" & TB_MEM_MOSI.Text.Trim.ToUpper() & vbCrLf
            UpdateTextBoxOutputText()
        End If
    End Sub

End Class
