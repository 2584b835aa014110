Imports System.Windows
Imports System.Windows.Controls

Partial Public Class MainWindow
    Inherits Window

    ' FILE

    ' MEM

    ' FONTS
    ' --- SND ---

    ' --- BDF ---

    ' === Sprites. ===

End Class
