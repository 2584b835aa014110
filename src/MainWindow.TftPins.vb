' Turns the TFT pin names typed into the RST, CS, DC and MOSI/WR text boxes into "$define" lines
' for the selected display controller and bus. Each TextChanged handler first checks that both a
' controller and a bus are selected. It then picks the define name that controller uses and stores
' the line in a matching field such as TB_TFT_RST_Text. Finally it calls UpdateTextBoxOutputText,
' so the output is rebuilt from those fields. Until both combo boxes have a selection, or while
' the controller matches none of the listed cases, typing leaves the stored line and the output
' unchanged.
Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Windows.Controls
Imports Microsoft.Win32

Partial Public Class MainWindow
    Inherits Window

    ''' <summary>
    ''' Rebuilds the reset-pin define whenever the RST text changes. The stored field keeps its
    ''' previous text when the guard below fails.
    ''' </summary>
    Private Sub TB_TFT_RST_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TB_TFT_RST.TextChanged
        ' SelectedIndex is -1 while a combo box has no selection, so no define is written until
        ' the user has chosen both a controller and a bus.
        If CB_TFT_IC.SelectedIndex > -1 AndAlso CB_TFT_COM.SelectedIndex > -1 Then
            ' SelectedItem is compared as a string. A controller name missing from every Case
            ' falls through without updating the field or refreshing the output.
            Select Case CB_TFT_IC.SelectedItem
                Case "GC9A01", "GC9D01", "GC9107", "GC9307", "GC9203", "ILI9225", "ILI9342", "NV3007", "NV3023B", "NV3030B", "ST7735", "ST7735S", "ST7789", "ST7789V", "ILI9341", "ILI9488", "JD9853"
                    ' The pin text is trimmed and upper-cased, so an entry of " pb0 " becomes
                    ' "$define TFT_RESET            PB0" followed by CR/LF.
                    TB_TFT_RST_Text = "$define TFT_RESET            " & TB_TFT_RST.Text.Trim.ToUpper & vbCrLf
                    UpdateTextBoxOutputText()
                    Return
                Case "ILI9225B", "ILI9486", "NT35510"
                    TB_TFT_RST_Text = "$define TFT_RESET            " & TB_TFT_RST.Text.Trim.ToUpper & vbCrLf
                    UpdateTextBoxOutputText()
                    Return
                ' For ST7796S the bus is checked, but the SPI branch and every other bus write the
                ' same TFT_RESET line.
                Case "ST7796S"
                    Select Case CB_TFT_COM.SelectedItem
                        Case "SPI_SW", "SPI_1", "SPI_2"
                            TB_TFT_RST_Text = "$define TFT_RESET            " & TB_TFT_RST.Text.Trim.ToUpper & vbCrLf
                            UpdateTextBoxOutputText()
                            Return
                        Case Else
                            TB_TFT_RST_Text = "$define TFT_RESET            " & TB_TFT_RST.Text.Trim.ToUpper & vbCrLf
                            UpdateTextBoxOutputText()
                            Return
                    End Select
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Same scheme as the reset handler, producing the TFT_CS line from the CS text box into
    ''' TB_TFT_CS_Text.
    ''' </summary>
    Private Sub TB_TFT_CS_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TB_TFT_CS.TextChanged
        If CB_TFT_IC.SelectedIndex > -1 AndAlso CB_TFT_COM.SelectedIndex > -1 Then
            Select Case CB_TFT_IC.SelectedItem
                Case "GC9A01", "GC9D01", "GC9107", "GC9307", "GC9203", "ILI9225", "ILI9342", "NV3007", "NV3023B", "NV3030B", "ST7735", "ST7735S", "ST7789", "ST7789V", "ILI9341", "ILI9488", "JD9853"
                    TB_TFT_CS_Text = "$define TFT_CS               " & TB_TFT_CS.Text.Trim.ToUpper & vbCrLf
                    UpdateTextBoxOutputText()
                    Return
                Case "ILI9225B", "ILI9486", "NT35510"
                    TB_TFT_CS_Text = "$define TFT_CS               " & TB_TFT_CS.Text.Trim.ToUpper & vbCrLf
                    UpdateTextBoxOutputText()
                    Return
                ' As with reset, both ST7796S bus branches write the same TFT_CS line.
                Case "ST7796S"
                    Select Case CB_TFT_COM.SelectedItem
                        Case "SPI_SW", "SPI_1", "SPI_2"
                            TB_TFT_CS_Text = "$define TFT_CS               " & TB_TFT_CS.Text.Trim.ToUpper & vbCrLf
                            UpdateTextBoxOutputText()
                            Return
                        Case Else
                            TB_TFT_CS_Text = "$define TFT_CS               " & TB_TFT_CS.Text.Trim.ToUpper & vbCrLf
                            UpdateTextBoxOutputText()
                            Return
                    End Select
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Same scheme again, producing the TFT_DC line into TB_TFT_DC_Text.
    ''' </summary>
    Private Sub TB_TFT_DC_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TB_TFT_DC.TextChanged
        If CB_TFT_IC.SelectedIndex > -1 AndAlso CB_TFT_COM.SelectedIndex > -1 Then
            Select Case CB_TFT_IC.SelectedItem
                Case "GC9A01", "GC9D01", "GC9107", "GC9307", "GC9203", "ILI9225", "ILI9342", "NV3007", "NV3023B", "NV3030B", "ST7735", "ST7735S", "ST7789", "ST7789V", "ILI9341", "ILI9488", "JD9853"
                    TB_TFT_DC_Text = "$define TFT_DC               " & TB_TFT_DC.Text.Trim.ToUpper & vbCrLf
                    UpdateTextBoxOutputText()
                    Return
                Case "ILI9225B", "ILI9486", "NT35510"
                    TB_TFT_DC_Text = "$define TFT_DC               " & TB_TFT_DC.Text.Trim.ToUpper & vbCrLf
                    UpdateTextBoxOutputText()
                    Return
                Case "ST7796S"
                    Select Case CB_TFT_COM.SelectedItem
                        Case "SPI_SW", "SPI_1", "SPI_2"
                            TB_TFT_DC_Text = "$define TFT_DC               " & TB_TFT_DC.Text.Trim.ToUpper & vbCrLf
                            UpdateTextBoxOutputText()
                            Return
                        Case Else
                            TB_TFT_DC_Text = "$define TFT_DC               " & TB_TFT_DC.Text.Trim.ToUpper & vbCrLf
                            UpdateTextBoxOutputText()
                            Return
                    End Select
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Unlike the other handlers, the define name depends on the controller and bus. SPI-style
    ''' cases emit TFT_MOSI plus an underscore-prefixed alias, while the parallel cases emit TFT_WR.
    ''' </summary>
    Private Sub TB_TFT_MOSI_WR_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TB_TFT_MOSI_WR.TextChanged
        If CB_TFT_IC.SelectedIndex > -1 AndAlso CB_TFT_COM.SelectedIndex > -1 Then
            Select Case CB_TFT_IC.SelectedItem
                ' This group leaves out ILI9341, ILI9488 and ST7789V, which the other handlers
                ' include. Those three get a separate MOSI-only branch below.
                Case "GC9A01", "GC9D01", "GC9107", "GC9307", "GC9203", "ILI9225", "ILI9342", "NV3007", "NV3023B", "NV3030B", "ST7735", "ST7735S", "ST7789", "JD9853"
                    ' For these controllers the MISO pin is forced to match MOSI. Assigning Text
                    ' raises the MISO box's own TextChanged event whenever the value actually
                    ' differs.
                    TB_TFT_MISO_RD.Text = TB_TFT_MOSI_WR.Text
                    TB_TFT_MOSI_WR_Text = "$define TFT_MOSI             " & TB_TFT_MOSI_WR.Text.Trim.ToUpper & vbCrLf
                    ' The alias prefixes both the name and the value with an underscore. For
                    ' example, "pa7" yields "$define _TFT_MOSI            _PA7".
                    TB_TFT_MOSI_WR_Text += "$define _TFT_MOSI            _" & TB_TFT_MOSI_WR.Text.Trim.ToUpper & vbCrLf
                    ' The MISO lines are built from the MISO box after the copy above, so they
                    ' always carry the same pin as MOSI.
                    TB_TFT_MISO_RD_Text = "$define TFT_MISO             " & TB_TFT_MISO_RD.Text.Trim.ToUpper & vbCrLf
                    TB_TFT_MISO_RD_Text += "$define _TFT_MISO            _" & TB_TFT_MISO_RD.Text.Trim.ToUpper & vbCrLf
                    UpdateTextBoxOutputText()
                    Return
                ' These controllers keep MISO independent, so only the MOSI pair is written and
                ' TB_TFT_MISO_RD_Text is left as it was.
                Case "ILI9341", "ILI9488", "ST7789V"
                    TB_TFT_MOSI_WR_Text = "$define TFT_MOSI             " & TB_TFT_MOSI_WR.Text.Trim.ToUpper & vbCrLf
                    TB_TFT_MOSI_WR_Text += "$define _TFT_MOSI            _" & TB_TFT_MOSI_WR.Text.Trim.ToUpper & vbCrLf
                    UpdateTextBoxOutputText()
                    Return
                ' For these controllers the same text box supplies the write strobe. It emits a
                ' single TFT_WR line with no underscore alias.
                Case "ILI9225B", "ILI9486", "NT35510"
                    TB_TFT_MOSI_WR_Text = "$define TFT_WR               " & TB_TFT_MOSI_WR.Text.Trim.ToUpper & vbCrLf
                    UpdateTextBoxOutputText()
                    Return
                ' ST7796S is the only controller whose define name here depends on the selected
                ' bus.
                Case "ST7796S"
                    Select Case CB_TFT_COM.SelectedItem
                        Case "SPI_SW", "SPI_1", "SPI_2"
                            TB_TFT_MOSI_WR_Text = "$define TFT_MOSI             " & TB_TFT_MOSI_WR.Text.Trim.ToUpper & vbCrLf
                            TB_TFT_MOSI_WR_Text += "$define _TFT_MOSI            _" & TB_TFT_MOSI_WR.Text.Trim.ToUpper & vbCrLf
                            UpdateTextBoxOutputText()
                            Return
                        ' Any bus other than the three SPI options is handled like the parallel
                        ' controllers and yields TFT_WR.
                        Case Else
                            TB_TFT_MOSI_WR_Text = "$define TFT_WR               " & TB_TFT_MOSI_WR.Text.Trim.ToUpper & vbCrLf
                            UpdateTextBoxOutputText()
                            Return
                    End Select
            End Select
        End If
    End Sub

End Class
