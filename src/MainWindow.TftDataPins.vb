' Turns the pin names typed into the TFT pin text boxes into "$define" lines for generated
' configuration text. Each TextChanged handler picks the macro name from the controller chosen in
' CB_TFT_IC and the bus mode chosen in CB_TFT_COM, because one box stands for different pins in
' different modes: the SPI clock, a parallel data byte or word, or a single data bit. The handler
' stores the line in a string field named after the box, then calls UpdateTextBoxOutputText so the
' output is rebuilt from those fields. Values are trimmed and upper-cased, so " pb3 " becomes
' "PB3". The combo boxes must be set before typing, or nothing is stored.
Imports System.Windows
Imports System.Windows.Controls


Imports TFT_Defines.PIN
Imports TFT_Defines.TFT
Imports TFT_Defines.DIP
Imports TFT_Defines.XPT
Imports TFT_Defines.MC
Imports Microsoft.Win32

Imports TFT_Graphic_Lib.MainWindow.Definitions_TFT
Imports TFT_Graphic_Lib.MainWindow.Definitions_TFT.ColorCodingType

Imports System.Windows.Markup

Partial Public Class MainWindow
    Inherits System.Windows.Window

    ''' <summary>
    ''' Sets the read-back line. It is a MISO definition for SPI controllers and a TFT_RD strobe for
    ''' parallel ones. For example, ILI9341 with " pa6 " gives "$define TFT_MISO             PA6"
    ''' plus "$define _TFT_MISO            _PA6". Here UpdateTextBoxOutputText runs only inside the
    ''' branches that write the field.
    ''' </summary>
    Private Sub TB_TFT_MISO_RD_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TB_TFT_MISO_RD.TextChanged

        ' Both a controller and a bus mode are needed, because the ST7796S branch depends on the
        ' mode.
        If CB_TFT_IC.SelectedIndex > -1 AndAlso CB_TFT_COM.SelectedIndex > -1 Then
            Select Case CB_TFT_IC.SelectedItem
                ' These controllers have no read pin. The field keeps its old value and the output
                ' is not refreshed.
                Case "GC9A01", "GC9D01", "GC9107", "GC9307", "GC9203", "ILI9225", "ILI9342", "NV3007", "NV3023B", "NV3030B", "ST7735", "ST7735S", "ST7789", "JD9853"
                Case "ILI9341", "ILI9488", "ST7789V"
                    TB_TFT_MISO_RD_Text = "$define TFT_MISO             " + TB_TFT_MISO_RD.Text.Trim.ToUpper + vbCrLf
                    TB_TFT_MISO_RD_Text += "$define _TFT_MISO            _" + TB_TFT_MISO_RD.Text.Trim.ToUpper + vbCrLf
                    UpdateTextBoxOutputText()
                Case "ILI9225B", "ILI9486", "NT35510"
                    TB_TFT_MISO_RD_Text = "$define TFT_RD               " + TB_TFT_MISO_RD.Text.Trim.ToUpper + vbCrLf
                    UpdateTextBoxOutputText()
                ' ST7796S works on both buses. The SPI modes give MISO, and any other mode gives
                ' TFT_RD.
                Case "ST7796S"
                    If CB_TFT_COM.SelectedItem = "SPI_SW" OrElse CB_TFT_COM.SelectedItem = "SPI_1" OrElse CB_TFT_COM.SelectedItem = "SPI_2" Then
                        TB_TFT_MISO_RD_Text = "$define TFT_MISO             " + TB_TFT_MISO_RD.Text.Trim.ToUpper + vbCrLf
                        TB_TFT_MISO_RD_Text += "$define _TFT_MISO            _" + TB_TFT_MISO_RD.Text.Trim.ToUpper + vbCrLf
                        UpdateTextBoxOutputText()
                    Else
                        TB_TFT_MISO_RD_Text = "$define TFT_RD               " + TB_TFT_MISO_RD.Text.Trim.ToUpper + vbCrLf
                        UpdateTextBoxOutputText()
                    End If
            End Select
        End If

    End Sub
    ''' <summary>
    ''' Defines what the first data box means. SPI controllers get TFT_SCLK with a second,
    ''' underscore-prefixed copy. Parallel controllers get a name that depends on the mode: TFT_B15
    ''' for PAR_FSW, TftDataLowByte for PAR_HSW, TftDataHighByte for PAR_LSW and PAR_2x8b, and
    ''' TftDataWord for PAR_16b.
    ''' </summary>
    Private Sub TB_TFT_SCLK_HB_LB_B15_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TB_TFT_SCLK_HB_LB_B15.TextChanged

        If CB_TFT_IC.SelectedIndex > -1 AndAlso CB_TFT_COM.SelectedIndex > -1 Then
            Select Case CB_TFT_IC.SelectedItem
                Case "GC9A01", "GC9D01", "GC9107", "GC9307", "GC9203", "ILI9225", "ILI9342", "NV3007", "NV3023B", "NV3030B", "ST7735", "ST7735S", "ST7789", "ST7789V", "ILI9341", "ILI9488", "JD9853"
                    TB_TFT_SCLK_HB_LB_B15_Text = "$define TFT_SCLK             " + TB_TFT_SCLK_HB_LB_B15.Text.Trim.ToUpper + vbCrLf
                    TB_TFT_SCLK_HB_LB_B15_Text += "$define _TFT_SCLK            _" + TB_TFT_SCLK_HB_LB_B15.Text.Trim.ToUpper + vbCrLf
                Case "ILI9225B", "ILI9486", "NT35510"
                    Select Case CB_TFT_COM.SelectedItem
                        Case "PAR_FSW"
                            TB_TFT_SCLK_HB_LB_B15_Text = "$define TFT_B15              " + TB_TFT_SCLK_HB_LB_B15.Text.Trim.ToUpper + vbCrLf
                        Case "PAR_HSW"
                            TB_TFT_SCLK_HB_LB_B15_Text = "$define TftDataLowByte       " + TB_TFT_SCLK_HB_LB_B15.Text.Trim.ToUpper + vbCrLf
                        Case "PAR_LSW"
                            TB_TFT_SCLK_HB_LB_B15_Text = "$define TftDataHighByte      " + TB_TFT_SCLK_HB_LB_B15.Text.Trim.ToUpper + vbCrLf
                        Case "PAR_2x8b"
                            TB_TFT_SCLK_HB_LB_B15_Text = "$define TftDataHighByte      " + TB_TFT_SCLK_HB_LB_B15.Text.Trim.ToUpper + vbCrLf
                        Case "PAR_16b"
                            TB_TFT_SCLK_HB_LB_B15_Text = "$define TftDataWord          " + TB_TFT_SCLK_HB_LB_B15.Text.Trim.ToUpper + vbCrLf
                    End Select
                ' ST7796S uses the SPI clock naming in SPI_SW, SPI_1 and SPI_2, and the same
                ' parallel naming as the other parallel controllers otherwise.
                Case "ST7796S"
                    If CB_TFT_COM.SelectedItem = "SPI_SW" OrElse CB_TFT_COM.SelectedItem = "SPI_1" OrElse CB_TFT_COM.SelectedItem = "SPI_2" Then
                        TB_TFT_SCLK_HB_LB_B15_Text = "$define TFT_SCLK             " + TB_TFT_SCLK_HB_LB_B15.Text.Trim.ToUpper + vbCrLf
                        TB_TFT_SCLK_HB_LB_B15_Text += "$define _TFT_SCLK            _" + TB_TFT_SCLK_HB_LB_B15.Text.Trim.ToUpper + vbCrLf
                    Else
                        Select Case CB_TFT_COM.SelectedItem
                            Case "PAR_FSW"
                                TB_TFT_SCLK_HB_LB_B15_Text = "$define TFT_B15              " + TB_TFT_SCLK_HB_LB_B15.Text.Trim.ToUpper + vbCrLf
                            Case "PAR_HSW"
                                TB_TFT_SCLK_HB_LB_B15_Text = "$define TftDataLowByte       " + TB_TFT_SCLK_HB_LB_B15.Text.Trim.ToUpper + vbCrLf
                            Case "PAR_LSW"
                                TB_TFT_SCLK_HB_LB_B15_Text = "$define TftDataHighByte      " + TB_TFT_SCLK_HB_LB_B15.Text.Trim.ToUpper + vbCrLf
                            Case "PAR_2x8b"
                                TB_TFT_SCLK_HB_LB_B15_Text = "$define TftDataHighByte      " + TB_TFT_SCLK_HB_LB_B15.Text.Trim.ToUpper + vbCrLf
                            Case "PAR_16b"
                                TB_TFT_SCLK_HB_LB_B15_Text = "$define TftDataWord          " + TB_TFT_SCLK_HB_LB_B15.Text.Trim.ToUpper + vbCrLf
                        End Select
                    End If
            End Select
            ' The refresh runs even when no case matched. In that case the field still holds the
            ' text from the last matching mode.
            UpdateTextBoxOutputText()
        End If

    End Sub
    ''' <summary>
    ''' Only the controller selection is checked here. If no mode matches, the field is left
    ''' unchanged. In PAR_FSW this box is bit 14, in PAR_HSW bit 15, in PAR_LSW bit 7, and in
    ''' PAR_2x8b it names the low-byte port.
    ''' </summary>
    Private Sub TB_TFT_LB_B15_B14_B7_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TB_TFT_LB_B15_B14_B7.TextChanged
        If CB_TFT_IC.SelectedIndex > -1 Then
            Select Case CB_TFT_COM.SelectedItem
                Case "PAR_FSW"
                    TB_TFT_LB_B15_B14_B7_Text = "$define TFT_B14              " + TB_TFT_LB_B15_B14_B7.Text.Trim.ToUpper + vbCrLf
                Case "PAR_HSW"
                    TB_TFT_LB_B15_B14_B7_Text = "$define TFT_B15              " + TB_TFT_LB_B15_B14_B7.Text.Trim.ToUpper + vbCrLf
                Case "PAR_LSW"
                    TB_TFT_LB_B15_B14_B7_Text = "$define TFT_B7               " + TB_TFT_LB_B15_B14_B7.Text.Trim.ToUpper + vbCrLf
                Case "PAR_2x8b"
                    TB_TFT_LB_B15_B14_B7_Text = "$define TftDataLowByte       " + TB_TFT_LB_B15_B14_B7.Text.Trim.ToUpper + vbCrLf
            End Select
            UpdateTextBoxOutputText()
        End If
    End Sub

    ''' <summary>
    ''' The bit boxes follow one pattern. The first number in the box name is the bit for PAR_HSW,
    ''' the second is for PAR_FSW, and the third is for PAR_LSW. This box gives TFT_B14, TFT_B13 or
    ''' TFT_B6 accordingly.
    ''' </summary>
    Private Sub TB_TFT_B14_B13_B6_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TB_TFT_B14_B13_B6.TextChanged
        If CB_TFT_IC.SelectedIndex > -1 Then
            Select Case CB_TFT_COM.SelectedItem
                Case "PAR_FSW"
                    TB_TFT_B14_B13_B6_Text = "$define TFT_B13              " + TB_TFT_B14_B13_B6.Text.Trim.ToUpper + vbCrLf
                Case "PAR_HSW"
                    TB_TFT_B14_B13_B6_Text = "$define TFT_B14              " + TB_TFT_B14_B13_B6.Text.Trim.ToUpper + vbCrLf
                Case "PAR_LSW"
                    TB_TFT_B14_B13_B6_Text = "$define TFT_B6               " + TB_TFT_B14_B13_B6.Text.Trim.ToUpper + vbCrLf
            End Select
            UpdateTextBoxOutputText()
        End If
    End Sub

    ''' <summary>
    ''' Following the same pattern, this box gives TFT_B13 (PAR_HSW), TFT_B12 (PAR_FSW) or TFT_B5
    ''' (PAR_LSW).
    ''' </summary>
    Private Sub TB_TFT_B13_B12_B5_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TB_TFT_B13_B12_B5.TextChanged
        If CB_TFT_IC.SelectedIndex > -1 Then
            Select Case CB_TFT_COM.SelectedItem
                Case "PAR_FSW"
                    TB_TFT_B13_B12_B5_Text = "$define TFT_B12              " + TB_TFT_B13_B12_B5.Text.Trim.ToUpper + vbCrLf
                Case "PAR_HSW"
                    TB_TFT_B13_B12_B5_Text = "$define TFT_B13              " + TB_TFT_B13_B12_B5.Text.Trim.ToUpper + vbCrLf
                Case "PAR_LSW"
                    TB_TFT_B13_B12_B5_Text = "$define TFT_B5               " + TB_TFT_B13_B12_B5.Text.Trim.ToUpper + vbCrLf
            End Select
            UpdateTextBoxOutputText()
        End If
    End Sub

    ''' <summary>
    ''' Gives TFT_B12, TFT_B11 or TFT_B4 for PAR_HSW, PAR_FSW and PAR_LSW.
    ''' </summary>
    Private Sub TB_TFT_B12_B11_B4_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TB_TFT_B12_B11_B4.TextChanged
        If CB_TFT_IC.SelectedIndex > -1 Then
            Select Case CB_TFT_COM.SelectedItem
                Case "PAR_FSW"
                    TB_TFT_B12_B11_B4_Text = "$define TFT_B11              " + TB_TFT_B12_B11_B4.Text.Trim.ToUpper + vbCrLf
                Case "PAR_HSW"
                    TB_TFT_B12_B11_B4_Text = "$define TFT_B12              " + TB_TFT_B12_B11_B4.Text.Trim.ToUpper + vbCrLf
                Case "PAR_LSW"
                    TB_TFT_B12_B11_B4_Text = "$define TFT_B4               " + TB_TFT_B12_B11_B4.Text.Trim.ToUpper + vbCrLf
            End Select
        End If
        ' From this handler on, the refresh sits outside the controller check. It runs on every
        ' edit, even when no controller is selected.
        UpdateTextBoxOutputText()
    End Sub


    ''' <summary>
    ''' This box is shared. In parallel modes it carries bit 11, 10 or 3. In SPI modes it carries
    ''' the slow-speed SPI setting. Each branch empties the field for the other meaning, so a mode
    ''' switch does not leave both a data-bit line and a TFT_COM_Slow line in the output.
    ''' </summary>
    Private Sub TB_TFT_B11_B10_B3_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TB_TFT_B11_B10_B3.TextChanged
        If CB_TFT_IC.SelectedIndex > -1 Then
            Select Case CB_TFT_COM.SelectedItem
                Case "PAR_FSW"
                    TB_TFT_B11_B10_B3_Text = "$define TFT_B10              " + TB_TFT_B11_B10_B3.Text.Trim.ToUpper + vbCrLf
                    TB_TFT_B11_B10_B3_SPI_SLOW_Text = ""
                Case "PAR_HSW"
                    TB_TFT_B11_B10_B3_Text = "$define TFT_B11              " + TB_TFT_B11_B10_B3.Text.Trim.ToUpper + vbCrLf
                    TB_TFT_B11_B10_B3_SPI_SLOW_Text = ""
                Case "PAR_LSW"
                    TB_TFT_B11_B10_B3_Text = "$define TFT_B3               " + TB_TFT_B11_B10_B3.Text.Trim.ToUpper + vbCrLf
                    TB_TFT_B11_B10_B3_SPI_SLOW_Text = ""
                ' In SPI modes the parallel bit field is cleared. The slow-speed line is written
                ' only while the box is enabled. A disabled box keeps whatever slow-speed text was
                ' stored before.
                Case "SPI_1", "SPI_2", "SPI_SW"
                    TB_TFT_B11_B10_B3_Text = ""
                    If TB_TFT_B11_B10_B3.IsEnabled Then
                        TB_TFT_B11_B10_B3_SPI_SLOW_Text = "$define TFT_COM_Slow         " + TB_TFT_B11_B10_B3.Text.Trim.ToUpper + vbCrLf
                    End If
            End Select
        End If
        UpdateTextBoxOutputText()
    End Sub


    ''' <summary>
    ''' Gives TFT_B10 (PAR_HSW), TFT_B9 (PAR_FSW) or TFT_B2 (PAR_LSW). For example, entering "pc9"
    ''' in PAR_FSW gives "$define TFT_B9               PC9".
    ''' </summary>
    Private Sub TB_TFT_B10_B9_B2_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TB_TFT_B10_B9_B2.TextChanged
        If CB_TFT_IC.SelectedIndex > -1 Then
            Select Case CB_TFT_COM.SelectedItem
                Case "PAR_FSW"
                    TB_TFT_B10_B9_B2_Text = "$define TFT_B9               " + TB_TFT_B10_B9_B2.Text.Trim.ToUpper + vbCrLf
                Case "PAR_HSW"
                    TB_TFT_B10_B9_B2_Text = "$define TFT_B10              " + TB_TFT_B10_B9_B2.Text.Trim.ToUpper + vbCrLf
                Case "PAR_LSW"
                    TB_TFT_B10_B9_B2_Text = "$define TFT_B2               " + TB_TFT_B10_B9_B2.Text.Trim.ToUpper + vbCrLf
            End Select
        End If
        UpdateTextBoxOutputText()
    End Sub
    ''' <summary>
    ''' Gives TFT_B9, TFT_B8 or TFT_B1 for PAR_HSW, PAR_FSW and PAR_LSW.
    ''' </summary>
    Private Sub TB_TFT_B9_B8_B1_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TB_TFT_B9_B8_B1.TextChanged
        If CB_TFT_IC.SelectedIndex > -1 Then
            Select Case CB_TFT_COM.SelectedItem
                Case "PAR_FSW"
                    TB_TFT_B9_B8_B1_Text = "$define TFT_B8               " + TB_TFT_B9_B8_B1.Text.Trim.ToUpper + vbCrLf
                Case "PAR_HSW"
                    TB_TFT_B9_B8_B1_Text = "$define TFT_B9               " + TB_TFT_B9_B8_B1.Text.Trim.ToUpper + vbCrLf
                Case "PAR_LSW"
                    TB_TFT_B9_B8_B1_Text = "$define TFT_B1               " + TB_TFT_B9_B8_B1.Text.Trim.ToUpper + vbCrLf
            End Select
        End If
        UpdateTextBoxOutputText()
    End Sub
    ''' <summary>
    ''' Gives TFT_B8 (PAR_HSW), TFT_B7 (PAR_FSW) or TFT_B0 (PAR_LSW). This is the lowest bit of the
    ''' low byte in PAR_LSW.
    ''' </summary>
    Private Sub TB_TFT_B8_B7_B0_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TB_TFT_B8_B7_B0.TextChanged
        If CB_TFT_IC.SelectedIndex > -1 Then
            Select Case CB_TFT_COM.SelectedItem
                Case "PAR_FSW"
                    TB_TFT_B8_B7_B0_Text = "$define TFT_B7               " + TB_TFT_B8_B7_B0.Text.Trim.ToUpper + vbCrLf
                Case "PAR_HSW"
                    TB_TFT_B8_B7_B0_Text = "$define TFT_B8               " + TB_TFT_B8_B7_B0.Text.Trim.ToUpper + vbCrLf
                Case "PAR_LSW"
                    TB_TFT_B8_B7_B0_Text = "$define TFT_B0               " + TB_TFT_B8_B7_B0.Text.Trim.ToUpper + vbCrLf
            End Select
        End If
        UpdateTextBoxOutputText()
    End Sub

    ''' <summary>
    ''' Only the full-word mode PAR_FSW uses this box. In any other mode the field is not touched,
    ''' but the output is still refreshed.
    ''' </summary>
    Private Sub TB_TFT_B6_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TB_TFT_B6.TextChanged
        If CB_TFT_IC.SelectedIndex > -1 Then
            Select Case CB_TFT_COM.SelectedItem
                Case "PAR_FSW"
                    TB_TFT_B6_Text = "$define TFT_B6               " + TB_TFT_B6.Text.Trim.ToUpper + vbCrLf
            End Select
        End If
        UpdateTextBoxOutputText()
    End Sub

    ''' <summary>
    ''' Bit 5 exists only in PAR_FSW. In other modes the stored text stays as it was.
    ''' </summary>
    Private Sub TB_TFT_B5_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TB_TFT_B5.TextChanged
        If CB_TFT_IC.SelectedIndex > -1 Then
            Select Case CB_TFT_COM.SelectedItem
                Case "PAR_FSW"
                    TB_TFT_B5_Text = "$define TFT_B5               " + TB_TFT_B5.Text.Trim.ToUpper + vbCrLf
            End Select
        End If
        UpdateTextBoxOutputText()
    End Sub


    ''' <summary>
    ''' Like the slow-speed box, this one does two jobs. It is bit 4 in PAR_FSW and the fast SPI
    ''' speed setting in SPI modes. Each branch blanks the field that belongs to the other meaning.
    ''' </summary>
    Private Sub TB_TFT_B4_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TB_TFT_B4.TextChanged
        If CB_TFT_IC.SelectedIndex > -1 Then
            Select Case CB_TFT_COM.SelectedItem
                Case "PAR_FSW"
                    TB_TFT_B4_Text = "$define TFT_B4               " + TB_TFT_B4.Text.Trim.ToUpper + vbCrLf
                    TB_TFT_B4_SPI_FAST_Text = ""
                ' In SPI modes the parallel bit line is removed. TFT_COM_Fast is written only
                ' while the box is enabled, so a disabled box leaves the previous fast-speed text
                ' in place.
                Case "SPI_1", "SPI_2", "SPI_SW"
                    TB_TFT_B4_Text = ""
                    If TB_TFT_B4.IsEnabled Then
                        TB_TFT_B4_SPI_FAST_Text = "$define TFT_COM_Fast         " + TB_TFT_B4.Text.Trim.ToUpper + vbCrLf
                    End If
            End Select
        End If
        UpdateTextBoxOutputText()
    End Sub

End Class
