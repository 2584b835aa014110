Imports Common_Routines.Common_Routines
Imports Common_Routines.Input_Helper
Imports System.Windows.Controls
Partial Public Class MainWindow
    Inherits System.Windows.Window

End Class
