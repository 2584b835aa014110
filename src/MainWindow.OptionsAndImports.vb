Option Explicit On
Option Strict On
Option Infer On

Imports System.IO.Ports
Imports System.Windows
Imports Common_Routines.Common_Routines
Imports Common_Routines.Input_Helper

Partial Public Class MainWindow
    Inherits System.Windows.Window

End Class
