Option Explicit On
Option Strict On
Option Infer On

Imports System.IO.Ports
Imports System.Windows

Partial Public Class MainWindow
    Inherits System.Windows.Window

End Class
