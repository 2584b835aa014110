' Keeps the generated sprite section and the saved and loaded profile files in step with the
' window's controls. HandleSpriteSelectionChange writes the sprite define and, for the chosen TFT
' controller, a pair of sprite include lines into shared fields, then calls
' UpdateTextBoxOutputText to rebuild the output. BuildProfileString flattens control state into
' SaveProfileText as "key = value" lines, and Button_Save_Click writes that text as UTF-8 to a
' file picked under a Profiles folder next to the executable. Button_Open_Click reads such a file
' back into SaveProfileText and hands it to ReadAndApplyProfile, with FileOpened set and TB_Output
' disabled while it runs.
Imports System.Reflection.Emit
Imports System.Windows
Imports System.Windows.Controls

Partial Public Class MainWindow
    Inherits System.Windows.Window

    ''' <summary>
    ''' Has three outcomes: sprites off (index 0) resets everything, sprites on with a controller
    ''' index above 0 sets the define and picks includes, and sprites on with no controller (index 0
    ''' or -1) changes none of the fields, so CB_Sprites_Text and SpritesSystemInclude keep whatever
    ''' they held before. The output is rebuilt in all three cases.
    ''' </summary>
    Private Sub HandleSpriteSelectionChange()
        ' CB_Sprites index 0 means sprites are off, so the define is written as 0 rather than
        ' being left out of the output.
        If CB_Sprites.SelectedIndex = 0 Then
            CB_Sprites_Text = "'================ SPRITES ===================" & vbCrLf
            CB_Sprites_Text = CB_Sprites_Text & "$define SpritesUsed          0" & vbCrLf
            ' Clearing the include string here makes sure no sprite library include lines from an
            ' earlier controller choice remain in the output once sprites are turned off.
            SpritesSystemInclude = ""
            TB_Sprites_BufferSize.Text = ""
            TB_Sprites_BufferNumber.Text = ""

            ' The buffer boxes and their shadow text fields are emptied and locked together, so a
            ' turned-off sprite section carries no buffer values into the output.
            TB_Sprites_BufferSize.IsEnabled = False
            TB_Sprites_BufferNumber.IsEnabled = False
            TB_Sprites_BufferSize_Text = ""
            TB_Sprites_BufferNumber_Text = ""
        ElseIf CB_TFT_IC.SelectedIndex > 0 Then
            CB_Sprites_Text = "'================ SPRITES ===================" & vbCrLf
            CB_Sprites_Text = CB_Sprites_Text & "$define SpritesUsed          1" & vbCrLf
            TB_Sprites_BufferSize.IsEnabled = True
            TB_Sprites_BufferNumber.IsEnabled = True

            If CB_TFT_IC.SelectedIndex > -1 Then
                ' Each matched controller writes Sprites.inc followed by exactly one bus-specific
                ' file: SPI_V1 for most, SPI_V2 for ILI9341 and ST7789V, SPI_V3 for ILI9488,
                ' SPI_V4 for ILI9225, SPI_V5 for GC9D01, PAR_V1 for ILI9486, PAR_V2 for NT35510
                ' and PAR_V3 for ILI9225B. For example, GC9A01 gives the Sprites.inc line plus the
                ' Sprites_SPI_V1.inc line. A name with no Case leaves SpritesSystemInclude as it
                ' was.
                Select Case CB_TFT_IC.SelectedItem
                    ' NOT_USED has an empty body, so it keeps the previous include text instead of
                    ' clearing it.
                    Case "NOT_USED"
                    Case "GC9A01"
                        SpritesSystemInclude = "Include                      ""TftLib\Sprites\Sprites.inc""" & vbCrLf
                        SpritesSystemInclude = SpritesSystemInclude & "Include                      ""TftLib\Sprites\Sprites_SPI_V1.inc""" & vbCrLf
                    Case "GC9D01"
                        SpritesSystemInclude = "Include                      ""TftLib\Sprites\Sprites.inc""" & vbCrLf
                        SpritesSystemInclude = SpritesSystemInclude & "Include                      ""TftLib\Sprites\Sprites_SPI_V5.inc""" & vbCrLf
                    Case "GC9107"
                        SpritesSystemInclude = "Include                      ""TftLib\Sprites\Sprites.inc""" & vbCrLf
                        SpritesSystemInclude = SpritesSystemInclude & "Include                      ""TftLib\Sprites\Sprites_SPI_V1.inc""" & vbCrLf
                    Case "GC9307"
                        SpritesSystemInclude = "Include                      ""TftLib\Sprites\Sprites.inc""" & vbCrLf
                        SpritesSystemInclude = SpritesSystemInclude & "Include                      ""TftLib\Sprites\Sprites_SPI_V1.inc""" & vbCrLf
                    Case "GC9203"
                        SpritesSystemInclude = "Include                      ""TftLib\Sprites\Sprites.inc""" & vbCrLf
                        SpritesSystemInclude = SpritesSystemInclude & "Include                      ""TftLib\Sprites\Sprites_SPI_V1.inc""" & vbCrLf
                    Case "ILI9225"
                        SpritesSystemInclude = "Include                      ""TftLib\Sprites\Sprites.inc""" & vbCrLf
                        SpritesSystemInclude = SpritesSystemInclude & "Include                      ""TftLib\Sprites\Sprites_SPI_V4.inc""" & vbCrLf
                    Case "ILI9225B"
                        SpritesSystemInclude = "Include                      ""TftLib\Sprites\Sprites.inc""" & vbCrLf
                        SpritesSystemInclude = SpritesSystemInclude & "Include                      ""TftLib\Sprites\Sprites_PAR_V3.inc""" & vbCrLf
                    Case "ILI9341"
                        SpritesSystemInclude = "Include                      ""TftLib\Sprites\Sprites.inc""" & vbCrLf
                        SpritesSystemInclude = SpritesSystemInclude & "Include                      ""TftLib\Sprites\Sprites_SPI_V2.inc""" & vbCrLf
                    Case "ILI9342"
                        SpritesSystemInclude = "Include                      ""TftLib\Sprites\Sprites.inc""" & vbCrLf
                        SpritesSystemInclude = SpritesSystemInclude & "Include                      ""TftLib\Sprites\Sprites_SPI_V1.inc""" & vbCrLf
                    Case "ILI9486"
                        SpritesSystemInclude = "Include                      ""TftLib\Sprites\Sprites.inc""" & vbCrLf
                        SpritesSystemInclude = SpritesSystemInclude & "Include                      ""TftLib\Sprites\Sprites_PAR_V1.inc""" & vbCrLf
                    Case "ILI9488"
                        SpritesSystemInclude = "Include                      ""TftLib\Sprites\Sprites.inc""" & vbCrLf
                        SpritesSystemInclude = SpritesSystemInclude & "Include                      ""TftLib\Sprites\Sprites_SPI_V3.inc""" & vbCrLf
                    Case "JD9853"
                        SpritesSystemInclude = "Include                      ""TftLib\Sprites\Sprites.inc""" & vbCrLf
                        SpritesSystemInclude = SpritesSystemInclude & "Include                      ""TftLib\Sprites\Sprites_SPI_V1.inc""" & vbCrLf
                    Case "NV3007"
                        SpritesSystemInclude = "Include                      ""TftLib\Sprites\Sprites.inc""" & vbCrLf
                        SpritesSystemInclude = SpritesSystemInclude & "Include                      ""TftLib\Sprites\Sprites_SPI_V1.inc""" & vbCrLf
                    Case "NV3023B"
                        SpritesSystemInclude = "Include                      ""TftLib\Sprites\Sprites.inc""" & vbCrLf
                        SpritesSystemInclude = SpritesSystemInclude & "Include                      ""TftLib\Sprites\Sprites_SPI_V1.inc""" & vbCrLf
                    Case "NV3030B"
                        SpritesSystemInclude = "Include                      ""TftLib\Sprites\Sprites.inc""" & vbCrLf
                        SpritesSystemInclude = SpritesSystemInclude & "Include                      ""TftLib\Sprites\Sprites_SPI_V1.inc""" & vbCrLf
                    Case "NT35510"
                        SpritesSystemInclude = "Include                      ""TftLib\Sprites\Sprites.inc""" & vbCrLf
                        SpritesSystemInclude = SpritesSystemInclude & "Include                      ""TftLib\Sprites\Sprites_PAR_V2.inc""" & vbCrLf
                    Case "ST7735"
                        SpritesSystemInclude = "Include                      ""TftLib\Sprites\Sprites.inc""" & vbCrLf
                        SpritesSystemInclude = SpritesSystemInclude & "Include                      ""TftLib\Sprites\Sprites_SPI_V1.inc""" & vbCrLf
                    Case "ST7735S"
                        SpritesSystemInclude = "Include                      ""TftLib\Sprites\Sprites.inc""" & vbCrLf
                        SpritesSystemInclude = SpritesSystemInclude & "Include                      ""TftLib\Sprites\Sprites_SPI_V1.inc""" & vbCrLf
                    Case "ST7789"
                        SpritesSystemInclude = "Include                      ""TftLib\Sprites\Sprites.inc""" & vbCrLf
                        SpritesSystemInclude = SpritesSystemInclude & "Include                      ""TftLib\Sprites\Sprites_SPI_V1.inc""" & vbCrLf
                    Case "ST7789V"
                        SpritesSystemInclude = "Include                      ""TftLib\Sprites\Sprites.inc""" & vbCrLf
                        SpritesSystemInclude = SpritesSystemInclude & "Include                      ""TftLib\Sprites\Sprites_SPI_V2.inc""" & vbCrLf
                    Case "ST7796S"
                        ' ST7796S is the only controller whose include depends on the bus choice:
                        ' SPI_SW, SPI_1 or SPI_2 gives SPI_V2, and any other item, including no
                        ' selection, gives PAR_V1.
                        Select Case CB_TFT_COM.SelectedItem
                            Case "SPI_SW", "SPI_1", "SPI_2"
                                SpritesSystemInclude = "Include                      ""TftLib\Sprites\Sprites.inc""" & vbCrLf
                                SpritesSystemInclude = SpritesSystemInclude & "Include                      ""TftLib\Sprites\Sprites_SPI_V2.inc""" & vbCrLf
                            Case Else
                                SpritesSystemInclude = "Include                      ""TftLib\Sprites\Sprites.inc""" & vbCrLf
                                SpritesSystemInclude = SpritesSystemInclude & "Include                      ""TftLib\Sprites\Sprites_PAR_V1.inc""" & vbCrLf
                        End Select
                End Select
            End If
        End If

        ' Runs on every path, so the output text is refreshed even when no sprite field changed.
        UpdateTextBoxOutputText()
    End Sub

    ''' <summary>
    ''' Clears each buffer shadow field when sprites are off, or when sprites are on but the
    ''' matching box is empty; a non-empty box leaves its shadow field untouched. The size and
    ''' number checks are independent, though the early exit ends the method after the number check.
    ''' </summary>
    Public Sub CheckSpriteBuffer()

        If CB_Sprites.SelectedIndex > 0 Then
            If TB_Sprites_BufferSize.Text = "" Then
                TB_Sprites_BufferSize_Text = ""
            End If
        Else
            TB_Sprites_BufferSize_Text = ""
        End If

        If CB_Sprites.SelectedIndex > 0 Then
            If TB_Sprites_BufferNumber.Text = "" Then
                TB_Sprites_BufferNumber_Text = ""
                Exit Sub
            End If
        Else
            TB_Sprites_BufferNumber_Text = ""
        End If

    End Sub

    Private Sub Button_Save_Click(sender As Object, e As RoutedEventArgs) Handles Button_Save.Click

        ' Ask the user where to save the file
        Dim ProfileFolder As String
        ' The Profiles folder sits under the application's base directory and is created on first
        ' use, so the dialog always has an existing starting folder.
        ProfileFolder = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Profiles")
        If Not IO.Directory.Exists(ProfileFolder) Then
            IO.Directory.CreateDirectory(ProfileFolder)
        End If

        Dim dialog As New Microsoft.Win32.SaveFileDialog With {
            .Title = "Save Configuration File",
            .Filter = "INI Files (*.ini)|*.ini|All Files (*.*)|*.*",
            .DefaultExt = ".ini"
        }

        ' Suggested name is "8b-" for MCU index 0 and "16b-" for any other index, then the
        ' controller and bus items. For example, index 0 with ILI9341 on SPI_1 gives
        ' "8b-ILI9341-SPI_1-.ini"; an unselected item adds nothing between its dashes.
        If CB_MCU.SelectedIndex = 0 Then
            dialog.FileName = "8b-" & CB_TFT_IC.SelectedItem & "-" & CB_TFT_COM.SelectedItem & "-.ini"
        Else
            dialog.FileName = "16b-" & CB_TFT_IC.SelectedItem & "-" & CB_TFT_COM.SelectedItem & "-.ini"
        End If
        dialog.InitialDirectory = ProfileFolder

        ' ShowDialog returns a nullable Boolean, and only an explicit True from confirming the
        ' dialog goes on to save; cancel or close writes nothing.
        If dialog.ShowDialog() = True Then
            ' The profile text is built only after the user confirms, so it reflects the controls
            ' as they are at that moment.
            Call BuildProfileString()
            Try
                Dim fullpath As String = dialog.FileName
                Dim filename As String = IO.Path.GetFileName(fullpath)
                ' The extension check ignores case, so "Board.INI" is kept as is, while "board"
                ' becomes "board.ini" in both the path and the name shown in the title.
                If Not fullpath.ToLower.EndsWith(".ini") Then
                    fullpath = fullpath & ".ini"
                    filename = filename & ".ini"
                End If
                ' System.Text.Encoding.UTF8 writes a byte order mark at the start of the file, and
                ' any existing file at the path is overwritten.
                IO.File.WriteAllText(fullpath, SaveProfileText, System.Text.Encoding.UTF8)
                MessageBox.Show("File saved successfully:" & vbCrLf & fullpath, "Save Successful", MessageBoxButton.OK, MessageBoxImage.Information)
                ' The title is updated only after a successful write; on an exception the catch
                ' shows the message and the title keeps its old text.
                Title = "TFT_Graphic_Lib " & version.ToString() & "  -  " & filename
            Catch ex As Exception
                MessageBox.Show("Error saving file: " & ex.Message, "Save Error", MessageBoxButton.OK, MessageBoxImage.Error)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds SaveProfileText from scratch as one "key = value" line per control, using the
    ''' control's name as the key. Combo boxes are stored by SelectedIndex and text boxes by their
    ''' Text, so an empty box gives a line ending in "= ".
    ''' </summary>
    Public Sub BuildProfileString()

        SaveProfileText = "CB_MCU = " & CB_MCU.SelectedIndex & vbCrLf
        ' Unlike the other combo boxes, the controller is stored by its item text rather than its
        ' index, so this line follows the name and not its position in the list.
        SaveProfileText = SaveProfileText & "CB_TFT_IC = " & CB_TFT_IC.SelectedItem & vbCrLf
        SaveProfileText = SaveProfileText & "TB_TFT_Width = " & TB_TFT_Width.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_TFT_Height = " & TB_TFT_Height.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_Width_Offset = " & TB_Width_Offset.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_Height_Offset = " & TB_Height_Offset.Text & vbCrLf

        ' The bus choice is stored by index, so its meaning depends on the order of items in
        ' CB_TFT_COM when the file is read back.
        SaveProfileText = SaveProfileText & "CB_TFT_COM = " & CB_TFT_COM.SelectedIndex & vbCrLf
        SaveProfileText = SaveProfileText & "TB_TFT_RST = " & TB_TFT_RST.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_TFT_CS = " & TB_TFT_CS.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_TFT_DC = " & TB_TFT_DC.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_TFT_MOSI_WR = " & TB_TFT_MOSI_WR.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_TFT_MISO_RD = " & TB_TFT_MISO_RD.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_TFT_SCLK_HB_LB_B15 = " & TB_TFT_SCLK_HB_LB_B15.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_TFT_LB_B15_B14_B7 = " & TB_TFT_LB_B15_B14_B7.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_TFT_B14_B13_B6 = " & TB_TFT_B14_B13_B6.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_TFT_B13_B12_B5 = " & TB_TFT_B13_B12_B5.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_TFT_B12_B11_B4 = " & TB_TFT_B12_B11_B4.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_TFT_B11_B10_B3 = " & TB_TFT_B11_B10_B3.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_TFT_B10_B9_B2 = " & TB_TFT_B10_B9_B2.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_TFT_B9_B8_B1 = " & TB_TFT_B9_B8_B1.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_TFT_B8_B7_B0 = " & TB_TFT_B8_B7_B0.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_TFT_B6 = " & TB_TFT_B6.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_TFT_B5 = " & TB_TFT_B5.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_TFT_B4 = " & TB_TFT_B4.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_TFT_B3 = " & TB_TFT_B3.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_TFT_B2 = " & TB_TFT_B2.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_TFT_B1 = " & TB_TFT_B1.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_TFT_B0 = " & TB_TFT_B0.Text & vbCrLf

        SaveProfileText = SaveProfileText & "CB_Touch_IC = " & CB_Touch_IC.SelectedIndex & vbCrLf
        SaveProfileText = SaveProfileText & "CB_Touch_COM = " & CB_Touch_COM.SelectedIndex & vbCrLf
        SaveProfileText = SaveProfileText & "TB_T_CS = " & TB_T_CS.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_T_IRQ = " & TB_T_IRQ.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_T_MOSI = " & TB_T_MOSI.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_T_MISO = " & TB_T_MISO.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_T_SCLK = " & TB_T_SCLK.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_T_Z_Threshold = " & TB_T_Z_Threshold.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_T_Average_Points = " & TB_T_Average_Points.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_T_Median_Distance = " & TB_T_Median_Distance.Text & vbCrLf

        SaveProfileText = SaveProfileText & "CB_SD_Card = " & CB_SD_Card.SelectedIndex & vbCrLf
        SaveProfileText = SaveProfileText & "CB_SD_FAT = " & CB_SD_FAT.SelectedIndex & vbCrLf
        SaveProfileText = SaveProfileText & "CB_SD_COM = " & CB_SD_COM.SelectedIndex & vbCrLf
        SaveProfileText = SaveProfileText & "TB_SD_CS = " & TB_SD_CS.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_SD_MOSI = " & TB_SD_MOSI.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_SD_MISO = " & TB_SD_MISO.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_SD_SCLK = " & TB_SD_SCLK.Text & vbCrLf

        SaveProfileText = SaveProfileText & "CB_MEM_MAIN = " & CB_MEM_MAIN.SelectedIndex & vbCrLf
        SaveProfileText = SaveProfileText & "CB_MEM_COM = " & CB_MEM_COM.SelectedIndex & vbCrLf
        SaveProfileText = SaveProfileText & "TB_MEM_CS = " & TB_MEM_CS.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_MEM_MOSI = " & TB_MEM_MOSI.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_MEM_MISO = " & TB_MEM_MISO.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_MEM_SCLK = " & TB_MEM_SCLK.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_MEM_Page_Size = " & TB_MEM_Page_Size.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_MEM_Sector_Size = " & TB_MEM_Sector_Size.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_MEM_Sector_Count = " & TB_MEM_Sector_Count.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_MEM_File_Count = " & TB_MEM_File_Count.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_MEM_Write_Delay = " & TB_MEM_Write_Delay.Text & vbCrLf

        SaveProfileText = SaveProfileText & "CB_Sprites = " & CB_Sprites.SelectedIndex & vbCrLf

        SaveProfileText = SaveProfileText & "TB_Sprites_BufferSize = " & TB_Sprites_BufferSize.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_Sprites_BufferNumber = " & TB_Sprites_BufferNumber.Text & vbCrLf

        SaveProfileText = SaveProfileText & "CB_Pixel_Check = " & CB_Pixel_Check.SelectedIndex & vbCrLf

        SaveProfileText = SaveProfileText & "CB_Font_SND = " & CB_Font_SND.SelectedIndex & vbCrLf
        SaveProfileText = SaveProfileText & "CB_Font_Smooth = " & CB_Font_Smooth.SelectedIndex & vbCrLf
        SaveProfileText = SaveProfileText & "TB_Font_H_Space = " & TB_Font_H_Space.Text & vbCrLf
        SaveProfileText = SaveProfileText & "TB_Font_V_Space = " & TB_Font_V_Space.Text & vbCrLf
        SaveProfileText = SaveProfileText & "CB_Font_BDF = " & CB_Font_BDF.SelectedIndex & vbCrLf
        ' Both font file name arrays are joined with an empty separator, so any line breaks
        ' between names, and before the end of the text, come only from the array elements
        ' themselves.
        SaveProfileText = SaveProfileText & String.Join("", SndFontFileNameArray)
        SaveProfileText = SaveProfileText & String.Join("", BdfFontFileNameArray)

    End Sub

    ''' <summary>
    ''' Reads a chosen profile and applies it to the controls, then rebuilds the output once. Both
    ''' the FileOpened flag and the enabled state of TB_Output are restored on success and in the
    ''' catch.
    ''' </summary>
    Private Sub Button_Open_Click(sender As Object, e As RoutedEventArgs) Handles Button_Open.Click

        Dim ProfileFolder As String
        ' Uses the same Profiles folder under the base directory as saving, creating it if needed,
        ' so saved profiles are where the dialog opens.
        ProfileFolder = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Profiles")
        If Not IO.Directory.Exists(ProfileFolder) Then
            IO.Directory.CreateDirectory(ProfileFolder)
        End If

        Dim dialog As New Microsoft.Win32.OpenFileDialog With {
                    .Title = "Open Configuration File",
                    .Filter = "INI Files (*.ini)|*.ini|All Files (*.*)|*.*",
                    .DefaultExt = ".ini"
                }

        dialog.InitialDirectory = ProfileFolder

        ' Only a confirmed dialog, a True result, loads anything; cancelling leaves the controls
        ' and SaveProfileText unchanged.
        If dialog.ShowDialog() = True Then
            Try
                ' FileOpened stays True for the whole read-and-apply step and is set back to False
                ' on both exit paths.
                FileOpened = True
                Dim fullpath As String = dialog.FileName
                Dim filename As String = IO.Path.GetFileName(fullpath)
                ' The loaded text replaces SaveProfileText before ReadAndApplyProfile is called,
                ' so after an open it holds the file content rather than a built profile.
                SaveProfileText = IO.File.ReadAllText(fullpath, System.Text.Encoding.UTF8)
                ' TB_Output is disabled while the profile is applied, then enabled again before
                ' the output text is rebuilt once, or in the Catch.
                TB_Output.IsEnabled = False
                ' Works from SaveProfileText, so it must run after the file text has been assigned
                ' to that field.
                Call ReadAndApplyProfile()
                TB_Output.IsEnabled = True
                Call UpdateTextBoxOutputText()
                ' The title shows the file name as picked, with no extension added, unlike saving.
                Title = "TFT_Graphic_Lib " & version.ToString() & "  -  " & filename
                FileOpened = False
            Catch ex As Exception
                ' If the read fails, no controls have been changed; if ReadAndApplyProfile throws,
                ' any controls it set before failing keep those values, and the output is not
                ' rebuilt here.
                FileOpened = False
                TB_Output.IsEnabled = True
                MessageBox.Show("Error opening file: " & ex.Message, "Open Error", MessageBoxButton.OK, MessageBoxImage.Error)
            End Try
        End If

    End Sub

End Class
