Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Imaging

Partial Public Class MainWindow
	Inherits Window

	'V 1.0.0.3 --------------------------------------------------------------------------------------
	'New code for bdf file system bdf_Tft_Classes.vb and ShowBitmapInSingleWindow.vb to get each font glyph and load them into the bitmap
	Sub GetBdfFonts()
		' The path is relative to the current directory, not the program's folder, so the tool
		' must be started from the folder that holds Fonts\BDF.
		Dim bdfFolder As String = Path.Combine(Directory.GetCurrentDirectory(), "Fonts\BDF")

		If Directory.Exists(bdfFolder) Then
			' Colecta todos los archivos .inc en la carpeta
			Dim fontFiles = Directory.GetFiles(bdfFolder, "*.inc").
						   Where(Function(f) Not Path.GetFileName(f).Equals("BDF.inc", StringComparison.OrdinalIgnoreCase)).
						   ToList()

			' Separar en dos grupos: los que siguen el patrón F<nº>_ y el resto, ordenándolos de forma independiente
			Dim bdfFontsWithNumbers = fontFiles.
				Where(Function(f) Regex.IsMatch(Path.GetFileName(f), "^F[0-9]{1,3}_")).
				OrderBy(Function(f) Integer.Parse(Regex.Match(Path.GetFileName(f), "^F(\d+)_").Groups(1).Value)). ' Ordenados numéricamente
				ToList()

			' Files not named F plus one to three digits and "_" follow the numbered ones in the
			' order GetFiles returned them. Numbered files sort by value, so F9_ comes before
			' F10_.
			Dim bdfFontsWithoutNumbers = fontFiles.
				Except(bdfFontsWithNumbers).
				ToList()

			' Agrega los elementos ordenados al ComboBox
			For Each fontFile In bdfFontsWithNumbers
				CB_Font_BDF.Items.Add(Path.GetFileName(fontFile))
			Next

			For Each fontFile In bdfFontsWithoutNumbers
				CB_Font_BDF.Items.Add(Path.GetFileName(fontFile))
			Next
		Else
			MessageBox.Show("The specified directory can't be found." & vbCrLf & "TFT_Graphic_Lib.exe shoud be in folder TftLib.")
		End If
	End Sub

	Sub SetBdfFontSystemIncludeIcSpecific()
		' BDF.inc is always included, even for NOT_USED, and a controller not listed below adds
		' nothing more.
		FontBdfSystemIncludeText = "Include                      ""TftLib\Fonts\BDF.inc""" & vbCrLf

		Select Case CB_TFT_IC.SelectedItem
			Case "NOT_USED"
			'Nothing to do
			Case "GC9A01", "GC9107", "GC9307", "GC9203", "ILI9225", "ILI9341", "ILI9342", "NV3007", "NV3023B", "NV3030B",
				"ST7735", "ST7735S", "ST7789", "ST7789V", "JD9853"
				FontBdfSystemIncludeText &= "Include                      ""TftLib\Fonts\BDF_SPI_V1.inc""" & vbCrLf
			Case "GC9D01"
				FontBdfSystemIncludeText &= "Include                      ""TftLib\Fonts\BDF_SPI_V3.inc""" & vbCrLf
			Case "ILI9486", "NT35510"
				FontBdfSystemIncludeText &= "Include                      ""TftLib\Fonts\BDF_PAR_V1.inc""" & vbCrLf
			Case "ILI9225B"
				FontBdfSystemIncludeText &= "Include                      ""TftLib\Fonts\BDF_PAR_V2.inc""" & vbCrLf
			Case "ILI9488"
				FontBdfSystemIncludeText &= "Include                      ""TftLib\Fonts\BDF_SPI_V2.inc""" & vbCrLf
			Case "ST7796S"
				' For ST7796S the bus decides. Any selection other than the three SPI entries,
				' including none, gets the parallel include.
				Select Case CB_TFT_COM.SelectedItem
					Case "SPI_SW", "SPI_1", "SPI_2"
						FontBdfSystemIncludeText &= "Include                      ""TftLib\Fonts\BDF_SPI_V1.inc""" & vbCrLf
					Case Else '"8080_8"
						FontBdfSystemIncludeText &= "Include                      ""TftLib\Fonts\BDF_PAR_V1.inc""" & vbCrLf
				End Select
		End Select
	End Sub

	Private Sub CB_Font_BDF_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles CB_Font_BDF.SelectionChanged
		CB_Font_BDF_SelectionHandle()
	End Sub

	Sub CB_Font_BDF_SelectionHandle()
		' UserChangingBDF is true only while the drop-down is open, so selection changes made from
		' code do not take this branch. Index 0 is the reset entry and never shows a preview.
		If UserChangingBDF AndAlso CB_Font_BDF.SelectedIndex > 0 Then
			' Get the selected item's text
			Dim CB_Font_BDF_Selection As String = CB_Font_BDF.SelectedItem?.ToString()

			' Check if the string is empty or null
			If String.IsNullOrEmpty(CB_Font_BDF_Selection) Then
				' Handle case where selection is invalid
				MessageBox.Show("Please select a file.")
				Exit Sub
			End If

			' Get the full path of the selected item
			Dim bdfFile As String = Path.Combine(Directory.GetCurrentDirectory(), "Fonts\BDF", CB_Font_BDF_Selection)

			' Check if the file exists
			If Not File.Exists(bdfFile) Then
				MessageBox.Show("The selected file does not exist.")
				Exit Sub ' Exit if file doesn't exist
			End If
			DisplayBdfFont() '#CA01
		ElseIf (FileOpened = False) AndAlso CB_Font_BDF.SelectedIndex > 0 Then
			DisplayBdfFont()
		Else
			' Reached for index 0, for no selection, or for a change made from code while
			' FileOpened is true.
			If (GlyphWindow IsNot Nothing AndAlso GlyphWindow.IsVisible) Then
				GlyphWindow.Close()
			End If
		End If
	End Sub

	'This is use to that the comobObx selection change event doesn't communicate with the button event
	Private Sub CB_Font_BDF_DropDownClosed(sender As Object, e As EventArgs) Handles CB_Font_BDF.DropDownClosed
		' Code to execute when the ComboBox list is closed
		UserChangingBDF = False
	End Sub

	Private Sub CB_Font_BDF_DropDownOpened(sender As Object, e As EventArgs) Handles CB_Font_BDF.DropDownOpened
		' Code to execute when the ComboBox list is opened
		UserChangingBDF = True
	End Sub

	Private Sub Button_Font_Add_BDF_Click(sender As Object, e As RoutedEventArgs) Handles Button_Font_Add_BDF.Click
		'CA
		If (TftUsed = 1) Then
			' The first ComboBox item is treated as the reset entry, so it must not be a font
			' file.
			If (CB_Font_BDF.SelectedIndex = 0) Then ' font reset
				ResetFontBdf()
			Else
				' BdfFontAddedArray and BdfFontFileNameArray are indexed by ComboBox position and
				' must be at least as long as the item list. Pressing the button again on the same
				' font removes it.
				If (BdfFontAddedArray(CB_Font_BDF.SelectedIndex) = 0) Then 'Add font
					' The header and the controller include are written only when the count goes
					' from 0 to 1.
					If (BdfFontUsed = 0) Then
						CB_Font_BDF_Text = "'=============== BDF FONT ===================" & vbCrLf
						CB_Font_BDF_Text &= "$define FontBDFUsed          1" & vbCrLf
						SetBdfFontSystemIncludeIcSpecific()
					End If
					BdfFontFileNameArray(CB_Font_BDF.SelectedIndex) = "Include                      " & Chr(34) & "TftLib\Fonts\BDF\" & CB_Font_BDF.SelectedItem & Chr(34) & vbCrLf
					BdfFontUsed += 1
					BdfFontAddedArray(CB_Font_BDF.SelectedIndex) = 1
				Else 'Remove font
					BdfFontFileNameArray(CB_Font_BDF.SelectedIndex) = ""
					BdfFontUsed -= 1
					BdfFontAddedArray(CB_Font_BDF.SelectedIndex) = 0
				End If
			End If
			UpdateTextBoxOutputText()
		End If
	End Sub

	Sub ResetFontBdf()
		BdfFontUsed = 0
		' Array.Clear sets the file-name entries to Nothing, while removing a single font sets its
		' entry to "".
		Array.Clear(BdfFontAddedArray, 0, BdfFontAddedArray.Length)
		Array.Clear(BdfFontFileNameArray, 0, BdfFontFileNameArray.Length)
		CB_Font_BDF_Text = "'=============== BDF FONT ===================" & vbCrLf
		CB_Font_BDF_Text &= "$define FontBDFUsed          0" & vbCrLf
		FontBdfSystemIncludeText = ""
		If (GlyphWindow IsNot Nothing AndAlso GlyphWindow.IsVisible) Then
			GlyphWindow.Close()
		End If
		' Setting index 0 raises SelectionChanged, which for index 0 only closes the glyph window.
		CB_Font_BDF.SelectedIndex = 0
	End Sub

	Sub DisplayBdfFont()
		' Obtiene el nombre del archivo seleccionado
		Dim fileName As String = CB_Font_BDF.SelectedItem?.ToString()

		If String.IsNullOrEmpty(fileName) Then
			MessageBox.Show("No font file selected.")
			Exit Sub
		End If

		' Construye la ruta completa del archivo seleccionado
		Dim bdfFile As String = Path.Combine(Directory.GetCurrentDirectory(), "Fonts\BDF", fileName)

		' Verifica que el archivo exista
		If Not File.Exists(bdfFile) Then
			MessageBox.Show("Font file not found: " & bdfFile)
			Exit Sub
		End If

		' Lee el contenido del archivo
		Dim lines() As String = File.ReadAllLines(bdfFile)

		' Variables para almacenar información del archivo
		Dim boundingBoxWidth As Integer
		Dim boundingBoxHeight As Integer
		Dim boundingBoxX As Integer
		Dim boundingBoxY As Integer

		' Extrae la información general
		For Each line As String In lines
			' Width is matched by "Symbol BoundingBoxWidth" and the other three by shorter names.
			' A later matching line overwrites an earlier value. Width and height accept only
			' unsigned digits, while X and Y allow a minus sign.
			If line.Contains("Symbol BoundingBoxWidth") Then
				Dim match = Regex.Match(line, "=\s*(\d+)")
				If match.Success Then
					boundingBoxWidth = Integer.Parse(match.Groups(1).Value)
				End If
			ElseIf line.Contains("BoundingBoxHeight") Then
				Dim match = Regex.Match(line, "=\s*(\d+)")
				If match.Success Then
					boundingBoxHeight = Integer.Parse(match.Groups(1).Value)
				End If
			ElseIf line.Contains("BoundingBoxX") Then
				Dim match = Regex.Match(line, "=\s*(-?\d+)")
				If match.Success Then
					boundingBoxX = Integer.Parse(match.Groups(1).Value)
				End If
			ElseIf line.Contains("BoundingBoxY") Then
				Dim match = Regex.Match(line, "=\s*(-?\d+)")
				If match.Success Then
					boundingBoxY = Integer.Parse(match.Groups(1).Value)
				End If
			End If
		Next

		' Extracción de valores para BitmapOffset
		Dim bitmapOffsetStartLine As Integer = -1
		Dim bitmapOffsetEndLine As Integer = -1
		For i As Integer = 0 To lines.Length - 1
			' Each table runs from its own Dim line to the line before the next table's Dim line,
			' so the tables must appear in the file in this order. If either marker is missing or
			' out of order, the range check below leaves the list empty.
			If lines(i).Contains("Dim BitmapOffset") AndAlso lines(i).Contains("As Flash16") Then
				bitmapOffsetStartLine = i
				Exit For
			End If
		Next

		For i As Integer = 0 To lines.Length - 1
			' "Dim BitmapOffset" also contains "Dim Bitmap". The As Flash8 test is what keeps the
			' Flash16 offset table from matching here.
			If lines(i).Contains("Dim Bitmap") AndAlso lines(i).Contains("As Flash8") Then
				bitmapOffsetEndLine = i - 1
				Exit For
			End If
		Next

		' Crear una lista para almacenar los valores de BitmapOffset
		Dim bitmapOffsetList As New List(Of Integer)

		If bitmapOffsetStartLine >= 0 AndAlso bitmapOffsetEndLine >= bitmapOffsetStartLine Then
			For lineIndex As Integer = bitmapOffsetStartLine To bitmapOffsetEndLine
				Dim line As String = lines(lineIndex).Trim()

				' Limpia caracteres innecesarios como guiones bajos y comas
				line = line.TrimEnd("_"c, ","c).Trim()

				' Continúa si la línea no está vacía después de la limpieza
				If Not String.IsNullOrWhiteSpace(line) Then
					' Si la línea comienza con 'Dim BitmapOffset', elimina esa parte
					If line.StartsWith("Dim BitmapOffset") Then
						Dim equalIndex As Integer = line.IndexOf("="c)
						If equalIndex > -1 Then
							line = line.Substring(equalIndex + 1).Trim() ' Solo toma los datos después de '='
						End If
					End If

					' Expresión regular para detectar valores hexadecimales con '$'
					Dim matches = Regex.Matches(line, "\$[0-9A-Fa-f]+")

					' Procesa cada coincidencia en la línea
					For Each match As Match In matches
						Dim hexValue As String = match.Value.Substring(1) ' Elimina el '$'

						' Convierte de hexadecimal a decimal y almacena el valor
						bitmapOffsetList.Add(Convert.ToInt32(hexValue, 16)) ' Valores de 16 bits
					Next
				End If
			Next
		End If

		' Extracción de valores para BbX
		Dim bbXStartLine As Integer = -1
		Dim bbXEndLine As Integer = -1
		For i As Integer = 0 To lines.Length - 1
			If lines(i).Contains("Dim BbX") AndAlso lines(i).Contains("As Flash8") Then
				bbXStartLine = i
				Exit For
			End If
		Next

		For i As Integer = 0 To lines.Length - 1
			If lines(i).Contains("Dim BbY") AndAlso lines(i).Contains("As Flash8") Then
				bbXEndLine = i - 1
				Exit For
			End If
		Next

		' Crear una lista para almacenar los valores de BbX
		Dim bbXList As New List(Of Integer)

		If bbXStartLine >= 0 AndAlso bbXEndLine >= bbXStartLine Then
			For lineIndex As Integer = bbXStartLine To bbXEndLine
				Dim line As String = lines(lineIndex).Trim()

				' Limpia caracteres innecesarios como guiones bajos y comas
				line = line.TrimEnd("_"c, ","c).Trim()

				' Continúa si la línea no está vacía después de la limpieza
				If Not String.IsNullOrWhiteSpace(line) Then
					' Si la línea comienza con 'Dim BbX', elimina esa parte
					If line.StartsWith("Dim BbX") Then
						Dim equalIndex As Integer = line.IndexOf("="c)
						If equalIndex > -1 Then
							line = line.Substring(equalIndex + 1).Trim() ' Solo toma los datos después de '='
						End If
					End If

					' Expresión regular para detectar valores hexadecimales con '$'
					Dim matches = Regex.Matches(line, "\$[0-9A-Fa-f]+")

					' Procesa cada coincidencia en la línea
					For Each match As Match In matches
						Dim hexValue As String = match.Value.Substring(1) ' Elimina el '$'

						' Convierte de hexadecimal a decimal y almacena el valor
						bbXList.Add(Convert.ToInt16(hexValue, 16)) ' Valores de 16 bits
					Next
				End If
			Next
		End If


		' Extracción de valores para BbY
		Dim bbYStartLine As Integer = -1
		Dim bbYEndLine As Integer = -1
		For i As Integer = 0 To lines.Length - 1
			If lines(i).Contains("Dim BbY") AndAlso lines(i).Contains("As Flash8") Then
				bbYStartLine = i
				Exit For
			End If
		Next

		For i As Integer = 0 To lines.Length - 1
			If lines(i).Contains("Dim BBOffsetX") AndAlso lines(i).Contains("As Flash8") Then
				bbYEndLine = i - 1
				Exit For
			End If
		Next

		' Crear una lista para almacenar los valores de BbY
		Dim bbYList As New List(Of Integer)

		If bbYStartLine >= 0 AndAlso bbYEndLine >= bbYStartLine Then
			For lineIndex As Integer = bbYStartLine To bbYEndLine
				Dim line As String = lines(lineIndex).Trim()

				' Limpia caracteres innecesarios como guiones bajos y comas
				line = line.TrimEnd("_"c, ","c).Trim()

				' Continúa si la línea no está vacía después de la limpieza
				If Not String.IsNullOrWhiteSpace(line) Then
					' Si la línea comienza con 'Dim BbY', elimina esa parte
					If line.StartsWith("Dim BbY") Then
						Dim equalIndex As Integer = line.IndexOf("="c)
						If equalIndex > -1 Then
							line = line.Substring(equalIndex + 1).Trim() ' Solo toma los datos después de '='
						End If
					End If

					' Expresión regular para detectar valores hexadecimales con '$'
					Dim matches = Regex.Matches(line, "\$[0-9A-Fa-f]+")

					' Procesa cada coincidencia en la línea
					For Each match As Match In matches
						Dim hexValue As String = match.Value.Substring(1) ' Elimina el '$'

						' Convierte de hexadecimal a decimal y almacena el valor
						bbYList.Add(Convert.ToInt16(hexValue, 16)) ' Valores de 16 bits
					Next
				End If
			Next
		End If


		' Extracción de valores para Bitmap
		Dim bitmapStartLine As Integer = -1
		Dim bitmapEndLine As Integer = -1
		For i As Integer = 0 To lines.Length - 1
			If lines(i).Contains("Dim Bitmap") AndAlso lines(i).Contains("As Flash8") Then
				bitmapStartLine = i
				Exit For
			End If
		Next

		For i As Integer = 0 To lines.Length - 1
			If lines(i).Contains("Dim DwidthOffsetX") AndAlso lines(i).Contains("As Flash8") Then
				bitmapEndLine = i - 1
				Exit For
			End If
		Next

		' Crear una lista para almacenar los valores de Bitmap
		Dim bitmapList As New List(Of Byte)

		If bitmapStartLine >= 0 AndAlso bitmapEndLine >= bitmapStartLine Then
			For lineIndex As Integer = bitmapStartLine To bitmapEndLine
				Dim line As String = lines(lineIndex).Trim()

				' Limpia caracteres innecesarios como guiones bajos y comas
				line = line.TrimEnd("_"c, ","c).Trim()

				' Continúa si la línea no está vacía después de la limpieza
				If Not String.IsNullOrWhiteSpace(line) Then
					' Si la línea comienza con 'Dim Bitmap', elimina esa parte
					If line.StartsWith("Dim Bitmap") Then
						Dim equalIndex As Integer = line.IndexOf("="c)
						If equalIndex > -1 Then
							line = line.Substring(equalIndex + 1).Trim() ' Solo toma los datos después de '='
						End If
					End If

					' Expresión regular para detectar valores hexadecimales con '$'
					Dim matches = Regex.Matches(line, "\$[0-9A-Fa-f]+")

					' Procesa cada coincidencia en la línea
					For Each match As Match In matches
						Dim hexValue As String = match.Value.Substring(1) ' Elimina el '$'

						' Convierte de hexadecimal a decimal y almacena el valor
						bitmapList.Add(Convert.ToByte(hexValue, 16)) ' Valores de 8 bits
					Next
				End If
			Next
		End If


		' Generación del bitmap
		Dim scale As Integer = 1 'Each pixel of glyph being display inside the bitmap has a square of scale*scale pixeles centered on this pixel
		Dim charactersNumber As Integer = bitmapOffsetList.Count
		' If there are no BitmapOffset values, nothing is drawn, no window opens and no message is
		' shown.
		If charactersNumber <> 0 Then
			' Ancho del bitmap
			Dim bitmapWidth As Integer = (boundingBoxWidth + 6) * scale
			' Calcula el número columnas en que se va a dividir la ventana
			Dim columnNumber As Integer = Math.Min(15, Math.Max(3, charactersNumber))
			'Calcula el ancho total
			Dim totalBitmapWidth As Integer = bitmapWidth * columnNumber

			' Alto del bitmap
			Dim rowNumber As Integer = Math.Ceiling(charactersNumber / columnNumber)
			' With boundingBoxHeight 14 and 7 rows this is 20 * 7 = 140, which is then raised to
			' 480 below.
			Dim bitmapHeight As Integer = (boundingBoxHeight + 6) * scale * rowNumber
			'Calcula que el total de pixels verticales quede entre 480 y 600
			Dim totalBitmapHeight As Integer = bitmapHeight

			' The canvas is forced to 480..600 pixels each way, whatever the column and row counts
			' above give. A 10-pixel-wide box makes 16-pixel cells, and 15 columns give 240, which
			' is raised to 480.
			totalBitmapWidth = Math.Max(480, Math.Min(600, totalBitmapWidth))
			totalBitmapHeight = Math.Max(480, Math.Min(600, totalBitmapHeight))

			' Crea el WriteableBitmap
			Dim writeableBitmap As New WriteableBitmap(totalBitmapWidth, totalBitmapHeight, 96, 96, Windows.Media.PixelFormats.Bgra32, Nothing)

			' Crear un array de píxeles para todo el bitmap
			Dim pixels() As Byte = New Byte(totalBitmapWidth * totalBitmapHeight * 4 - 1) {}

			' Rellena el bitmap con color negro para empezar
			For i As Integer = 0 To pixels.Length - 1 Step 4
				' Bgra32 byte order is blue, green, red, alpha, so the canvas starts as opaque
				' black.
				pixels(i) = 0     ' Azul (Negro)
				pixels(i + 1) = 0 ' Verde (Negro)
				pixels(i + 2) = 0 ' Rojo (Negro)
				pixels(i + 3) = 255 ' Alfa (Opaco)
			Next

			' Posición inicial de la primera glyph en el bitmap
			Dim currentX As Integer = 5
			' Leaves a 5-pixel margin before the first glyph.
			Dim currentY As Integer = 5

			' Almacenar posiciones iniciales de la fila actual
			Dim rowStartX As Integer = currentX

			' Bucle para generar cada glyph y agregarla al bitmap
			For i As Integer = 0 To charactersNumber - 1
				' Verifica que existan valores para BbX y BbY
				If i >= bbXList.Count OrElse i >= bbYList.Count Then Continue For

				' Extraer valores de BbX y BbY para la glyph actual
				Dim xGlyph As Integer = bbXList(i)
				Dim yGlyph As Integer = bbYList(i)

				' Leer el tamaño del bloque de datos para la glyph actual
				Dim BitmapOffsetIni As Integer = bitmapOffsetList(i)
				' Glyph i's bytes run from its own offset to one before the next glyph's offset,
				' and the last glyph runs to the end of the bitmap data. With offsets 0, 12 and 30
				' and 40 bytes of data, the glyphs use bytes 0..11, 12..29 and 30..39.
				Dim BitmapOffsetEnd As Integer = If(i < charactersNumber - 1, bitmapOffsetList(i + 1) - 1, bitmapList.Count - 1)

				' Extraer los datos de bits de la glyph actual
				Dim bitmapData() As Byte = bitmapList.Skip(BitmapOffsetIni).Take(BitmapOffsetEnd - BitmapOffsetIni + 1).ToArray()

				' Each glyph row is padded to whole bytes, so glyphs 10 or 16 pixels wide both use
				' 2 bytes per row.
				Dim bytesPerRow As Integer = Math.Ceiling(xGlyph / 8.0) ' Bytes por fila

				' Si la glyph actual hace que se exceda el ancho del bitmap, saltar a la siguiente fila
				If currentX + (xGlyph + 6) * scale > totalBitmapWidth Then
					currentX = rowStartX 'Go to first column
					currentY += (boundingBoxHeight + 6) * scale 'One line down
				End If

				' Pintar la glyph actual en blanco usando un cuadrado de scale*scale píxeles
				For y As Integer = 0 To yGlyph - 1
					For x As Integer = 0 To xGlyph - 1
						' Verificar si el píxel en la fuente es blanco (1)
						Dim byteIndex As Integer = y * bytesPerRow + (x \ 8)
						If byteIndex < bitmapData.Length Then
							' Pixels are packed most significant bit first, so x = 0 is bit 7. For
							' x = 10 in a 2-byte row, the byte is y * 2 + 1 and the bit is 5.
							Dim bitPosition As Integer = 7 - (x Mod 8)
							If (bitmapData(byteIndex) And (1 << bitPosition)) <> 0 Then
								' Rellenar un cuadrado de scale*scale píxeles en el bitmap
								For sy As Integer = 0 To scale - 1
									For sx As Integer = 0 To scale - 1
										Dim pixelX As Integer = currentX + x * scale + sx
										Dim pixelY As Integer = currentY + y * scale + sy
										' Only the upper edges are checked because positions start
										' at 5 and only grow. Glyphs that fall right of or below
										' the canvas are cut off, not scaled.
										If pixelX < totalBitmapWidth AndAlso pixelY < totalBitmapHeight Then
											' Bgra32 uses 4 bytes per pixel, so the row stride is
											' totalBitmapWidth * 4, matching the WritePixels call.
											Dim index As Integer = (pixelY * totalBitmapWidth + pixelX) * 4
											pixels(index) = 255     ' Azul
											pixels(index + 1) = 255 ' Verde
											pixels(index + 2) = 255 ' Rojo
											pixels(index + 3) = 255 ' Alfa (Opaco)
										End If
									Next
								Next
							End If
						End If
					Next
				Next

				' Avanzar la posición X para la siguiente glyph
				currentX += (xGlyph + 6) * scale ' Avanzar horizontalmente (glyph más el espacio de 6 píxeles)
			Next

			' Colocar los píxeles en el WriteableBitmap
			writeableBitmap.WritePixels(New Int32Rect(0, 0, totalBitmapWidth, totalBitmapHeight), pixels, totalBitmapWidth * 4, 0)

			ShowBitmapInSingleWindow(writeableBitmap, fileName)
		End If
	End Sub

	Private Sub CB_Sprites_DropDownClosed(sender As Object, e As EventArgs) Handles CB_Sprites.DropDownClosed
	End Sub

	Private Sub CB_Sprites_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles CB_Sprites.SelectionChanged
		HandleSpriteSelectionChange()
	End Sub

	''' <summary>
	''' The define is written only when CB_Sprites is past index 0, and an empty box removes the
	''' line. The text goes into the output as typed.
	''' </summary>
	Private Sub TB_Sprites_BufferSize_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TB_Sprites_BufferSize.TextChanged
		If CB_Sprites.SelectedIndex > 0 Then
			If TB_Sprites_BufferSize.Text = "" Then
				TB_Sprites_BufferSize_Text = ""
				UpdateTextBoxOutputText()
				Exit Sub
			End If
			TB_Sprites_BufferSize_Text = "$define SpriteBufferSize     " & TB_Sprites_BufferSize.Text & vbCrLf
			UpdateTextBoxOutputText()
		End If
	End Sub

	''' <summary>
	''' Follows the same rule as the buffer size box.
	''' </summary>
	Private Sub TB_Sprites_BufferNumber_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TB_Sprites_BufferNumber.TextChanged
		If (CB_Sprites.SelectedIndex > 0) Then
			If TB_Sprites_BufferNumber.Text = "" Then
				TB_Sprites_BufferNumber_Text = ""
				UpdateTextBoxOutputText()
				Exit Sub
			End If
			TB_Sprites_BufferNumber_Text = "$define SpriteBufferNumber   " & TB_Sprites_BufferNumber.Text & vbCrLf
			UpdateTextBoxOutputText()
		End If
	End Sub
End Class
