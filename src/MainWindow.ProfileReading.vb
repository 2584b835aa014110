' Rebuilds the window's settings from the saved profile in SaveProfileText, one "key = value" line
' at a time. Each line is tested against a fixed chain of control names. A match copies the value
' into that control's SelectedIndex or Text and then calls the control's own selection or
' text-changed handler. Because every handler fires as soon as its line is read, the order of
' lines in the profile decides the order of those side effects. Lines that start with Include are
' handled separately to re-register SND and BDF font files through shared counters, added-flag
' arrays and define strings, which the font resets prepare before the loop.
Imports System.Text.RegularExpressions
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives

Partial Public Class MainWindow
    Inherits Window

    Public Sub ReadAndApplyProfile()
        ' Splitting breaks only at the exact Environment.NewLine sequence, so a profile saved with
        ' other line endings would arrive as one long line. RemoveEmptyEntries drops blank lines
        ' so they never reach the matching chain.
        Dim profileLines As String() = SaveProfileText.Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
        ' The TFT interface list is emptied before any line is applied. A later CB_TFT_COM index
        ' therefore points into whatever items the handlers run earlier in the profile have put
        ' back into this list.
        CB_TFT_COM.Items.Clear()


        ' Starting both font states from a reset matters because the Include handling below
        ' toggles: a font whose added flag is already 1 is removed instead of added. A fresh start
        ' lets each Include line register its font.
        ResetFontSnd()
        ResetFontBdf()

        ' Each line takes at most one branch of the ElseIf chain, chosen by the first key it
        ' contains (ordinal, case-sensitive Contains). It is then checked separately for an
        ' Include directive. A line that matches no key and does not start with Include is
        ' ignored.
        For Each line In profileLines
            If line.Contains("CB_MCU") Then
                ' The pattern finds an "=" followed by optional spaces and an optionally signed
                ' integer, and ignores anything after the digits; for example "CB_MCU = 2 ' note"
                ' yields 2. A value of -1 survives the round trip. A number too large for Integer
                ' makes Integer.Parse throw OverflowException, which leaves this method and stops
                ' the load at that line.
                Dim match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    ' The index is applied as read; nothing here checks it against the number of
                    ' items in CB_MCU.
                    CB_MCU.SelectedIndex = Integer.Parse(match.Groups(1).Value)
                    ' The selection handler is called right after the index is set, so its effects
                    ' are in place before the next profile line is read.
                    CB_MCU_SelectionHandle()
                End If

            ElseIf line.Contains("CB_TFT_IC") Then
                ' The IC is stored by name rather than by index. "(.+)" takes the rest of the line
                ' after the "=" and spaces, so any trailing text becomes part of the name and then
                ' prevents a match.
                Dim match = Regex.Match(line, "=\s*(.+)")
                If match.Success Then
                    Dim savedIC As String = match.Groups(1).Value.Trim()
                    For Each item In CB_TFT_IC.Items
                        ' Items are compared by their ToString text, ignoring case, and the first
                        ' equal item wins. If none matches, the previous selection stays, but the
                        ' handler below still runs on it.
                        If String.Equals(item.ToString(), savedIC, StringComparison.OrdinalIgnoreCase) Then
                            CB_TFT_IC.SelectedItem = item
                            Exit For
                        End If
                    Next
                    CB_TFT_IC_SelectionHandle()
                End If


            ElseIf line.Contains("TB_TFT_Width") Then
                Dim match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    ' Numeric fields store only the matched digits, so "TB_TFT_Width = 320px"
                    ' becomes "320". The text-changed handler is then called directly with a
                    ' synthesized TextChangedEventArgs that carries UndoAction.None.
                    TB_TFT_Width.Text = match.Groups(1).Value
                    TB_TFT_Width_TextChanged(TB_TFT_Width, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_TFT_Height") Then
                Dim match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    TB_TFT_Height.Text = match.Groups(1).Value
                    TB_TFT_Height_TextChanged(TB_TFT_Height, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_Width_Offset") Then
                Dim match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    TB_Width_Offset.Text = match.Groups(1).Value
                    TB_Width_Offset_TextChanged(TB_Width_Offset, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_Height_Offset") Then
                Dim match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    TB_Height_Offset.Text = match.Groups(1).Value
                    TB_Height_Offset_TextChanged(TB_Height_Offset, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("CB_TFT_COM") Then
                Dim match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    CB_TFT_COM.SelectedIndex = Integer.Parse(match.Groups(1).Value)
                    CB_TFT_COM_SelectionHandle()
                End If

            ElseIf line.Contains("TB_TFT_RST") Then
                ' Pin fields here use "(.+)", which needs at least one character after the "=" and
                ' spaces. A line ending right at "=" does not match, so the textbox keeps its
                ' earlier value. A single trailing space is enough to match, and after Trim the
                ' field becomes empty.
                Dim match = Regex.Match(line, "=\s*(.+)")
                If match.Success Then
                    TB_TFT_RST.Text = match.Groups(1).Value.Trim()
                    TB_TFT_RST_TextChanged(TB_TFT_RST, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_TFT_CS") Then
                Dim match = Regex.Match(line, "=\s*(.+)")
                If match.Success Then
                    TB_TFT_CS.Text = match.Groups(1).Value.Trim()
                    TB_TFT_CS_TextChanged(TB_TFT_CS, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_TFT_DC") Then
                Dim match = Regex.Match(line, "=\s*(.+)")
                If match.Success Then
                    TB_TFT_DC.Text = match.Groups(1).Value.Trim()
                    TB_TFT_DC_TextChanged(TB_TFT_DC, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_TFT_MOSI_WR") Then
                Dim match = Regex.Match(line, "=\s*(.+)")
                If match.Success Then
                    TB_TFT_MOSI_WR.Text = match.Groups(1).Value.Trim()
                    TB_TFT_MOSI_WR_TextChanged(TB_TFT_MOSI_WR, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_TFT_MISO_RD") Then
                Dim match = Regex.Match(line, "=\s*(.+)")
                If match.Success Then
                    TB_TFT_MISO_RD.Text = match.Groups(1).Value.Trim()
                    TB_TFT_MISO_RD_TextChanged(TB_TFT_MISO_RD, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_TFT_SCLK_HB_LB_B15") Then
                Dim match = Regex.Match(line, "=\s*(.+)")
                If match.Success Then
                    TB_TFT_SCLK_HB_LB_B15.Text = match.Groups(1).Value.Trim()
                    TB_TFT_SCLK_HB_LB_B15_TextChanged(TB_TFT_SCLK_HB_LB_B15, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_TFT_LB_B15_B14_B7") Then
                ' From here on, many text fields use "(.*)", which also matches an empty value. So
                ' "TB_TFT_LB_B15_B14_B7 =" clears the textbox and still fires its handler.
                Dim match = Regex.Match(line, "=\s*(.*)")
                If match.Success Then
                    TB_TFT_LB_B15_B14_B7.Text = match.Groups(1).Value.Trim()
                    TB_TFT_LB_B15_B14_B7_TextChanged(TB_TFT_LB_B15_B14_B7, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_TFT_B14_B13_B6") Then
                Dim match = Regex.Match(line, "=\s*(.*)")
                If match.Success Then
                    TB_TFT_B14_B13_B6.Text = match.Groups(1).Value.Trim()
                    TB_TFT_B14_B13_B6_TextChanged(TB_TFT_B14_B13_B6, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_TFT_B13_B12_B5") Then
                Dim match = Regex.Match(line, "=\s*(.*)")
                If match.Success Then
                    TB_TFT_B13_B12_B5.Text = match.Groups(1).Value.Trim()
                    TB_TFT_B13_B12_B5_TextChanged(TB_TFT_B13_B12_B5, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_TFT_B12_B11_B4") Then
                Dim match = Regex.Match(line, "=\s*(.*)")
                If match.Success Then
                    TB_TFT_B12_B11_B4.Text = match.Groups(1).Value.Trim()
                    TB_TFT_B12_B11_B4_TextChanged(TB_TFT_B12_B11_B4, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_TFT_B11_B10_B3") Then
                Dim match = Regex.Match(line, "=\s*(.*)")
                If match.Success Then
                    TB_TFT_B11_B10_B3.Text = match.Groups(1).Value.Trim()
                    TB_TFT_B11_B10_B3_TextChanged(TB_TFT_B11_B10_B3, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_TFT_B10_B9_B2") Then
                Dim match = Regex.Match(line, "=\s*(.*)")
                If match.Success Then
                    TB_TFT_B10_B9_B2.Text = match.Groups(1).Value.Trim()
                    TB_TFT_B10_B9_B2_TextChanged(TB_TFT_B10_B9_B2, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_TFT_B9_B8_B1") Then
                Dim match = Regex.Match(line, "=\s*(.*)")
                If match.Success Then
                    TB_TFT_B9_B8_B1.Text = match.Groups(1).Value.Trim()
                    TB_TFT_B9_B8_B1_TextChanged(TB_TFT_B9_B8_B1, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_TFT_B8_B7_B0") Then
                Dim match = Regex.Match(line, "=\s*(.*)")
                If match.Success Then
                    TB_TFT_B8_B7_B0.Text = match.Groups(1).Value.Trim()
                    TB_TFT_B8_B7_B0_TextChanged(TB_TFT_B8_B7_B0, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_TFT_B6") Then
                ' The single-bit keys must stay below the combined keys because Contains is a
                ' substring test. "TB_TFT_B14_B13_B6", "TB_TFT_B12_B11_B4" and "TB_TFT_B10_B9_B2"
                ' all contain "TB_TFT_B1". Moving the TB_TFT_B1 branch above them would send those
                ' lines into TB_TFT_B1.
                Dim match = Regex.Match(line, "=\s*(.*)")
                If match.Success Then
                    TB_TFT_B6.Text = match.Groups(1).Value.Trim()
                    TB_TFT_B6_TextChanged(TB_TFT_B6, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_TFT_B5") Then
                Dim match = Regex.Match(line, "=\s*(.*)")
                If match.Success Then
                    TB_TFT_B5.Text = match.Groups(1).Value.Trim()
                    TB_TFT_B5_TextChanged(TB_TFT_B5, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_TFT_B4") Then
                Dim match = Regex.Match(line, "=\s*(.*)")
                If match.Success Then
                    TB_TFT_B4.Text = match.Groups(1).Value.Trim()
                    TB_TFT_B4_TextChanged(TB_TFT_B4, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_TFT_B3") Then
                Dim match = Regex.Match(line, "=\s*(.*)")
                If match.Success Then
                    TB_TFT_B3.Text = match.Groups(1).Value.Trim()
                    TB_TFT_B3_TextChanged(TB_TFT_B3, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_TFT_B2") Then
                Dim match = Regex.Match(line, "=\s*(.*)")
                If match.Success Then
                    TB_TFT_B2.Text = match.Groups(1).Value.Trim()
                    TB_TFT_B2_TextChanged(TB_TFT_B2, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_TFT_B1") Then
                Dim match = Regex.Match(line, "=\s*(.*)")
                If match.Success Then
                    TB_TFT_B1.Text = match.Groups(1).Value.Trim()
                    TB_TFT_B1_TextChanged(TB_TFT_B1, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_TFT_B0") Then
                Dim match = Regex.Match(line, "=\s*(.*)")
                If match.Success Then
                    TB_TFT_B0.Text = match.Groups(1).Value.Trim()
                    TB_TFT_B0_TextChanged(TB_TFT_B0, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("CB_Touch_IC") Then
                Dim match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    CB_Touch_IC.SelectedIndex = Integer.Parse(match.Groups(1).Value)
                    CB_Touch_IC_SelectionHandle()
                End If

            ElseIf line.Contains("CB_Touch_COM") Then
                Dim match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    ' Only the index is set for the touch interface. Unlike the other combo boxes,
                    ' no handler follows, so nothing else is refreshed from this line.
                    CB_Touch_COM.SelectedIndex = Integer.Parse(match.Groups(1).Value)
                End If

            ElseIf line.Contains("TB_T_CS") Then
                Dim match = Regex.Match(line, "=\s*(.*)")
                If match.Success Then
                    TB_T_CS.Text = match.Groups(1).Value.Trim()
                    TB_T_CS_TextChanged(TB_T_CS, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_T_IRQ") Then
                Dim match = Regex.Match(line, "=\s*(.*)")
                If match.Success Then
                    TB_T_IRQ.Text = match.Groups(1).Value.Trim()
                    TB_T_IRQ_TextChanged(TB_T_IRQ, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_T_MOSI") Then
                Dim match = Regex.Match(line, "=\s*(.*)")
                If match.Success Then
                    TB_T_MOSI.Text = match.Groups(1).Value.Trim()
                    TB_T_MOSI_TextChanged(TB_T_MOSI, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_T_MISO") Then
                Dim match = Regex.Match(line, "=\s*(.*)")
                If match.Success Then
                    TB_T_MISO.Text = match.Groups(1).Value.Trim()
                    TB_T_MISO_TextChanged(TB_T_MISO, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_T_SCLK") Then
                Dim match = Regex.Match(line, "=\s*(.*)")
                If match.Success Then
                    TB_T_SCLK.Text = match.Groups(1).Value.Trim()
                    TB_T_SCLK_TextChanged(TB_T_SCLK, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If
            ElseIf line.Contains("TB_T_Z_Threshold") Then
                ' Touch tuning values keep only the leading integer: "TB_T_Z_Threshold = 350.5"
                ' stores "350".
                Dim match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    TB_T_Z_Threshold.Text = match.Groups(1).Value
                    TB_T_Z_Threshold_TextChanged(TB_T_Z_Threshold, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_T_Average_Points") Then
                Dim match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    TB_T_Average_Points.Text = match.Groups(1).Value
                    TB_T_Average_Points_TextChanged(TB_T_Average_Points, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_T_Median_Distance") Then
                Dim match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    TB_T_Median_Distance.Text = match.Groups(1).Value
                    TB_T_Median_Distance_TextChanged(TB_T_Median_Distance, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("CB_SD_Card") Then
                Dim match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    CB_SD_Card.SelectedIndex = Integer.Parse(match.Groups(1).Value)
                    ' The SD card, FAT and interface combo boxes each run their handler right
                    ' after their index is set. A profile listing CB_SD_COM before CB_SD_Card
                    ' therefore runs the interface handler first.
                    CB_SD_Card_SelectionHandle()
                End If

            ElseIf line.Contains("CB_SD_FAT") Then
                Dim match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    CB_SD_FAT.SelectedIndex = Integer.Parse(match.Groups(1).Value)
                    CB_SD_FAT_SelectionHandle()
                End If

            ElseIf line.Contains("CB_SD_COM") Then
                Dim match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    CB_SD_COM.SelectedIndex = Integer.Parse(match.Groups(1).Value)
                    CB_SD_COM_SelectionHandle()
                End If

            ElseIf line.Contains("TB_SD_CS") Then
                Dim match = Regex.Match(line, "=\s*(.*)")
                If match.Success Then
                    TB_SD_CS.Text = match.Groups(1).Value.Trim()
                    TB_SD_CS_TextChanged(TB_SD_CS, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_SD_MOSI") Then
                Dim match = Regex.Match(line, "=\s*(.*)")
                If match.Success Then
                    TB_SD_MOSI.Text = match.Groups(1).Value.Trim()
                    TB_SD_MOSI_TextChanged(TB_SD_MOSI, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_SD_MISO") Then
                Dim match = Regex.Match(line, "=\s*(.*)")
                If match.Success Then
                    TB_SD_MISO.Text = match.Groups(1).Value.Trim()
                    TB_SD_MISO_TextChanged(TB_SD_MISO, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_SD_SCLK") Then
                Dim match = Regex.Match(line, "=\s*(.*)")
                If match.Success Then
                    TB_SD_SCLK.Text = match.Groups(1).Value.Trim()
                    TB_SD_SCLK_TextChanged(TB_SD_SCLK, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("CB_MEM_MAIN") Then
                Dim match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    CB_MEM_MAIN.SelectedIndex = Integer.Parse(match.Groups(1).Value)
                    CB_MEM_MAIN_SelectionHandle()
                End If

            ElseIf line.Contains("CB_MEM_COM") Then
                Dim match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    CB_MEM_COM.SelectedIndex = Integer.Parse(match.Groups(1).Value)
                    CB_MEM_COM_SelectionHandle()
                End If

            ElseIf line.Contains("TB_MEM_CS") Then
                Dim match = Regex.Match(line, "=\s*(.*)")
                If match.Success Then
                    TB_MEM_CS.Text = match.Groups(1).Value.Trim()
                    TB_MEM_CS_TextChanged(TB_MEM_CS, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_MEM_MOSI") Then
                Dim match = Regex.Match(line, "=\s*(.*)")
                If match.Success Then
                    TB_MEM_MOSI.Text = match.Groups(1).Value.Trim()
                    TB_MEM_MOSI_TextChanged(TB_MEM_MOSI, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_MEM_MISO") Then
                Dim match = Regex.Match(line, "=\s*(.*)")
                If match.Success Then
                    TB_MEM_MISO.Text = match.Groups(1).Value.Trim()
                    TB_MEM_MISO_TextChanged(TB_MEM_MISO, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_MEM_SCLK") Then
                Dim match = Regex.Match(line, "=\s*(.*)")
                If match.Success Then
                    TB_MEM_SCLK.Text = match.Groups(1).Value.Trim()
                    TB_MEM_SCLK_TextChanged(TB_MEM_SCLK, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_MEM_Page_Size") Then
                Dim match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    ' Memory geometry values are kept as the text of the matched digits, with any
                    ' minus sign kept. So "-1" reaches the handler unchanged.
                    TB_MEM_Page_Size.Text = match.Groups(1).Value
                    TB_MEM_Page_Size_TextChanged(TB_MEM_Page_Size, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_MEM_Sector_Size") Then
                Dim match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    TB_MEM_Sector_Size.Text = match.Groups(1).Value
                    TB_MEM_Sector_Size_TextChanged(TB_MEM_Sector_Size, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_MEM_Sector_Count") Then
                Dim match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    TB_MEM_Sector_Count.Text = match.Groups(1).Value
                    TB_MEM_Sector_Count_TextChanged(TB_MEM_Sector_Count, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_MEM_File_Count") Then
                Dim match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    TB_MEM_File_Count.Text = match.Groups(1).Value
                    TB_MEM_File_Count_TextChanged(TB_MEM_File_Count, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If
            ElseIf line.Contains("TB_MEM_Write_Delay") Then
                Dim match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    TB_MEM_Write_Delay.Text = match.Groups(1).Value
                    TB_MEM_Write_Delay_TextChanged(TB_MEM_Write_Delay, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_Sprites_BufferSize") Then
                ' Sprite buffer fields use "(.*)" instead of the integer pattern. Whatever follows
                ' the "=" is stored trimmed, non-numeric text included, and passed to the handler
                ' as is.
                Dim match = Regex.Match(line, "=\s*(.*)")
                If match.Success Then
                    TB_Sprites_BufferSize.Text = match.Groups(1).Value.Trim()
                    TB_Sprites_BufferSize_TextChanged(TB_Sprites_BufferSize, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_Sprites_BufferNumber") Then
                Dim match = Regex.Match(line, "=\s*(.*)")
                If match.Success Then
                    TB_Sprites_BufferNumber.Text = match.Groups(1).Value.Trim()
                    TB_Sprites_BufferNumber_TextChanged(TB_Sprites_BufferNumber, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("CB_Pixel_Check") Then
                Dim match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    CB_Pixel_Check.SelectedIndex = Integer.Parse(match.Groups(1).Value)
                    CB_Pixel_Check_SelectionHandle()
                End If

            ElseIf line.Contains("CB_Font_SND") Then
                ' An index applied here fires before any Include line that follows. A later
                ' Include line selects by item name, so the final SND selection comes from
                ' whichever of the two appears last in the profile.
                Dim match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    CB_Font_SND.SelectedIndex = Integer.Parse(match.Groups(1).Value)
                    CB_Font_SND_SelectionHandle()
                End If

            ElseIf line.Contains("CB_Font_Smooth") Then
                ' The Include handling below reads CB_Font_Smooth.SelectedIndex when it adds an
                ' SND font. For the smoothing define to follow this line, this line must come
                ' before that Include line. Smoothing is refreshed through its drop-down handler,
                ' not a selection handler.
                Dim match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    CB_Font_Smooth.SelectedIndex = Integer.Parse(match.Groups(1).Value)
                    CB_Font_Smooth_DropDownHandle()
                End If

            ElseIf line.Contains("TB_Font_H_Space") Then
                Dim match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    TB_Font_H_Space.Text = match.Groups(1).Value
                    TB_Font_H_Space_TextChanged(TB_Font_H_Space, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("TB_Font_V_Space") Then
                Dim match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    TB_Font_V_Space.Text = match.Groups(1).Value
                    TB_Font_V_Space_TextChanged(TB_Font_V_Space, New TextChangedEventArgs(TextBoxBase.TextChangedEvent, UndoAction.None))
                End If

            ElseIf line.Contains("CB_Font_BDF") Then
                Dim match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    CB_Font_BDF.SelectedIndex = Integer.Parse(match.Groups(1).Value)
                    CB_Font_BDF_SelectionHandle()
                End If


            ElseIf line.Contains("CB_Sprites") Then
                Dim match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    CB_Sprites.SelectedIndex = Integer.Parse(match.Groups(1).Value)
                    ' CB_Sprites is the last key in the chain. Its change is applied through
                    ' HandleSpriteSelectionChange rather than a handler named after the control.
                    HandleSpriteSelectionChange()
                End If
            End If
            ' Include detection runs for every line, even one that already matched a key above. It
            ' only considers lines that start with Include after trimming, ignoring case.
            If line.Trim().StartsWith("Include", StringComparison.OrdinalIgnoreCase) Then
                ' The pattern needs a path segment Fonts\SND\ or Fonts\BDF\ (case-sensitive) and a
                ' file name ending in .inc directly before a closing quote. For example, Include
                ' "TftLib\Fonts\SND\Small.inc" gives type SND and name Small.inc. Any other
                ' Include line is left alone.
                Dim fontMatch = Regex.Match(line, "Fonts\\(SND|BDF)\\([^""]+\.inc)""")
                If fontMatch.Success Then
                    Dim fontType As String = fontMatch.Groups(1).Value ' SND or BDF
                    Dim fontName As String = fontMatch.Groups(2).Value ' Font name
                    If fontType = "SND" Then
                        ' The font is selected by name before the guard below, so the selection is
                        ' attempted whatever TftUsed holds.
                        CB_Font_SND.SelectedItem = fontName
                        ' Fonts are only registered when TftUsed is 1 and the name is in the
                        ' list. Otherwise no define text is built.
                        If TftUsed = 1 AndAlso CB_Font_SND.Items.Contains(fontName) Then
                            ' Index 0 is handled as a request to clear all SND fonts through
                            ' ResetFontSnd, not as a file to register.
                            If CB_Font_SND.SelectedIndex = 0 Then
                                ResetFontSnd()
                            Else
                                ' SndFontAddedArray works as a per-index toggle: 0 means the font
                                ' is not registered, 1 means it is. The same Include seen twice
                                ' adds the font and then removes it. SndFontUsed goes 0 to 1 and
                                ' back to 0, and the flag goes 0 to 1 and back to 0.
                                If SndFontAddedArray(CB_Font_SND.SelectedIndex) = 0 Then
                                    ' The SND header and FontSNDUsed define are written, and the
                                    ' IC-specific system include is set up, only while the counter
                                    ' is still zero. Fonts added later reuse them.
                                    If SndFontUsed = 0 Then
                                        CB_Font_SND_Text = "'=============== SND FONT ===================" & vbCrLf
                                        CB_Font_SND_Text = CB_Font_SND_Text & "$define FontSNDUsed          1" & vbCrLf
                                        SetSndFontSystemIncludeIcSpecific()
                                    End If
                                    ' GetSndFontMaxValues is called while
                                    ' CB_Font_SND.SelectedIndex still points at the font being
                                    ' added.
                                    GetSndFontMaxValues()
                                    ' The smoothing define follows CB_Font_Smooth as it stands
                                    ' now: index 0 gives FontSmooth 0, and any other index gives
                                    ' 1.
                                    If CB_Font_Smooth.SelectedIndex = 0 Then
                                        CB_Font_Smooth_Text = "$define FontSmooth           0" & vbCrLf
                                    Else
                                        CB_Font_Smooth_Text = "$define FontSmooth           1" & vbCrLf
                                    End If
                                    ' The stored include path is rebuilt from the fixed
                                    ' TftLib\Fonts\SND\ prefix plus the selected item, not copied
                                    ' from the profile line. So "Lib\Fonts\SND\Small.inc" is
                                    ' stored as TftLib\Fonts\SND\Small.inc. The entry sits at the
                                    ' font's index in the combo box.
                                    SndFontFileNameArray(CB_Font_SND.SelectedIndex) = "Include                      " & Chr(34) & "TftLib\Fonts\SND\" & CB_Font_SND.SelectedItem & Chr(34) & vbCrLf
                                    SndFontUsed += 1
                                    SndFontAddedArray(CB_Font_SND.SelectedIndex) = 1
                                Else
                                    ' Removal clears this font's file entry and its sizes, then
                                    ' recomputes the maxima over what is left. With heights 0, 16
                                    ' and 24 and index 2 removed, SndMaxHeight drops from 24 to
                                    ' 16.
                                    SndFontFileNameArray(CB_Font_SND.SelectedIndex) = ""
                                    SndFontUsed -= 1
                                    SndFontAddedArray(CB_Font_SND.SelectedIndex) = 0
                                    SndFontMaxHeightArray(CB_Font_SND.SelectedIndex) = 0
                                    SndFontMaxWidthArray(CB_Font_SND.SelectedIndex) = 0
                                    SndMaxHeight = SndFontMaxHeightArray.Max
                                    ' The recomputed maxima are written back into the spacing
                                    ' textboxes and their define strings. Height goes to
                                    ' TB_Font_V_Space and FontMaxPixels, and width goes to
                                    ' TB_Font_H_Space and FontMaxSpace. This overwrites any value
                                    ' an earlier TB_Font_V_Space or TB_Font_H_Space line set.
                                    TB_Font_V_Space.Text = SndMaxHeight
                                    TB_Font_V_Space_Text = "$define FontMaxPixels        " + TB_Font_V_Space.Text + vbCrLf
                                    SndMaxWidth = SndFontMaxWidthArray.Max
                                    TB_Font_H_Space.Text = SndMaxWidth
                                    TB_Font_H_Space_Text = "$define FontMaxSpace         " + TB_Font_H_Space.Text + vbCrLf
                                End If
                            End If
                        End If
                    ElseIf fontType = "BDF" Then
                        ' BDF fonts go through the same select, guard and toggle steps as SND
                        ' fonts, but keep no size maxima and write no smoothing define.
                        CB_Font_BDF.SelectedItem = fontName
                        If TftUsed = 1 AndAlso CB_Font_BDF.Items.Contains(fontName) Then
                            If CB_Font_BDF.SelectedIndex = 0 Then
                                ResetFontBdf()
                            Else
                                ' As with SND, a second Include of the same BDF font removes it
                                ' again and lowers BdfFontUsed by one.
                                If BdfFontAddedArray(CB_Font_BDF.SelectedIndex) = 0 Then
                                    If BdfFontUsed = 0 Then
                                        CB_Font_BDF_Text = "'=============== BDF FONT ===================" & vbCrLf
                                        CB_Font_BDF_Text += "$define FontBDFUsed          1" & vbCrLf
                                        SetBdfFontSystemIncludeIcSpecific()
                                    End If
                                    ' The path is rebuilt with the fixed TftLib\Fonts\BDF\ prefix,
                                    ' whatever directory the profile line named.
                                    BdfFontFileNameArray(CB_Font_BDF.SelectedIndex) = "Include                      " & Chr(34) & "TftLib\Fonts\BDF\" & CB_Font_BDF.SelectedItem & Chr(34) & vbCrLf
                                    BdfFontUsed += 1
                                    BdfFontAddedArray(CB_Font_BDF.SelectedIndex) = 1
                                Else
                                    ' Removal only clears the file entry, the counter share and
                                    ' the flag. There are no size values to recompute for BDF
                                    ' fonts.
                                    BdfFontFileNameArray(CB_Font_BDF.SelectedIndex) = ""
                                    BdfFontUsed -= 1
                                    BdfFontAddedArray(CB_Font_BDF.SelectedIndex) = 0
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
    End Sub

End Class
